Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft

Partial Public Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    Partial Friend NotInheritable Class SubjectMatch
        Public Subject As DataRow

        Friend Function MatchesSubject(sTemp As DataRow) As Boolean
            Return sTemp("POSubject") = Subject("Subject")
        End Function
    End Class

    Friend NotInheritable Class ActivityMatch
        Public Activity As DataRow

        Public Sub New(other As ActivityMatch)
            If other IsNot Nothing Then Activity = other.Activity
        End Sub

        Friend Function MatchesActivityAndTmSynd(sqlRes As DataRow) As Boolean
            ' And evaluates both sides, so Filter must be set even for rows whose ActivityID differs.
            Return sqlRes("ActivityID") = Activity("ActivityID") And sqlRes("ActTmSynd").ToString.Contains(Filter.TmSynd)
        End Function

        Public Filter As ActivityFilter
    End Class

    Friend NotInheritable Class ActivityFilter
        Public TmSynd As String
        Public ExcludedActivityIDs() As Integer

        Public Sub New(other As ActivityFilter)
            If other IsNot Nothing Then
                TmSynd = other.TmSynd
                ' Both instances now share one array.
                ExcludedActivityIDs = other.ExcludedActivityIDs
            End If
        End Sub

        Friend Function IsIncludedAndNotExcluded(sqlRes As DataRow) As Boolean
            ' Keeps rows with IncludeInDDK true whose ActivityID is not in ExcludedActivityIDs, which
            ' must not be Nothing.
            Return Not ExcludedActivityIDs.Contains(CInt(sqlRes("ActivityID"))) And sqlRes("IncludeInDDK")
        End Function
    End Class
End Class
