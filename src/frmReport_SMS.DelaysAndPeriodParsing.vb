' Builds the delays report for the SMS form and turns typed period lists such as "1-3,5" into
' Integer arrays. GetDelaysMatchingCriteria joins the Absence_ and Students_ rows into a DataTable
' whose columns all hold text. It can be filtered by an optional date and by an optional array of
' periods of the kind GetDelPeriods builds. The two parsers behave identically: each appends to
' arrays the caller passes ByRef and reports bad items as numeric codes rather than exceptions.
' Filter controls share one handler that reloads the totals grid, the preview button acts on the
' visible tab, and CheckNode ticks matching leaves of a TreeView.
#Region "Imports"

Imports System.Data.OleDb

#End Region

Partial Public Class frmReport_SMS
    Inherits System.Windows.Forms.Form

    Private Sub AddColours()
    End Sub

    ''' <summary>
    ''' Declared without a return type, so callers receive the DataTable as Object. Passing Nothing
    ''' for DelPeriods skips the period filter, and an empty AbDate skips the date filter. Because
    ''' OrElse short-circuits, CDate runs on AbDate and on each row's AbDate only when a date was
    ''' given.
    ''' </summary>
    Private Function GetDelaysMatchingCriteria(ByVal DelPeriods As Integer(), ByVal AbDate As String)
        Dim dtReport As DataTable = Nothing

        ' The wait cursor covers the queries below. Delay is trimmed and compared with "0" as a
        ' string, so "2" passes while "0" or an empty value does not. A period counts as selected
        ' when Array.IndexOf finds it in DelPeriods.
        Me.Cursor = Cursors.WaitCursor

        'get Absence with a condition
        Dim AbsOnCriteria = (From Absence In Absence_ Join Students In Students_ _
         On Absence("StudentID") Equals Students("StudentID") _
         Where Trim(Absence("Delay")) > "0" _
         And (AbDate = "" OrElse CDate(Absence("AbDate")) = CDate(AbDate)) _
        And ( _
         DelPeriods Is Nothing OrElse _
         Array.IndexOf(DelPeriods, Absence("Period")) >= 0 _
          ) _
         Select StudentID = Students("StudentID"), AM = Students("AM"), Επίθετο = Students("LastName"), Όνομα = Students("FirstName"), Τάξη = Students("Class"), Περίοδος = Absence("Period"), ΤμήμαΣυνδιδασκαλία = Absence("TmSynd"), Μάθημα = Absence("Subject"), Καθηγητής = Absence("Teacher"), Καθυστέρηση = Absence("Delay")).Distinct().ToList()

        If Not IsNothing(DelPeriods) AndAlso DelPeriods.Length > 1 Then

            Dim AbStudentsOnCriteria = (From Absence In Absence_ Join Students In Students_ _
            On Absence("StudentID") Equals Students("StudentID") _
            Where Trim(Absence("Delay")) > "0" _
            And Array.IndexOf(DelPeriods, Absence("Period")) = 0 _
            Select Students("StudentID")).Distinct().ToList()

            For Count = 1 To DelPeriods.Length - 1
                Dim Count2 = Count
                AbStudentsOnCriteria = (From Absence In Absence_ Join Students In Students_ _
                On Absence("StudentID") Equals Students("StudentID") _
                Where Trim(Absence("Delay")) > "0" _
                And Array.IndexOf(DelPeriods, Absence("Period")) = Count2 _
                Select Students("StudentID")).Distinct().ToList()
            Next

            'load Absence on criteria
            AbsOnCriteria = (From Absence In Absence_ Join Students In Students_ _
             On Absence("StudentID") Equals Students("StudentID") _
            Where Trim(Absence("Delay")) > "0" _
            And Array.IndexOf(DelPeriods, Absence("Period")) >= 0 _
            And (AbDate = "" OrElse CDate(Absence("AbDate")) = CDate(AbDate)) _
            Select StudentID = Students("StudentID"), AM = Students("AM"), Επίθετο = Students("LastName"), Όνομα = Students("FirstName"), Τάξη = Students("Class"), Περίοδος = Absence("Period"), ΤμήμαΣυνδιδασκαλία = Absence("TmSynd"), Μάθημα = Absence("Subject"), Καθηγητής = Absence("Teacher"), Καθυστέρηση = Absence("Delay")).Distinct().ToList()
        End If

        'Datatable for Delays-SMS
        dtReport = New DataTable()
        ' Every column is typed String, so the later sort compares periods as text: "10" sorts
        ' before "2".
        dtReport.Columns.Add("AM", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Επίθετο", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Όνομα", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Τάξη", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Περίοδος", Type:=Type.GetType("System.String"))
        ' The slash is allowed in a column name but not in the anonymous property, hence
        ' ΤμήμαΣυνδιδασκαλία on the query side.
        dtReport.Columns.Add("Τμήμα/Συνδιδασκαλία", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Καθυστέρηση", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Μάθημα", Type:=Type.GetType("System.String"))
        dtReport.Columns.Add("Καθηγητής", Type:=Type.GetType("System.String"))

        ' One table row per query result; StudentID is selected by the query but not copied into
        ' the table.
        For Each dr In AbsOnCriteria
            Dim drnew As DataRow = dtReport.NewRow()
            drnew("AM") = dr.AM
            drnew("Επίθετο") = dr.Επίθετο
            drnew("Όνομα") = dr.Όνομα
            drnew("Τάξη") = dr.Τάξη
            drnew("Περίοδος") = dr.Περίοδος
            drnew("Τμήμα/Συνδιδασκαλία") = dr.ΤμήμαΣυνδιδασκαλία
            drnew("Καθυστέρηση") = dr.Καθυστέρηση
            drnew("Μάθημα") = dr.Μάθημα
            drnew("Καθηγητής") = dr.Καθηγητής

            dtReport.Rows.Add(drnew)
        Next

        'sort the Datatable
        dtReport.DefaultView.Sort = "Τάξη ASC, Επίθετο ASC, Όνομα ASC, Περίοδος ASC"

        Me.Cursor = Cursors.Default

        ' The sort lives only in DefaultView, while the Rows collection keeps query order. A
        ' consumer must read the default view to get class, surname, name and period order.
        Return dtReport
    End Function
    ''' <summary>
    ''' One refresh handler serves the three period boxes, both checkboxes and the date picker, so
    ''' any change reloads the totals through LoaddgvTotals. VB relaxed delegates allow the
    ''' parameterless signature.
    ''' </summary>
    Private Sub TxtAbForPeriod_TextChanged() _
            Handles txtAbForPeriod.TextChanged, txtPrForPeriod.TextChanged, txtDelForPeriod.TextChanged, chkAtleastOnePr.CheckedChanged, dtpTotals.ValueChanged, chkAtleastOneAb.CheckedChanged
        LoaddgvTotals()
    End Sub
    ''' <summary>
    ''' Checking "at least one absence" disables both period boxes and the presence checkbox, and
    ''' unchecking enables them again. The refresh handler above also runs on this event.
    ''' </summary>
    Private Sub ChkAtleastOneAb_CheckedChanged(ByVal sender As Object, ByVal e As _
            System.EventArgs) Handles chkAtleastOneAb.CheckedChanged
        txtAbForPeriod.Enabled = Not chkAtleastOneAb.Checked
        txtPrForPeriod.Enabled = Not chkAtleastOneAb.Checked
        chkAtleastOnePr.Enabled = Not chkAtleastOneAb.Checked
    End Sub

    ''' <summary>
    ''' Parses comma-separated numbers and inclusive ranges into AbPeriods, appending to whatever
    ''' the caller passed. For example, "1-3, 5" gives 1,2,3,5 and duplicates are kept. Bad items
    ''' add codes to ErrorCode: 10 for a non-numeric range end, 30 for a descending range and 20 for
    ''' a non-numeric single value. Good items are still added, so "3-1,4" yields AbPeriods 4 and
    ''' ErrorCode 30.
    ''' </summary>
    Private Sub GetAbOrPrPeriods(ByVal txtString As String, ByRef AbPeriods() As Integer, _
                                   ByRef ErrorCode() As Integer)

        ' Removing spaces first lets " 1 - 3 " parse as "1-3". Splitting an empty string gives one
        ' empty item.
        txtString = Replace(txtString, " ", "")
        Dim SplitByComma() As String = Split(txtString, ",")
        Dim SplitByMinus() As String
        For Each txtValue As String In SplitByComma
            If txtValue.Contains("-") Then
                SplitByMinus = Split(txtValue, "-")
                ' Only the first two parts are read, so "1-2-3" gives 1,2. "-3" has an empty first
                ' part and gets code 10. And evaluates both IsNumeric calls.
                If IsNumeric(SplitByMinus(0)) And IsNumeric(SplitByMinus(1)) Then
                    If Val(SplitByMinus(0)) <= Val(SplitByMinus(1)) Then
                        ' Val returns Double, so count is a Double that is converted on storing
                        ' into the Integer array. Both ends are included: "2-4" adds 2, 3 and 4.
                        For count = Val(SplitByMinus(0)) To Val(SplitByMinus(1))
                            ' The caller may pass Nothing; the first value then creates a
                            ' one-element array.
                            If IsNothing(AbPeriods) Then
                                ReDim Preserve AbPeriods(0)
                                AbPeriods(0) = count
                            Else
                                ' Growing by one: with 3 elements, ReDim to upper bound 3 gives 4
                                ' elements, and Count-1 = 3 is the new slot.
                                ReDim Preserve AbPeriods(AbPeriods.Count)
                                AbPeriods(AbPeriods.Count - 1) = count
                            End If
                        Next
                    Else
                        'Bad query format
                        Dim SingleErrorCode As Integer = 30
                        ' Codes accumulate in input order, one per bad item, so "3-1,x" yields 30
                        ' then 20.
                        If IsNothing(ErrorCode) Then
                            ReDim Preserve ErrorCode(0)
                            ErrorCode(0) = SingleErrorCode
                        Else
                            ReDim Preserve ErrorCode(ErrorCode.Count)
                            ErrorCode(ErrorCode.Count - 1) = SingleErrorCode
                        End If
                    End If
                Else
                    'Bad query format
                    Dim SingleErrorCode As Integer = 10
                    If IsNothing(ErrorCode) Then
                        ReDim Preserve ErrorCode(0)
                        ErrorCode(0) = SingleErrorCode
                    Else
                        ReDim Preserve ErrorCode(ErrorCode.Count)
                        ErrorCode(ErrorCode.Count - 1) = SingleErrorCode
                    End If
                End If
            Else
                'Single Value
                If IsNumeric(txtValue) Then
                    If IsNothing(AbPeriods) Then
                        ReDim Preserve AbPeriods(0)
                        ' The numeric string is converted implicitly to Integer on assignment.
                        AbPeriods(0) = txtValue
                    Else
                        ReDim Preserve AbPeriods(AbPeriods.Count)
                        AbPeriods(AbPeriods.Count - 1) = txtValue
                    End If
                Else
                    ' An empty item is ignored only when the whole input is empty, which leaves
                    ' both arrays untouched. In "1,,2" the middle item gets code 20.
                    If (txtString = "") Then
                    Else
                        'Invalid Values Found
                        Dim SingleErrorCode As Integer = 20
                        If IsNothing(ErrorCode) Then
                            ReDim Preserve ErrorCode(0)
                            ErrorCode(0) = SingleErrorCode
                        Else
                            ReDim Preserve ErrorCode(ErrorCode.Count)
                            ErrorCode(ErrorCode.Count - 1) = SingleErrorCode
                        End If

                    End If

                End If
            End If
        Next txtValue
    End Sub
    ''' <summary>
    ''' Same parsing rules and error codes as GetAbOrPrPeriods, writing into DelPeriods instead; the
    ''' same text produces the same arrays.
    ''' </summary>
    Private Sub GetDelPeriods(ByVal txtString As String, ByRef DelPeriods() As Integer, _
                                   ByRef ErrorCode() As Integer)

        txtString = Replace(txtString, " ", "")
        Dim SplitByComma() As String = Split(txtString, ",")
        Dim SplitByMinus() As String
        For Each txtValue As String In SplitByComma
            If txtValue.Contains("-") Then
                SplitByMinus = Split(txtValue, "-")
                If IsNumeric(SplitByMinus(0)) And IsNumeric(SplitByMinus(1)) Then
                    If Val(SplitByMinus(0)) <= Val(SplitByMinus(1)) Then
                        ' Inclusive range, appended one value at a time; "4-6" adds 4, 5 and 6
                        ' after any values already present.
                        For count = Val(SplitByMinus(0)) To Val(SplitByMinus(1))
                            If IsNothing(DelPeriods) Then
                                ReDim Preserve DelPeriods(0)
                                DelPeriods(0) = count
                            Else
                                ReDim Preserve DelPeriods(DelPeriods.Count)
                                DelPeriods(DelPeriods.Count - 1) = count
                            End If
                        Next
                    Else
                        'Bad query format
                        Dim SingleErrorCode As Integer = 30
                        If IsNothing(ErrorCode) Then
                            ReDim Preserve ErrorCode(0)
                            ErrorCode(0) = SingleErrorCode
                        Else
                            ReDim Preserve ErrorCode(ErrorCode.Count)
                            ErrorCode(ErrorCode.Count - 1) = SingleErrorCode
                        End If
                    End If
                Else
                    'Bad query format
                    Dim SingleErrorCode As Integer = 10
                    If IsNothing(ErrorCode) Then
                        ReDim Preserve ErrorCode(0)
                        ErrorCode(0) = SingleErrorCode
                    Else
                        ReDim Preserve ErrorCode(ErrorCode.Count)
                        ErrorCode(ErrorCode.Count - 1) = SingleErrorCode
                    End If
                End If
            Else
                'Single Value
                If IsNumeric(txtValue) Then
                    If IsNothing(DelPeriods) Then
                        ReDim Preserve DelPeriods(0)
                        DelPeriods(0) = txtValue
                    Else
                        ReDim Preserve DelPeriods(DelPeriods.Count)
                        DelPeriods(DelPeriods.Count - 1) = txtValue
                    End If
                Else
                    ' A completely empty input gives no codes and leaves DelPeriods as passed,
                    ' possibly Nothing.
                    If (txtString = "") Then
                    Else
                        'Invalid Values Found
                        Dim SingleErrorCode As Integer = 20
                        If IsNothing(ErrorCode) Then
                            ReDim Preserve ErrorCode(0)
                            ErrorCode(0) = SingleErrorCode
                        Else
                            ReDim Preserve ErrorCode(ErrorCode.Count)
                            ErrorCode(ErrorCode.Count - 1) = SingleErrorCode
                        End If

                    End If

                End If
            End If
        Next txtValue
    End Sub

    ''' <summary>
    ''' The two tests are independent, so each tab page that reports Visible gets its own preview.
    ''' </summary>
    Private Sub CmdSMSPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles cmdSMSPreview.Click
        If TabControl1.TabPages("TabPage1").Visible Then
            PreviewSMS_Absent()
        End If
        If TabControl1.TabPages("TabPage2").Visible Then
            PreviewSMS_Delay()
        End If
    End Sub
    ''' <summary>
    ''' Returns True if any leaf below the top level has exactly NodeToCheckText as its text. Every
    ''' such leaf at any depth is ticked and scrolled into view, not only the first one.
    ''' </summary>
    Private Function CheckNode(ByVal nodes As TreeNodeCollection, ByVal NodeToCheckText As String, Optional ByVal FoundNode As Boolean = False) As Boolean

        For Each node As TreeNode In nodes
            ' Level > 0 excludes root nodes, and Nodes.Count = 0 restricts matches to leaves.
            If (node.Text = NodeToCheckText AndAlso node.Level > 0 AndAlso node.Nodes.Count = 0) Then
                node.Checked = True
                node.EnsureVisible()
                FoundNode = True
            End If
            ' FoundNode is passed down ByVal and the result is combined on return. The loop keeps
            ' going after a match, so a later sibling subtree is still searched.
            If (CheckNode(node.Nodes, NodeToCheckText, FoundNode)) Then
                FoundNode = True
            End If
        Next node
        Return FoundNode
    End Function

End Class
