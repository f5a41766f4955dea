' Fills the suggestion lists of the form's text boxes from a DataTable by walking the control tree
' depth-first. Each TextBox name, minus its first three characters, is matched to a column, and
' that column's values become the box's custom autocomplete source. A few boxes instead merge
' several name columns or filter by cmbSex, and the listed phone and number boxes get no
' suggestions. cmbSex.Text is read when the method runs, so the first-name list reflects the sex
' selected at that moment.
Partial Public Class frmRegistration_RegisterStudent
    Private Sub AutoCompleteRecursive(ctrl As Control, dt As DataTable)
        For Each ctrlc As Control In ctrl.Controls
            'Recursive scanning of controls in group controls.  
            If TypeOf ctrlc Is TextBox Then
                Dim txt As TextBox = ctrlc
                ' A name shorter than three characters ends the whole call rather than skipping
                ' one box, so later siblings and their children in this container are not visited.
                If txt.Name.Length - 3 < 0 Then Exit Sub
                ' Drops the three-character prefix, e.g. "txtFirstName" gives "FirstName", which
                ' is the column name looked up in dt.
                Dim TextboxnameSuffix As String = Strings.Right(txt.Name, txt.Name.Length - 3)

                ' The named cases do not depend on col and leave the loop with Exit For after
                ' filling once. If their column is missing, Continue For runs for every column and
                ' the box is left unchanged.
                For Each col As DataColumn In dt.Columns
                    Select Case txt.Name
                        ' An empty case, so these boxes keep whatever autocomplete settings they
                        ' already had.
                        Case "txtStMobNo", "txtHomeLandLine", "txtF_WorkPhone", "txtF_MobPhone", "txtM_WorkPhone", "txtM_MobPhone", "txtArrivalYear", "txtStayPermitNumber"

                        Case "txtFirstName"
                            If Not dt.Columns.Contains(TextboxnameSuffix) Then Continue For
                            Dim FatherColumn As String = "FatherName"
                            With txt
                                ' Clearing first keeps repeated calls from piling up entries.
                                .AutoCompleteCustomSource.Clear()
                                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                .AutoCompleteSource = AutoCompleteSource.CustomSource
                                ' Like treats cmbSex.Text as a pattern, so wildcard characters in
                                ' it widen the match. Names of students of the chosen sex are
                                ' joined with names of rows whose FatherName is "Unknown", and
                                ' Union drops duplicates.
                                Dim FatherNamesInSex = dt.Rows.Cast(Of DataRow).Where(Function(row) row("Sex").ToString Like cmbSex.Text).Select(Function(row) row("FirstName").ToString)
                                Dim OtherNames = dt.Rows.Cast(Of DataRow).Where(Function(row) row(FatherColumn).ToString Like "Unknown").Select(Function(row) row("FirstName").ToString)
                                .AutoCompleteCustomSource.AddRange(FatherNamesInSex.Union(OtherNames).ToArray)
                            End With
                            Exit For

                        Case "txtGuardianName"
                            If Not dt.Columns.Contains(TextboxnameSuffix) Then Continue For
                            With txt
                                .AutoCompleteCustomSource.Clear()
                                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                .AutoCompleteSource = AutoCompleteSource.CustomSource
                                Dim AllNames = dt.Rows.Cast(Of DataRow).Select(Function(row) row("FirstName").ToString)
                                Dim AllFatherNames = dt.Rows.Cast(Of DataRow).Select(Function(row) row("FatherName").ToString)
                                Dim AllMotherNames = dt.Rows.Cast(Of DataRow).Select(Function(row) row("MotherName").ToString)
                                ' The guardian pool mixes student, father and mother first names,
                                ' each appearing once.
                                Dim FatherNamesCustom = AllNames.Union(AllFatherNames).Union(AllMotherNames)
                                .AutoCompleteCustomSource.AddRange(FatherNamesCustom.ToArray)
                            End With
                            Exit For

                        Case "txtGuardianLastname"
                            If Not dt.Columns.Contains(TextboxnameSuffix) Then Continue For
                            With txt
                                .AutoCompleteCustomSource.Clear()
                                .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                .AutoCompleteSource = AutoCompleteSource.CustomSource
                                Dim StNamesLst = dt.Rows.Cast(Of DataRow).Select(Function(row) row("LastName").ToString)
                                Dim FatherNamesLst = dt.Rows.Cast(Of DataRow).Select(Function(row) row("FatherLastName").ToString)
                                Dim MotherNamesLst = dt.Rows.Cast(Of DataRow).Select(Function(row) row("MotherLastName").ToString)
                                ' The same merge applied to the three last-name columns.
                                Dim FatherMotherNames = StNamesLst.Union(FatherNamesLst).Union(MotherNamesLst)
                                .AutoCompleteCustomSource.AddRange(FatherMotherNames.ToArray)
                            End With
                            Exit For

                        Case Else
                            ' Only the column whose name equals the suffix fills the box. Column
                            ' names are unique, so this happens once, and duplicate values are
                            ' kept.
                            If col.ColumnName = TextboxnameSuffix Then
                                With txt
                                    .AutoCompleteCustomSource.Clear()
                                    .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                    .AutoCompleteSource = AutoCompleteSource.CustomSource
                                    Dim ColumnEntries = (From row As DataRow In dt.Rows Select Entry = row(TextboxnameSuffix).ToString).ToArray
                                    .AutoCompleteCustomSource.AddRange(ColumnEntries)
                                End With
                            End If
                    End Select

                Next
            End If
            ' Any control with children is scanned, so text boxes nested in panels or group boxes
            ' at any depth are reached.
            If ctrlc.Controls.Count > 0 Then
                AutoCompleteRecursive(ctrlc, dt) 'GroupControls of GroupControls
            End If
        Next
    End Sub
End Class
