Imports System.Reflection
Imports System.Drawing
Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' frmSelectAbsentStudents' roster beyond the save: the week tooltip of a student's row and the
    ''' COVID tests (the expired ones marked, the link to frmCovid_Test), the delete and save workers.
    ''' </summary>
    Public Class AbsenceRosterTests
        Private Shared ReadOnly Monday As New Date(2026, 3, 9)

        ''' <summary>
        ''' The tooltip of the row under the mouse: the lateness recorded for the student the period
        ''' before, nothing for a student without any, and the day's activity of the period for every row.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_TooltipShowsLatenessAndTheActivity()
            Const Teacher As String = "Κατάλογος Συμβουλές"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim late = AddStudent(8701, "Αλεξάνδρου", "Αγγελική", "Τ7Α")
            AddStudent(8702, "Βασιλείου", "Βικτώρια", "Τ7Α")
            AddLesson(Teacher, Monday, 2, "Τ7Α", "Φυσική")
            AddAbsence(8701, Monday, 1, "Τ7Α", "Φυσική", Teacher)
            Sql("UPDATE Absence SET Delay=10 WHERE StudentID=@p0", late)
            Sql("DELETE FROM Activities WHERE ActName=N'Ημέρα Βιβλίου'")
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Try
                Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                    Sub(d)
                        Assert.Equal("Καθυστέρηση: 10", TipOver(d, 8701))
                        Assert.Equal("", TipOver(d, 8702))
                        Sql("INSERT INTO Activities (ActName, ActDesc, ActPeriod, ActDate, ActTmSynd, ActAM, ActRptText, ActTeacherName, ActSupervisor) VALUES (N'Ημέρα Βιβλίου', N'', N'2;3', @p0, N'', N'0', N'', @p1, N'')", Monday.ToString("yyyy/MM/dd"), Teacher)
                        CopyTableActivities_()
                        Dim tip = TipOver(d, 8702)
                        Assert.StartsWith("Λαμβάνει μέρος στη δραστηριότητα:", tip)
                        Assert.Contains("Περίοδος(οι): 2 - 3", tip)
                        Assert.Contains("Καταχωρήθηκε από: " & Teacher, tip)
                        d.Close()
                    End Sub)
                    ClickCell(f, "DataGridView1_CellClick", f.DataGridView2, "AM", -1)
                End Using
            Finally
                Sql("DELETE FROM Activities WHERE ActTeacherName=@p0", Teacher)
                CopyTableActivities_()
                f.Close()
                f.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' With Settings.AllowManageOfCovidTests the roster marks the students whose test expired
        ''' before the day, and «Διαχείριση Covid Test» opens frmCovid_Test and loads the roster again.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_MarksExpiredCovidTestsAndOpensThem()
            Const Teacher As String = "Κατάλογος Covid"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8711, "Γεωργίου", "Γαρυφαλλιά", "Τ7Β")
            AddStudent(8712, "Δημητρίου", "Δώρα", "Τ7Β")
            AddLesson(Teacher, Monday, 3, "Τ7Β", "Χημεία")
            Sql("DELETE FROM COVID_Test WHERE StudentAM IN (8711, 8712)")
            Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (8711, @p0)", Monday.AddDays(-1))
            Sql("INSERT INTO COVID_Test (StudentAM, ExpiryDate) VALUES (8712, @p0)", Monday.AddDays(7))
            LoadTables()
            Using WithSetting("AllowManageOfCovidTests", True)
                Dim f As New FrmAbsence
                f.Show()
                f.DateTimePicker1.Value = Monday
                Try
                    Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                        Sub(d)
                            Assert.True(d.llblCovid.Visible)
                            Assert.Equal(Color.BlueViolet, RowOf(d.DataGridView2, "ΑΜ", 8711).Cells("Επίθετο").Style.BackColor)
                            Assert.NotEqual(Color.BlueViolet, RowOf(d.DataGridView2, "ΑΜ", 8712).Cells("Επίθετο").Style.BackColor)
                            Using covid As New WhenShown(Of frmCovid_Test)(Sub(c) c.Close())
                                Handle(d, "llblCovid_LinkClicked", d.llblCovid, New LinkLabelLinkClickedEventArgs(Nothing))
                            End Using
                            Assert.Equal(Color.BlueViolet, RowOf(d.DataGridView2, "ΑΜ", 8711).Cells("Επίθετο").Style.BackColor)
                            d.Close()
                        End Sub)
                        ClickCell(f, "DataGridView1_CellClick", f.DataGridView3, "AM", -1)
                    End Using
                Finally
                    f.Close()
                    f.Dispose()
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' The roster marks the students of an activity of its date and period, one of three AMs
        ''' listed, and not a student whose activity is on another day.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_MarksTheStudentsOfTheDaysActivity()
            Const Teacher As String = "Κατάλογος Δραστηριότητες"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8721, "Ευαγγέλου", "Ελένη", "Τ7Γ")
            AddStudent(8722, "Ζαχαρίου", "Ζωή", "Τ7Γ")
            AddLesson(Teacher, Monday, 2, "Τ7Γ", "Βιολογία")
            Sql("DELETE FROM Activities WHERE ActTeacherName=@p0", Teacher)
            Sql("INSERT INTO Activities (ActName, ActDesc, ActPeriod, ActDate, ActTmSynd, ActAM, ActRptText, ActTeacherName, ActSupervisor) VALUES (N'Χορωδία', N'', N'2;3', @p0, N'', N'8799,8721,8798', N'', @p1, N'')", Monday.ToString("yyyy/MM/dd"), Teacher)
            Sql("INSERT INTO Activities (ActName, ActDesc, ActPeriod, ActDate, ActTmSynd, ActAM, ActRptText, ActTeacherName, ActSupervisor) VALUES (N'Θέατρο', N'', N'2', @p0, N'', N'8722,8797', N'', @p1, N'')", Monday.AddDays(1).ToString("yyyy/MM/dd"), Teacher)
            LoadTables()
            Dim f As New FrmAbsence
            f.Show()
            f.DateTimePicker1.Value = Monday
            Dim marked As New List(Of Integer)
            Try
                Using dlg As New WhenShown(Of frmSelectAbsentStudents)(
                    Sub(d)
                        marked.AddRange({8721, 8722}.Where(Function(am) RowOf(d.DataGridView2, "ΑΜ", am).Cells("Επίθετο").Style.BackColor = Color.DarkGoldenrod))
                        d.Close()
                    End Sub)
                    ClickCell(f, "DataGridView1_CellClick", f.DataGridView2, "AM", -1)
                End Using
            Finally
                Sql("DELETE FROM Activities WHERE ActTeacherName=@p0", Teacher)
                CopyTableActivities_()
                f.Close()
                f.Dispose()
            End Try
            Assert.Equal({8721}, marked)
        End Sub

        ''' <summary>
        ''' The roster's two workers started together, the delete and then the save of a period: both
        ''' finish within a minute (the watchdog), the old absence deleted and the new one saved.
        ''' </summary>
        <Fact>
        Public Sub FrmSelectAbsentStudents_DeleteAndSaveWorkersBothFinish()
            Const Teacher As String = "Κατάλογος Εργάτες"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8731, "Θεοδώρου", "Θάλεια", "Τ7Δ")
            AddAbsence(8731, Monday, 1, "Τ7Δ", "Φυσική", Teacher)
            Using d As New frmSelectAbsentStudents
                d.bwDeleteAbsents.RunWorkerAsync("DELETE FROM Absence WHERE StudentID=" & id & " AND Period=1")
                d.bwSaveAbsents.RunWorkerAsync("INSERT INTO Absence (StudentID, AbDate, TmSynd, Subject, Period, Teacher) VALUES (" & id & ", '" & Monday.ToString("yyyy/MM/dd") & "', N'Τ7Δ', N'Φυσική', 2, N'" & Teacher & "')")
                Dim until = DateTime.Now.AddMinutes(1)
                While (d.bwDeleteAbsents.IsBusy OrElse d.bwSaveAbsents.IsBusy) AndAlso DateTime.Now < until
                    Application.DoEvents()
                End While
                Dim hung = d.bwDeleteAbsents.IsBusy OrElse d.bwSaveAbsents.IsBusy
                ' Idle workers in their place end the loops of workers that wait on each other.
                If hung Then d.bwDeleteAbsents = New ComponentModel.BackgroundWorker : d.bwSaveAbsents = New ComponentModel.BackgroundWorker
                Assert.False(hung, "The workers were still running after a minute.")
            End Using
            Assert.Equal({2}, Sql("SELECT Period FROM Absence WHERE StudentID=@p0", id).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Period"))).ToArray())
        End Sub

        ''' <summary>
        ''' Puts the mouse over the student's surname in the roster and asks the grid's
        ''' CellToolTipTextNeeded handler for the tooltip, as the grid does when the mouse rests there.
        ''' </summary>
        Private Shared Function TipOver(d As frmSelectAbsentStudents, am As Integer) As String
            Dim grid = d.DataGridView2
            Dim row = RowOf(grid, "ΑΜ", am)
            Dim column = row.Cells("Επίθετο").ColumnIndex
            grid.FirstDisplayedScrollingRowIndex = row.Index
            Dim box = grid.GetCellDisplayRectangle(column, row.Index, False)
            Cursor.Position = grid.PointToScreen(New Point(box.X + box.Width \ 2, box.Y + box.Height \ 2))
            Application.DoEvents()
            Dim make = GetType(DataGridViewCellToolTipTextNeededEventArgs).GetConstructors(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).First()
            Dim args = make.GetParameters().Select(Function(p) If(p.ParameterType Is GetType(String), CObj(""), If(p.Name.ToLower().StartsWith("row"), CObj(row.Index), CObj(column)))).ToArray()
            Dim e = CType(make.Invoke(args), DataGridViewCellToolTipTextNeededEventArgs)
            Handle(d, "DataGridView2_CellToolTipTextNeeded", grid, e)
            Return e.ToolTipText
        End Function
    End Class
End Namespace
