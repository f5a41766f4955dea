' Builds the display text for an exam subject and prints the daily blackboard report.
' getFixedExamSubject first asks tblExams_SubjectOfficialName for a code and official name. If
' either is missing, it falls back to the in-memory maps: name to code, then code to replacement
' name. These maps are kept separately for the SchoolType 3 branch and for subjects
' IsSubjectGymnasiou accepts. PrintBlackBoardReport resets the paging counters that the PrintPage
' handler reads, sets up an A4 page, and then prints or previews depending on the dialog.
Imports System
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Data.OleDb

Partial Public Class FrmExams
    Inherits Form

    ''' <summary>
    ''' These are late-bound maps used through ContainsKey and the indexer. They must be assigned
    ''' before getFixedExamSubject reaches its fallback branches.
    ''' </summary>
    Dim MapFields_ExamSubjects As Object
    Dim MapFields_ExamCodes As Object
    Dim MapFields_ExamSubjects_Gymnasio As Object
    Dim MapFields_ExamCodes_Gymnasio As Object

    Private Function getFixedExamSubject(ExamsSubject As String) As String
        Dim DT As DataTable, sql As String
        Dim result = ExamsSubject

        ' Single quotes are doubled so that a name containing an apostrophe stays inside the SQL
        ' literal.
        sql = "SELECT SchoolType, SubjectCode, SubjectOfficial FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & Replace(ExamsSubject, "'", "''") & "'"
        DT = RunSqlAccessR(sql, -10, 0)

        ' Only the first row counts, and it needs both fields non-empty. For example, code "12"
        ' with official name "Algebra" gives "(12) Algebra".
        If DT.Rows.Count > 0 AndAlso DT.Rows(0)("SubjectCode").ToString() <> "" AndAlso DT.Rows(0)("SubjectOfficial").ToString() <> "" Then
            result = "(" & DT.Rows(0)("SubjectCode") & ") " & DT.Rows(0)("SubjectOfficial")
        Else
            ' GET THE SCHOOL INFO TO DETERMINE SCHOOL TYPE
            Dim SchoolInfo = From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType")

            ' LYKEIO
            If SchoolInfo.FirstOrDefault().SchoolType = 3 Then
                ' REMOVE " - Β Σειρά" as it does not exist in the table
                Dim substringsToRemove As String() = { " - Β Σειρά" _
                 }
                ' Only the lookup key loses the suffix; the fixed entry below still uses the
                ' original ExamsSubject text.
                For Each stringToRemove As String In substringsToRemove
                    result = Replace(result, stringToRemove, "")
                Next

                If Not IsNothing(result) Then
                    Dim SubjectCode = ""
                    If MapFields_ExamSubjects.ContainsKey(result) Then
                        SubjectCode = MapFields_ExamSubjects(result)

                        ' GET FIXED ENTRY
                        result = "(" & SubjectCode & ") " & ExamsSubject

                        ' UPDATE CODE
                        If MapFields_ExamCodes.ContainsKey(SubjectCode) Then
                            ' A code that is also in the code map replaces the subject text with
                            ' the mapped name.
                            result = "(" & SubjectCode & ") " & MapFields_ExamCodes(SubjectCode)
                        End If
                    End If
                End If
            End If

            ' GYMNASIO
            If IsSubjectGymnasiou(ExamsSubject) Then
                ' REMOVE " - Β Σειρά" as it does not exist in the table
                Dim substringsToRemove As String() = { " - Β Σειρά" _
                 }
                ' This block runs even if the previous one matched. In that case result already
                ' carries the "(code) " prefix, and that prefixed text becomes the lookup key.
                For Each stringToRemove As String In substringsToRemove
                    result = Replace(result, stringToRemove, "")
                Next

                If Not IsNothing(result) Then
                    Dim SubjectCode = ""
                    If MapFields_ExamSubjects_Gymnasio.ContainsKey(result) Then
                        SubjectCode = MapFields_ExamSubjects_Gymnasio(result)

                        ' GET FIXED ENTRY
                        result = "(" & SubjectCode & ") " & ExamsSubject

                        ' UPDATE CODE
                        If MapFields_ExamCodes_Gymnasio.ContainsKey(SubjectCode) Then
                            result = "(" & SubjectCode & ") " & MapFields_ExamCodes_Gymnasio(SubjectCode)
                        End If
                    End If
                End If
            End If
        End If

        ' Returns the input unchanged when neither the table nor any map matched.
        Return result
    End Function

    Public Sub PrintBlackBoardReport()
        ' These counters are shared with the PrintPage handler, so they are reset here so that
        ' each new report starts at page one and the first record.
        PageNo = 1

        LastRec = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        AA2_Count = 0

        LastRoomRec = 0

        Dim PrDoc As New PrintDocument()
        AddHandler PrDoc.PrintPage, AddressOf PrintDocumentDailyBlackBoardReport_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler PrDoc.BeginPrint, AddressOf ResetReportCounters
        Dim PrDl As New PrintDialog

        Dim I As Integer
        ' Takes the printer's first A4 size; if none is listed, the printer's default paper size
        ' stays.
        For I = 0 To PrDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PrDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(I).Kind = PaperKind.A4 Then
                PrDoc.DefaultPageSettings.PaperSize = PrDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(I)
                Exit For
            End If
        Next I
        ' PrintDocument margins are in hundredths of an inch, so 54 is 0.54 inch.
        PrDoc.DefaultPageSettings.Margins.Left = 54
        PrDoc.DefaultPageSettings.Margins.Right = 54
        PrDoc.DefaultPageSettings.Margins.Top = 50
        PrDoc.DefaultPageSettings.Margins.Bottom = 40
        PrDl.Document = PrDoc

        Dim Rt2 As DialogResult = PrDl.ShowDialog()

        ' Any result other than OK, such as Cancel, opens a preview instead of printing.
        If Rt2 = System.Windows.Forms.DialogResult.OK Then
            PrDoc.Print()
        Else
            Dim PrintPreviewDialog1 As New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PrDoc
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If
        ' Both are disposed only after Print returns or the preview window closes.
        PrDl.Dispose()
        PrDoc.Dispose()
    End Sub
End Class
