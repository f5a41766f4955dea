' Prints multi-page student registration cards through a PrintDocument, whose PrintPage handler is
' called once for each physical page. PrintCard2018_lim sets up an A4 document, with duplex where
' the printer supports it, and then either prints it or previews it. PrintCard2018_PrintPage and
' PrintCard2018_lim_PrintPage rebuild the list of student IDs on every call and draw one page for
' one student. Form fields carry progress between calls: PageNo selects the card page, prevID
' holds the index of the last finished student, and _StudentID is set to the current student
' before each page method runs. PageNo and prevID must be reset before each rendering, and
' _StudentID is restored afterwards because the handlers overwrite it.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

#Region "Printing"

    ''' <summary>
    ''' Printing starts at page PageToPrint of the first student. A value outside 1 to 6 matches no
    ''' case in the handler, so nothing is drawn and the job ends after one page.
    ''' </summary>
    Public Sub PrintCard2018_lim(ByVal PageToPrint As Integer)
        PageNo = PageToPrint
        LastRec = 0
        ' As in PrintCard2018, the form's own record is put back after the print.
        Dim CurStudentID As Integer = _StudentID

        Dim PrintDoc As New System.Drawing.Printing.PrintDocument
        AddHandler PrintDoc.PrintPage, AddressOf PrintCard2018_lim_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' the requested page of the first student.
        AddHandler PrintDoc.BeginPrint, Sub(s, ev)
                                            PageNo = PageToPrint
                                            prevID = -1
                                        End Sub

        Dim PrintDLG As New PrintDialog()

        ' A4 is chosen from the default printer's list before the dialog opens, so a preview
        ' opened after a cancel also uses A4. If no A4 size is listed, the paper size stays
        ' unchanged. Vertical duplex flips on the long edge for portrait pages, and it is only
        ' requested when the printer reports CanDuplex.
        PrintDoc.DefaultPageSettings.Landscape = False

        Dim I As Integer
        For I = 0 To PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(I).Kind = System.Drawing.Printing.PaperKind.A4 Then
                PrintDoc.DefaultPageSettings.PaperSize = PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(I)
                If PrintDoc.DefaultPageSettings.PrinterSettings.CanDuplex Then
                    PrintDoc.DefaultPageSettings.PrinterSettings.Duplex = Drawing.Printing.Duplex.Vertical
                End If
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 50 gives half-inch margins. The handlers start
        ' the three-part block at e.MarginBounds.Top, which is derived from these margins.
        PrintDoc.DefaultPageSettings.Margins.Left = 50
        PrintDoc.DefaultPageSettings.Margins.Right = 50
        PrintDoc.DefaultPageSettings.Margins.Top = 50
        PrintDoc.DefaultPageSettings.Margins.Bottom = 50

        PrintDLG.Document = PrintDoc

        ' Any result other than OK does not cancel the job; the Else branch shows the same
        ' document in a preview window instead.
        Dim result As DialogResult = PrintDLG.ShowDialog()

        If result = DialogResult.OK Then
            ' The A4 search is repeated because the user may have picked another printer in the
            ' dialog, and that printer's PaperSizes list and duplex support can differ from the
            ' default printer's.
            For I = 0 To PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(I).Kind = System.Drawing.Printing.PaperKind.A4 Then
                    PrintDoc.DefaultPageSettings.PaperSize = PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(I)
                    If PrintDoc.DefaultPageSettings.PrinterSettings.CanDuplex Then
                        PrintDoc.DefaultPageSettings.PrinterSettings.Duplex = Drawing.Printing.Duplex.Vertical
                    End If
                    Exit For
                End If
            Next

            ' Print raises the PrintPage event for every page before it returns, so the restore of
            ' _StudentID below runs after all the cards are drawn.
            PrintDoc.Print()
        Else
            ' The modal preview renders through the same handler and returns only when it is
            ' closed, so the restore below also follows any printing started from the preview.
            Dim PrintPrev As PrintPreviewDialog = New PrintPreviewDialog
            PrintPrev.Document = PrintDoc
            PrintPrev.ShowDialog()
        End If
        ' The handler leaves _StudentID set to the last student it drew, so the form's own record
        ' is put back here.
        _StudentID = CurStudentID
    End Sub
    ''' <summary>
    ''' Each call recomputes the student list, skips students 0 to prevID, and draws the page that
    ''' PageNo selects for the next student. Cases 4 to 6 either move PageNo on within the same
    ''' student, or they finish that student by storing its index in prevID and setting PageNo back
    ''' to 1.
    ''' </summary>
    Public Sub PrintCard2018_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim HasMorePages As Boolean = False
        Dim arrID() As Integer = Nothing

        ' Collects the students of the class written as a literal in the query, for a school year
        ' taken from the first row of Settings_.
        If PrintAll_A Then
            Dim sp() As String
            Dim CurrentSchoolYear As String = (From s In Settings_ Select s!SchoolYear)(0)
            ' Unless the previous year is wanted, both halves of the year are incremented, so
            ' "2017-2018" becomes "2018-2019". The String += 1 relies on VB converting the text to
            ' a number and back, and a non-numeric half throws.
            If Not PrintPrevYear Then
                sp = Split((From s In Settings_ Select s!SchoolYear)(0), "-")
                sp(0) += 1
                sp(1) += 1
                CurrentSchoolYear = sp(0) & "-" & sp(1)
            End If
            ' Quotes are doubled so that the year stays a single SQL string literal. A student
            ' matches on either SchoolYear or reSchoolYear, and the ORDER BY fixes the card order
            ' by last name, first name, then AM.
            Dim sql As String = "SELECT tblRegistration_StudentsID FROM tblRegistration_Registration JOIN tblRegistration_Students
ON tblRegistration_Registration.AM=tblRegistration_Students.AM
 WHERE (SchoolYear='" & Replace(CurrentSchoolYear, "'", "''") & "' OR reSchoolYear='" & Replace(CurrentSchoolYear, "'", "''") & "') AND Class='Α' ORDER BY LastName, FirstName, tblRegistration_Registration.AM"

            Dim ds As DataTable = RunSqlAccessR(sql, -10, 0)
            ' A student joined to several registration rows would be returned more than once;
            ' Distinct removes the repeated IDs.
            Dim FoundData = (From sql1 In ds Select sql1("tblRegistration_StudentsID")).Distinct.ToList
            ' ReDim Preserve grows the array by one element for each ID, keeping the query order;
            ' the same pattern is used for the second list.
            For Each tt In FoundData
                If IsNothing(arrID) Then
                    ReDim arrID(0)
                    arrID(0) = tt
                Else
                    ReDim Preserve arrID(arrID.Length)
                    arrID(arrID.Length - 1) = tt
                End If
            Next
        End If

        'tm/syn
        If printTmSynd <> "" Then
            ' Adds students whose class equals printTmSynd, or whose StudentChoices contain it as
            ' a choice. These IDs are appended after any IDs from the first list, so when both
            ' options are set they print in a single job.
            Dim sql As String = "SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM IN (SELECT AM FROM Students WHERE Class='" & Replace(printTmSynd, "'", "''") & "') OR AM IN (SELECT AM FROM Students WHERE StudentID IN (SELECT StudentID From StudentChoices WHERE Choice='" & Replace(printTmSynd, "'", "''") & "'))"


            Dim ds As DataTable = RunSqlAccessR(sql, -10, 0)

            For Each row As DataRow In ds.Rows
                If IsNothing(arrID) Then
                    ReDim arrID(0)
                    arrID(0) = row("tblRegistration_StudentsID")
                Else
                    ReDim Preserve arrID(arrID.Length)
                    arrID(arrID.Length - 1) = row("tblRegistration_StudentsID")
                End If
            Next
        End If

        ' When neither option produced IDs, only the form's current student is printed.
        If IsNothing(arrID) Then
            ReDim arrID(0)
            arrID(0) = _StudentID
        End If
        ' Because the list is rebuilt on every call, prevID alone carries the progress: it is -1
        ' before any card is finished, and indexes up to it are skipped. For example, with three
        ' students and prevID = 0, index 0 is skipped and the page is drawn for index 1.
        For i = 0 To arrID.Length - 1
            If i > prevID Then
                _StudentID = arrID(i)
                ' Pages 1 to 3 return straight after drawing, so e.HasMorePages and PageNo are
                ' left exactly as the called page method sets them.
                Select Case PageNo
                    Case 1
                        PrintCard2018_Page1(e)
                        Return
                    Case 2
                        PrintCard2018_Page2(e)
                        Return
                    Case 3
                        PrintCard2018_Page3(e)
                        Return
                    Case 4

                        ' Any enabled row in tblRegistration_CustomFields turns page 4 into the
                        ' custom-fields page; this query runs again on every page 4 call.
                        Dim PrintDetails_CustomSQL As Boolean = False
                        Dim sqlF As String = "SELECT * FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1"
                        Dim ds3 As DataTable = RunSqlAccessR(sqlF, -10, 0)
                        PrintDetails_CustomSQL = ds3.Rows.Count > 0

                        If PrintDetails_CustomSQL Then
                            PrintCard2018_Page4(e)
                            Return
                        End If

                        ' Without custom fields, a true PrintRegSep in the first Settings row
                        ' leaves page 4 empty and moves the three-part block to page 5. A null,
                        ' false or missing value draws the block on this page instead.
                        Dim PrintDetails As Boolean = False
                        Dim dbNullFlag As Boolean = True
                        Dim ss1 As String = "SELECT PrintRegSep, PrintAM FROM Settings"
                        Dim dtSettings As Object = RunSqlAccessR(ss1, -10, 0)
                        If dtSettings.Rows.Count > 0 Then
                            If Not IsDBNull(dtSettings.Rows(0).Item("PrintRegSep")) Then
                                If dtSettings.Rows(0).Item("PrintRegSep") Then
                                    PrintDetails = True
                                End If
                            End If
                        End If

                        If Not PrintDetails_CustomSQL And PrintDetails Then
                            e.HasMorePages = True
                            PageNo += 1
                            Return
                        End If

                        ' Parts 0, 1 and 2 of the block are drawn in order, each call receiving
                        ' OYL1, which starts at the top margin.
                        Dim OYL1 As Integer = e.MarginBounds.Top

                        PrintCard2018_Page5(0, e, OYL1)

                        PrintCard2018_Page5(1, e, OYL1)

                        PrintCard2018_Page5(2, e, OYL1)
                        ' For every student except the last, the card ends here and the next call
                        ' draws page 1 of the next student. For the last student no branch sets
                        ' e.HasMorePages, so it keeps its default of False and the job ends with
                        ' this page.
                        HasMorePages = True
                        If i <> (arrID.Length - 1) And HasMorePages Then
                            prevID = i
                            PageNo = 1
                            e.HasMorePages = True
                            Return
                        End If
                    ' This case is reached after page 4 deferred the block. The block is drawn
                    ' first, and then an enabled custom field adds page 6 for the same student.
                    Case 5
                        Dim OYL1 As Integer = e.MarginBounds.Top

                        PrintCard2018_Page5(0, e, OYL1)

                        PrintCard2018_Page5(1, e, OYL1)

                        PrintCard2018_Page5(2, e, OYL1)
                        Dim PrintDetails_CustomSQL As Boolean = False
                        Dim sqlF As String = "SELECT * FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1"
                        Dim ds3 As DataTable = RunSqlAccessR(sqlF, -10, 0)
                        PrintDetails_CustomSQL = ds3.Rows.Count > 0

                        If PrintDetails_CustomSQL Then
                            e.HasMorePages = True
                            PageNo += 1
                            Return
                        End If
                        HasMorePages = True
                        If i <> (arrID.Length - 1) And HasMorePages Then
                            prevID = i
                            PageNo = 1
                            e.HasMorePages = True
                            Return
                        End If
                    ' Nothing is drawn here, so this page comes out empty; it only ends the
                    ' student's card, in the same way as cases 4 and 5.
                    Case 6

                        HasMorePages = True
                        If i <> (arrID.Length - 1) And HasMorePages Then
                            prevID = i
                            PageNo = 1
                            e.HasMorePages = True
                            Return
                        End If

                End Select
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Follows PrintCard2018_PrintPage step for step, but calls the _lim page methods and also
    ''' handles the case where there is no student at all.
    ''' </summary>
    Public Sub PrintCard2018_lim_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim HasMorePages As Boolean = False
        Dim arrID() As Integer = Nothing
        If PrintAll_A Then
            Dim sp() As String
            Dim CurrentSchoolYear As String = (From s In Settings_ Select s!SchoolYear)(0)
            If Not PrintPrevYear Then
                sp = Split((From s In Settings_ Select s!SchoolYear)(0), "-")
                sp(0) += 1
                sp(1) += 1
                CurrentSchoolYear = sp(0) & "-" & sp(1)
            End If
            Dim sql As String = "SELECT tblRegistration_StudentsID FROM tblRegistration_Registration JOIN tblRegistration_Students
ON tblRegistration_Registration.AM=tblRegistration_Students.AM
 WHERE (SchoolYear='" & Replace(CurrentSchoolYear, "'", "''") & "' OR reSchoolYear='" & Replace(CurrentSchoolYear, "'", "''") & "') AND Class='Α' ORDER BY LastName, FirstName, tblRegistration_Registration.AM"

            Dim ds As DataTable = RunSqlAccessR(sql, -10, 0)
            Dim FoundData = (From sql1 In ds Select sql1("tblRegistration_StudentsID")).Distinct.ToList
            For Each tt In FoundData
                If IsNothing(arrID) Then
                    ReDim arrID(0)
                    arrID(0) = tt
                Else
                    ReDim Preserve arrID(arrID.Length)
                    arrID(arrID.Length - 1) = tt
                End If
            Next
        End If

        'tm/syn
        If printTmSynd <> "" Then
            Dim sql As String = "SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM IN (SELECT AM FROM Students WHERE Class='" & Replace(printTmSynd, "'", "''") & "') OR AM IN (SELECT AM FROM Students WHERE StudentID IN (SELECT StudentID From StudentChoices WHERE Choice='" & Replace(printTmSynd, "'", "''") & "'))"


            Dim ds As DataTable = RunSqlAccessR(sql, -10, 0)

            For Each row As DataRow In ds.Rows
                If IsNothing(arrID) Then
                    ReDim arrID(0)
                    arrID(0) = row("tblRegistration_StudentsID")
                Else
                    ReDim Preserve arrID(arrID.Length)
                    arrID(arrID.Length - 1) = row("tblRegistration_StudentsID")
                End If
            Next
        End If

        ' Falls back to the form's student only when _StudentID is not -1; otherwise arrID stays
        ' Nothing.
        If IsNothing(arrID) And _StudentID <> -1 Then
            ReDim arrID(0)
            arrID(0) = _StudentID
        End If
        ' With no IDs, nothing is drawn and e.HasMorePages stays False, so the job is a single
        ' empty page.
        If Not IsNothing(arrID) Then
            For i = 0 To arrID.Length - 1
                If i > prevID Then
                    _StudentID = arrID(i)
                    Select Case PageNo
                        Case 1
                            PrintCard2018_lim_Page1(e)
                            Return
                        Case 2
                            PrintCard2018_lim_Page2(e)
                            Return
                        Case 3
                            PrintCard2018_lim_Page3(e)
                            Return
                        ' Makes the same choice as the full variant. Enabled custom fields give
                        ' the _lim page 4; otherwise a true PrintRegSep leaves this page empty and
                        ' defers the block to page 5, and any other value draws the block here.
                        Case 4

                            Dim PrintDetails_CustomSQL As Boolean = False
                            Dim sqlF As String = "SELECT * FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1"
                            Dim ds3 As DataTable = RunSqlAccessR(sqlF, -10, 0)
                            PrintDetails_CustomSQL = ds3.Rows.Count > 0

                            If PrintDetails_CustomSQL Then
                                PrintCard2018_lim_Page4(e)
                                Return
                            End If

                            Dim PrintDetails As Boolean = False
                            Dim dbNullFlag As Boolean = True
                            Dim ss1 As String = "SELECT PrintRegSep, PrintAM FROM Settings"
                            Dim dtSettings As Object = RunSqlAccessR(ss1, -10, 0)
                            If dtSettings.Rows.Count > 0 Then
                                If Not IsDBNull(dtSettings.Rows(0).Item("PrintRegSep")) Then
                                    If dtSettings.Rows(0).Item("PrintRegSep") Then
                                        PrintDetails = True
                                    End If
                                End If
                            End If

                            If Not PrintDetails_CustomSQL And PrintDetails Then
                                e.HasMorePages = True
                                PageNo += 1
                                Return
                            End If

                            ' Parts 0, 1 and 2 all receive OYL1, which starts at the top margin.
                            Dim OYL1 As Integer = e.MarginBounds.Top

                            PrintCard2018_lim_Page5(0, e, OYL1)

                            PrintCard2018_lim_Page5(1, e, OYL1)

                            PrintCard2018_lim_Page5(2, e, OYL1)
                            HasMorePages = True
                            If i <> (arrID.Length - 1) And HasMorePages Then
                                prevID = i
                                PageNo = 1
                                e.HasMorePages = True
                                Return
                            End If
                        ' Draws the deferred block; enabled custom fields then add page 6 before
                        ' the next student starts.
                        Case 5
                            Dim OYL1 As Integer = e.MarginBounds.Top

                            PrintCard2018_lim_Page5(0, e, OYL1)

                            PrintCard2018_lim_Page5(1, e, OYL1)

                            PrintCard2018_lim_Page5(2, e, OYL1)

                            Dim PrintDetails_CustomSQL As Boolean = False
                            Dim sqlF As String = "SELECT * FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1"
                            Dim ds3 As DataTable = RunSqlAccessR(sqlF, -10, 0)
                            PrintDetails_CustomSQL = ds3.Rows.Count > 0

                            If PrintDetails_CustomSQL Then
                                e.HasMorePages = True
                                PageNo += 1
                                Return
                            End If

                            HasMorePages = True
                            If i <> (arrID.Length - 1) And HasMorePages Then
                                prevID = i
                                PageNo = 1
                                e.HasMorePages = True
                                Return
                            End If
                        ' This page is left empty and only moves on to the next student, or ends
                        ' the job after the last one.
                        Case 6

                            HasMorePages = True
                            If i <> (arrID.Length - 1) And HasMorePages Then
                                prevID = i
                                PageNo = 1
                                e.HasMorePages = True
                                Return
                            End If

                    End Select
                End If
            Next i
        End If
    End Sub


#End Region

End Class
