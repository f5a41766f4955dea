' Colours the rows of the in/out student grid by what each student has on the leave date and
' during the leave hours. It turns the leave and return times into a run of lesson periods. For
' each grid row and each period, it looks up declared tests for the row's class within a window
' around the test date and paints those students' rows red. Rows of students named in an activity
' on the leave date turn dark goldenrod, and white cells in the other grid's column for that date
' turn light green. It works from the loaded tables tblDeclareTest_, Students_, StudentChoices_
' and Activities_, and from CalcPeriod.
Imports System.Data.OleDb

Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    Private Sub MarkStudentsWhoHaveTest()
        Dim result As DateTime = dtpLeaveDateTime_Date.Value
        ' The "yyyy/MM/dd" text is compared below with the test window and with each ";"-separated
        ' ActDate entry, so activity dates only match when they are stored in this same format.
        Dim ExcuseDay = result.ToString("yyyy/MM/dd")
        Dim tstTmSynd As Integer()
        Dim LeaveTime As String = dtpLeaveDateTime_Time.Value.ToString("HH:mm")
        Dim ReturnTime As String = dtpReturnDateTime.Value.ToString("HH:mm")
        ' Both values carry only a time of day, so the times are compared on the same day. For
        ' example, leave 14:00 and return 09:00 takes this branch: every cell is reset to white
        ' and nothing is marked.
        If CDate(LeaveTime) > CDate(ReturnTime) Then
            For Each row As DataGridViewRow In dgvStudents_In_Out.Rows
                For col As Integer = 0 To row.Cells.Count - 1
                    row.Cells(col).Style.BackColor = Color.White
                Next
            Next
            Exit Sub
        End If
        Dim LeavePeriod As Integer = CalcPeriod(CDate(LeaveTime))
        ' A period of 0 is widened to the day's edges: 1 for the leave period and 7 for the return
        ' period.
        LeavePeriod = If(LeavePeriod = 0, 1, LeavePeriod)
        Dim ReturnPeriod As Integer = CalcPeriod(CDate(ReturnTime))
        ReturnPeriod = If(ReturnPeriod = 0, 7, ReturnPeriod)
        ' Collects every period from leave to return inclusive, growing the array by one slot each
        ' time. For example, periods 3 and 5 give {3, 4, 5}.
        For m As Integer = LeavePeriod To ReturnPeriod
            If IsNothing(tstTmSynd) Then
                ReDim tstTmSynd(0)
                tstTmSynd(0) = m
            Else
                ReDim Preserve tstTmSynd(tstTmSynd.Length)
                tstTmSynd(tstTmSynd.Length - 1) = m
            End If
        Next

        For Each row As DataGridViewRow In dgvStudents_In_Out.Rows
            Dim stClass As String = CStr(row.Cells(ch_stClass).Value)
            ' The row is reset to white once, before the period loop, so a red mark from any one
            ' period stays for the later periods.
            For col As Integer = 0 To row.Cells.Count - 1
                row.Cells(col).Style.BackColor = Color.White
            Next

            For Each per As Integer In tstTmSynd
                ' dtr holds the classes that have a test declared in this period.
                Dim dtr = (From tblDeclareTest In tblDeclareTest_.AsEnumerable _
                           Where tblDeclareTest("tstPeriod") = per _
                           Select tblDeclareTest("tstTmSynd")).ToList
                ' The candidate students are those in the row's class, kept only if that class is
                ' in dtr for this period.
                Dim tstStudentID = (From Students In Students_.AsEnumerable _
                                    Where Students("Class") IsNot DBNull.Value _
                                    And Students("Class") IsNot "" _
                                    And Students("Class") Is stClass _
                                    And dtr.Contains(Students("Class")) _
                                    Select Students("StudentID")).ToList
                ' The classes having any declared test whose window contains the leave date; the
                ' check below uses this list to drop the candidates.
                Dim ClassDeclareTest = (From Student In Students_.AsEnumerable _
                                    Join tblDeclareTest In tblDeclareTest_.AsEnumerable _
                                    On Student("Class") Equals tblDeclareTest("tstTmSynd") _
                                    Where Student("Class") IsNot DBNull.Value _
                                    And Student("Class") IsNot "" _
                                    And ExcuseDay >= CDate(tblDeclareTest("tstTestDate")).AddDays(-MyModule.Days_Plan_Before_Obj()) _
                                    And ExcuseDay <= CDate(tblDeclareTest("tstTestDate")).AddDays(MyModule.Days_Plan_After_Obj()) _
                                    Select Student("Class")).Distinct.ToList
                ' If the class has no declared test in the window from the test date minus the
                ' days-before setting to the test date plus the days-after setting, no student of
                ' the class has a test. For example, a test on the 10th with 2 days before opens the
                ' window on the 8th.
                If Not ClassDeclareTest.Contains(stClass) Then tstStudentID.Clear()
                Dim stStudentIDwithLesson = (From Students In Students_.AsEnumerable _
                Group Join StudentChoices In StudentChoices_.AsEnumerable _
                On Students("StudentID") Equals StudentChoices("StudentID") _
                Into Group _
                From StudentChoice In Group.DefaultIfEmpty _
                Where Students("Class").ToString = stClass _
                Order By Students("LastName"), Students("FirstName") _
                Select Microsoft.VisualBasic.Strings.Right(Students("AM"), MyModule.AM_Length)).Distinct.ToList

                ' Each candidate ID appears here once for every StudentChoices row it has, so IDs
                ' without choices drop out.
                Dim stStudentIDwithChoice = (From StudentChoices In StudentChoices_.AsEnumerable _
                            Where tstStudentID.Contains(StudentChoices("StudentID")) _
                           Select StudentChoices("StudentID")).ToList

                ' AM values are cut to their last MyModule.AM_Length characters so that they match
                ' the AM cells of the grid.
                Dim rtn = From Students In Students_.AsEnumerable _
               Where Students("StudentID") IsNot DBNull.Value _
               And stStudentIDwithChoice.Contains(Students("StudentID")) _
               Select Microsoft.VisualBasic.Strings.Right(Students("AM"), MyModule.AM_Length)

                ' The Int32 column converts each AM text to a number, which is then compared with
                ' the row's AM cell.
                Dim table = New DataTable()
                table.Columns.Add("AM", Type.GetType("System.Int32"))
                For Each element As String In rtn
                    Dim row1 As DataRow = table.NewRow()
                    row1("AM") = element
                    table.Rows.Add(row1)
                Next
                For Each row1 As DataRow In table.Rows()
                    If row.Cells(ch_AM).Value = row1("AM") Then
                        For col As Integer = 0 To row.Cells.Count - 1
                            row.Cells(col).Style.BackColor = Color.Red
                        Next
                    End If
                Next
                ' Each activity held on the leave date yields its ActAM list, split on commas.
                Dim td = From Activity In Activities_.AsEnumerable _
                    Where Split(Activity("ActDate").ToString, ";").Contains(ExcuseDay) _
                    Select Split(Activity("ActAM"), ",")

                Dim found As Boolean = False
                For Each s In td
                    For Each si As String In s
                        Dim i As Integer = CInt(si)
                        If row.Cells(ch_AM).Value = i Then
                            For col As Integer = 0 To row.Cells.Count - 1
                                ' When the first cell is already coloured (for example red from a
                                ' test), it keeps that colour, and the remaining cells turn dark
                                ' goldenrod.
                                If row.Cells(col).Style.BackColor <> Color.White And col = 0 Then Continue For
                                row.Cells(col).Style.BackColor = Color.DarkGoldenrod
                            Next
                        End If
                    Next
                Next
                If dgvStudents.Columns.Count > 4 Then
                    For Each column As DataGridViewColumn In dgvStudents.Columns
                        ' The column whose name is the leave date written as the day name plus
                        ' day/month is tinted; cells that are not white keep their colour.
                        If column.Name = result.ToString("dddd, dd/MM") Then
                            For idx = 0 To dgvStudents.Rows.Count - 1
                                If dgvStudents(column.Index, idx).Style.BackColor = Color.White Then _
                                dgvStudents(column.Index, idx).Style.BackColor = Color.LightGreen
                            Next
                        End If
                    Next
                End If
            Next
        Next
    End Sub

End Class
