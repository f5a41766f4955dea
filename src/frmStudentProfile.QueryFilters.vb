Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft

Partial Public Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    Partial Friend NotInheritable Class abj
        Public lgc As DataRow

        Friend Function lgd(sTemp As DataRow) As Boolean
            Return sTemp("POSubject") = lgc("Subject")
        End Function
    End Class

    Friend NotInheritable Class abk
        Public lge As DataRow

        Public Sub New(other As abk)
            If other IsNot Nothing Then lge = other.lge
        End Sub

        Friend Function lgg(sqlRes As DataRow) As Boolean
            ' And evaluates both sides, so lgf must be set even for rows whose ActivityID differs.
            Return sqlRes("ActivityID") = lge("ActivityID") And sqlRes("ActTmSynd").ToString.Contains(lgf.lgh)
        End Function

        Public lgf As abl
    End Class

    Friend NotInheritable Class abl
        Public lgh As String
        Public lgi() As Integer

        Public Sub New(other As abl)
            If other IsNot Nothing Then
                lgh = other.lgh
                ' Both instances now share one array.
                lgi = other.lgi
            End If
        End Sub

        Friend Function lgj(sqlRes As DataRow) As Boolean
            ' Keeps rows with IncludeInDDK true whose ActivityID is not in lgi; lgi must not be
            ' Nothing.
            Return Not lgi.Contains(CInt(sqlRes("ActivityID"))) And sqlRes("IncludeInDDK")
        End Function
    End Class
End Class
