' Prints the fourth page of a 2018-layout registration card and sizes wrapped text for drawing.
' Both page-4 routines look up the student's AM from _StudentID, load that AM's enabled
' custom-field answers in CustomFieldOrder, and pass them to PrintCustomFieldsPage only when some
' exist. They then advance the shared PageNo and request another page. WriteText2p searches for a
' box width whose wrapped height fits a target line count and draws the text in that box.
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs a student row for _StudentID, since Rows(0) is read without checking the row count.
    ''' </summary>
    Private Sub PrintCard2018_Page4(ByVal e As PrintPageEventArgs)

        Dim sqlStud As String = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim dtStudent As DataTable = RunSqlAccessR(sqlStud, -10, 0)
        Dim AM As String = dtStudent.Rows(0).Item("AM")
        Dim CustomFieldsHasRows As Boolean = False

        Dim sql As String = "SELECT tblRegistration_OtherInfo.CustomFieldCode, CustomFieldAns, CustomFieldLongText FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields ON tblRegistration_OtherInfo.CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode " &
            "WHERE CustomFieldEnabled=1 AND AM=(SELECT AM FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID & ") ORDER BY CustomFieldOrder"

        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        ' With zero enabled answers nothing is drawn here, yet the page counter still advances
        ' below.
        CustomFieldsHasRows = (dt.Rows.Count > 0)
        If CustomFieldsHasRows Then
            PrintCustomFieldsPage(e, AM, CustomFieldsHasRows)
        End If

        'END OF 4TH PAGE

        PageNo += 1
        ' Set whether or not the custom-fields page was drawn, so printing always continues past
        ' this page.
        e.HasMorePages = True

    End Sub

    ''' <summary>
    ''' Runs the same steps as PrintCard2018_Page4, for the lim layout.
    ''' </summary>
    Private Sub PrintCard2018_lim_Page4(ByVal e As PrintPageEventArgs)

        Dim sqlStud As String = "SELECT * FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID

        Dim dtStudent As DataTable = RunSqlAccessR(sqlStud, -10, 0)
        Dim AM As String = dtStudent.Rows(0).Item("AM")
        Dim CustomFieldsHasRows As Boolean = False

        Dim sql As String = "SELECT tblRegistration_OtherInfo.CustomFieldCode, CustomFieldAns, CustomFieldLongText FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields ON tblRegistration_OtherInfo.CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode " &
            "WHERE CustomFieldEnabled=1 AND AM=(SELECT AM FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID & ") ORDER BY CustomFieldOrder"

        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        CustomFieldsHasRows = (dt.Rows.Count > 0)
        If CustomFieldsHasRows Then
            PrintCustomFieldsPage(e, AM, CustomFieldsHasRows)
        End If

        'END OF 4TH PAGE

        PageNo += 1
        e.HasMorePages = True

    End Sub

    ''' <summary>
    ''' txt_W and txt_H are returned by reference as the final box size; a Max_W of -1 means no
    ''' upper width limit.
    ''' </summary>
    Private Sub WriteText2p(ByRef e As System.Drawing.Printing.PrintPageEventArgs,
                          ByVal txt2print As String, ByRef txt_W As Integer, ByRef txt_H As Integer,
                          ByVal Lns As Integer, ByVal MyFont As Font, ByVal x As Integer, ByVal y As Integer,
                          ByVal fmt As StringFormat, ByVal myBrush As Brush, Optional ByVal Max_W As Integer = -1, Optional ByVal ln_h As Integer = 20)
        ' Builds Lns lines of "A" so that h is the height of that many lines; Lns=3 gives "A",
        ' CrLf, "A", CrLf, "A", while Lns of 1 or less leaves a single line.
        Dim s As String = "A"
        For i As Integer = 2 To Lns
            s &= vbCrLf & "A"
        Next
        Dim h As Integer = e.Graphics.MeasureString(s, MyFont, e.MarginBounds.Width, StringFormat.GenericDefault).Height
        ' The starting width is the text's width when wrapped at half the margin width.
        txt_W = e.Graphics.MeasureString(txt2print, MyFont, e.MarginBounds.Width / 2, StringFormat.GenericDefault).Width

        txt_H = e.Graphics.MeasureString(txt2print, MyFont, txt_W, StringFormat.GenericDefault).Height
        ' Widen one unit at a time until the text fits in that height, or until it no longer wraps.
        Dim full_W As Integer = Math.Ceiling(e.Graphics.MeasureString(txt2print, MyFont).Width)
        While txt_H > h AndAlso txt_W < full_W
            txt_W += 1
            txt_H = e.Graphics.MeasureString(txt2print, MyFont, txt_W, StringFormat.GenericDefault).Height
        End While
        Dim min_h As Integer = txt_H
        Dim my_w As Integer = txt_W
        ' Scans every width up to Max_W and keeps the narrowest one that gives the smallest
        ' height.
        If Max_W <> -1 Then
            While (txt_W < Max_W)
                txt_W += 1
                txt_H = e.Graphics.MeasureString(txt2print, MyFont, txt_W, StringFormat.GenericDefault).Height
                If txt_H < min_h Then
                    min_h = txt_H
                    my_w = txt_W
                End If
            End While
        End If
        txt_W = my_w
        If Max_W <> -1 Then
            ' The starting width can already exceed Max_W, so it is clamped and the height is
            ' remeasured at that width.
            txt_W = Math.Min(Max_W, txt_W)
            txt_H = e.Graphics.MeasureString(txt2print, MyFont, txt_W, StringFormat.GenericDefault).Height
        End If
        ' The height never drops below ln_h, which is 20 by default.
        txt_H = Math.Max(ln_h, txt_H)
        Dim MyArea As New RectangleF(x, y, txt_W, txt_H)

        e.Graphics.DrawString(txt2print, MyFont, myBrush, MyArea, fmt)

    End Sub


End Class
