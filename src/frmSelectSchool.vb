''' <summary>
''' Fills a combo box with school names and their IDs, and closes with OK when the select button is
''' pressed. Loadcb runs on load and again on every change to the search box. The first run queries
''' the remote server and caches the result in a field. Later runs filter that cached table in
''' memory instead of querying again.
''' </summary>
Public Class frmSelectSchool

    Private sqlResult_SchoolList As DataTable = Nothing

    Private Sub FrmSelectSchool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Loadcb()
    End Sub

    Private Sub Loadcb()

        ' This local shadows the field, so the code uses Me. when it means the cached table.
        Dim sqlResult_SchoolList As DataTable = Nothing
        Dim sqlDS As String = DS_Public
        If GetPublicIP() = IP_Public Then sqlDS = DS_Local
        Dim sqlIC As String = IC_Public_A
        Dim sqlUID As String = UID_Public
        Dim sqlPSW As String = PSW_Public
        Dim scchName As String = txtSearchTerm.Text
        Dim sqlSearchTerm As String = scchName.Replace("'", "''")
        Dim sqlTxt As String = "SELECT SchoolSettingsID, SchoolName FROM tblSchoolSettings WHERE SchoolName<>'' AND SchoolName IN (SELECT DISTINCT SchoolName FROM usgStats WHERE DATEDIFF(Month,usDate,SYSDATETIME())<=6  AND SchoolName like '%" & sqlSearchTerm & "%' UNION SELECT SchoolName FROM tblSchoolSettings WHERE SchoolPublicIP='0.0.0.0' AND SchoolName like '%" & sqlSearchTerm & "%') ORDER BY CASE WHEN SchoolName = 'Επαναφορά Αρχικών Ρυθμίσεων' THEN ' 1' WHEN SchoolName = 'Όνομα Σχολείου Δοκιμαστικής Έκδοσης' THEN ' 2' ELSE SchoolName END ASC"

        If IsNothing(Me.sqlResult_SchoolList) Then
            sqlResult_SchoolList = RunSqlOnRemoteServer(sqlTxt, sqlDS, sqlIC, sqlUID, sqlPSW, 0)
            Me.sqlResult_SchoolList = sqlResult_SchoolList
        Else
            Dim schRows As DataRow() = Me.sqlResult_SchoolList.Select("SchoolName like '*" & EscapeFilterValue(scchName) & "*'")
            ' With no matches the local stays Nothing, so the combo box is bound to Nothing and
            ' shows no entries.
            If schRows.Count > 0 Then
                sqlResult_SchoolList = schRows.CopyToDataTable()
            End If
        End If
        Try
            cbSchoolName.DataSource = sqlResult_SchoolList
            cbSchoolName.DisplayMember = "SchoolName"
            cbSchoolName.ValueMember = "SchoolSettingsID"
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wraps [, ], * and % in brackets and doubles quotes for a DataTable filter, so "a*b" becomes
    ''' "a[*]b".
    ''' </summary>
    Private Shared Function EscapeFilterValue(value As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In value
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub CmdSelect_Click(sender As Object, e As EventArgs) Handles cmdSelect.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtSearchTerm_TextChanged(sender As Object, e As EventArgs) Handles txtSearchTerm.TextChanged
        Loadcb()
    End Sub

End Class
