' On load, the form moves the start date to the server's current date, shrinks itself on small
' screens, fills the grid, decides whether the SMS button appears, then shows the student's photo.
' Both the class lookup and the photo query read the student ID from lblID, so it must hold that
' ID before the form loads.
Imports System.IO

Partial Public Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    Private Sub frmStudentAbsenceDetails_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only the date part is compared, so a time difference on the same day does not reset the
        ' picker.
        If dtpFrom.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            dtpFrom.Value = GetDateTimeFromSQLServer()
        End If
        Dim width = Screen.PrimaryScreen.Bounds.Width
        Dim height = Screen.PrimaryScreen.Bounds.Height
        ' Either dimension being small triggers scaling, e.g. 1280x576 becomes 960x432.
        If width < 1000 Or height < 600 Then
            AutoScroll = True
            Me.Size = New Size(CInt(width * 0.75), CInt(height * 0.75))
        End If
        ShowDGV()
        Dim sql = "SELECT YTSendSMS FROM Settings"
        Dim tempTbl As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim ytSendSms = False
        If Not IsDBNull(tempTbl.Rows(0)("YTSendSMS")) Then
            If CBool(tempTbl.Rows(0)("YTSendSMS")) = True Then
                ytSendSms = True
            End If
        End If
        ' Takes the first matching student's class, or Nothing if no student matches.
        Dim cls = (From st In Students_
                  Where st("StudentID") = Val(Me.lblID.Text)
                  Select st("Class")).ElementAtOrDefault(0)
        ' Privilege level 4 or lower always sees the button; other users see it only when the
        ' setting is on and the class is listed.
        If UserPrivilages() <= 4 Or (ytSendSms = True AndAlso GetYTClasses().Contains(CStr(cls)) = True) Then
            cmdSendSMS.Visible = True
        End If

        LoadStudentPicture()

        SetSelect(Me)
    End Sub

    Private Sub LoadStudentPicture()
        If Me.lblAM.Text = 0 Then
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Me.pbStudentImage.Visible = False
        Dim sql = "SELECT Class, AM, LastName, FirstName, Photo FROM Students " &
                  "WHERE StudentID= " & Val(lblID.Text)
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)("Photo")) Then

                Dim byteBLOBData() As Byte = dt.Rows(0)("Photo")
                If Not byteBLOBData Is Nothing Then
                    Using stmBLOBData = New IO.MemoryStream(byteBLOBData, 0, byteBLOBData.Length)
                        stmBLOBData.Write(byteBLOBData, 0, byteBLOBData.Length)
                        Using img = System.Drawing.Image.FromStream(stmBLOBData, True)
                            ' The image is copied into a new Bitmap because the source image is
                            ' disposed along with its stream.
                            pbStudentImage.BackgroundImage = New System.Drawing.Bitmap(img)
                        End Using
                    End Using
                    pbStudentImage.Visible = True
                End If
            Else
                ' The picture box stays hidden here, as it was set at the start of this method.
                pbStudentImage.BackgroundImage = Nothing
            End If
        End If
        Cursor = Cursors.Default
    End Sub
End Class
