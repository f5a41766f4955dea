Public Class frmStudentSpecialNeedsAddEdit

    ''' <summary>
    ''' Backing store for the record key. The value -1 marks an unsaved entry and drives the
    ''' insert-or-update choice in btnSave_Click, the edit load on Load and the guard in
    ''' btnDelete_Click.
    ''' </summary>
    Public _tblSpecialNeedsStudentsID As Integer = -1
    ''' <summary>
    ''' Exposes the integer key as String, and VB converts in both directions. The Get returns text
    ''' such as "42", and the Set needs numeric text or the conversion throws an
    ''' InvalidCastException.
    ''' </summary>
    Public Property tblSpecialNeedsStudentsID() As String
        Get
            Return _tblSpecialNeedsStudentsID
        End Get
        Set(value As String)
            _tblSpecialNeedsStudentsID = value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: loadAlways builds the check lists and combos first, because loadEdit ticks
    ''' items in those lists by their text and would find nothing to tick in an empty list.
    ''' </summary>
    Private Sub frmStudentSpecialNeedsAddEdit_Load(sender As Object, e As EventArgs) Handles Me.Load
        loadAlways()
        If _tblSpecialNeedsStudentsID <> -1 Then
            loadEdit()
        End If
    End Sub

    ''' <summary>
    ''' Fills the form from the row with the current key. Only the first returned row is read, and
    ''' nothing changes when no row matches.
    ''' </summary>
    Private Sub loadEdit()
        btnSave.Text = "Ενημέρωση"
        ' The AM is locked while editing, so txtAM_TextChanged cannot switch the form to another
        ' student under the same key.
        txtAM.Enabled = False
        Dim sqlQuery As String = "SELECT * FROM tblSpecialNeedsStudents WHERE tblSpecialNeedsStudentsID=" & _tblSpecialNeedsStudentsID
        Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
        If dt.Rows.Count > 0 Then
            ' Setting txtAM.Text raises txtAM_TextChanged when the text changes, which looks up
            ' the AM and reloads through loadAlways and loadEdit before the remaining lines here
            ' run. AM, Sex, ID_No and Ar_Fak are assigned without ToString, so a DBNull in them
            ' raises a cast error, while the later columns turn null into empty text.
            txtAM.Text = dt.Rows(0)("AM")
            cbSex.Text = dt.Rows(0)("Sex")
            txtID.Text = dt.Rows(0)("ID_No")
            txtFileID.Text = dt.Rows(0)("Ar_Fak")
            txtComments.Text = dt.Rows(0)("comments").ToString

            ' Stored lists are codes joined by ", ", the format lvDiefkolynseis_ItemChecked
            ' writes. Ticking an item raises ItemChecked, which rebuilds the matching text box, so
            ' txtProblems and its siblings are filled indirectly here. A stored code with no
            ' matching list item never reaches the text; for example, "3, 7" ticks items 3 and 7
            ' and leaves "3, 7" in txtProblems.
            Dim problems As String() = dt.Rows(0)("problems").ToString.Split(New String() {", "}, StringSplitOptions.None)
            For Each itm As ListViewItem In lvProblems.Items
                If problems.Contains(itm.Text) Then itm.Checked = True
            Next

            Dim diefkolynseis As String() = dt.Rows(0)("diefkolynseis").ToString.Split(New String() {", "}, StringSplitOptions.None)
            For Each itm As ListViewItem In lvDiefkolynseis.Items
                If diefkolynseis.Contains(itm.Text) Then itm.Checked = True
            Next

            Dim apallages As String() = dt.Rows(0)("apallages").ToString.Split(New String() {", "}, StringSplitOptions.None)
            For Each itm As ListViewItem In lvApallages.Items
                If apallages.Contains(itm.Text) Then itm.Checked = True
            Next

            Dim categories As String() = dt.Rows(0)("category").ToString.Split(New String() {", "}, StringSplitOptions.None)
            For Each itm As ListViewItem In lvCategory.Items
                If categories.Contains(itm.Text) Then itm.Checked = True
            Next

            ' magnify is stored as "font, type, size", and each part is applied only if present,
            ' so a single value sets just the font name.
            Dim magnify As String() = dt.Rows(0)("magnify").ToString.Split(New String() {", "}, StringSplitOptions.None)
            If magnify.Length > 0 Then cbMagnifyFontName.Text = magnify(0)
            If magnify.Length > 1 Then cbMagnifyFontType.Text = magnify(1)
            If magnify.Length > 2 Then txtMagnifyFontSize.Text = magnify(2)
            ' The summary keeps the raw stored text, which the save methods write back unless
            ' btnMagnifyAdd_Click replaces it.
            lblMagnifySummary.Text = dt.Rows(0)("magnify").ToString

            ' Each stirixi entry is "subject@periods". Pieces without "@", including the single
            ' empty piece from an empty column, are skipped.
            Dim stirixis As String() = dt.Rows(0)("stirixi").ToString.Split(New String() {", "}, StringSplitOptions.None)
            For Each stirixi As String In stirixis
                Dim subjectParts As String() = stirixi.ToString.Split(New String() {"@"}, StringSplitOptions.None)
                If subjectParts.Length > 1 Then
                    ' exists stays True only when no row of lvStirixi already has this subject, so
                    ' a subject repeated in the stored text is added once.
                    Dim exists As Boolean = True
                    For Each itm2 As ListViewItem In lvStirixi.Items
                        If itm2.Text = subjectParts(0) Then exists = False
                    Next
                    If exists = True Then addStirixiSubject(subjectParts(0), subjectParts(1))
                End If
            Next

            ' Home entries are "subject@periods@teacherID", parsed the same way and deduplicated
            ' against lvHome.
            Dim homes As String() = dt.Rows(0)("homeSubjects").ToString.Split(New String() {", "}, StringSplitOptions.None)
            For Each home As String In homes
                Dim subjectParts As String() = home.ToString.Split(New String() {"@"}, StringSplitOptions.None)
                If subjectParts.Length > 1 Then
                    Dim exists As Boolean = True
                    For Each itm2 As ListViewItem In lvHome.Items
                        If itm2.Text = subjectParts(0) Then exists = False
                    Next
                    ' A missing or empty third part becomes -1, which addHomeSubject keeps as no
                    ' teacher; for example, "Maths@2@" adds Maths with 2 periods and ID -1.
                    If exists = True Then addHomeSubject(subjectParts(0), subjectParts(1), If(subjectParts.Length = 3, If(subjectParts(2) = "", -1, subjectParts(2)), -1))
                End If
            Next

            ' Student details come from Students by exact AM, with apostrophes doubled so the
            ' literal stays valid. The labels keep their text when no student matches.
            sqlQuery = "SELECT [LastName], [FirstName], [Class], [OMP] FROM [Students] WHERE AM='" & dt.Rows(0)("AM").ToString.Replace("'", "''") & "'"
            dt = RunSqlAccessR(sqlQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                lblLastName.Text = dt.Rows(0)("LastName")
                lblFirstName.Text = dt.Rows(0)("FirstName")
                lblClass.Text = dt.Rows(0)("Class")
                lblOMPKat.Text = dt.Rows(0)("OMP")
            End If
            txtAM.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every list and combo that does not depend on a loaded record, wires the
    ''' close-on-click handlers and hides the optional tab pages.
    ''' </summary>
    Private Sub loadAlways()
        LoadDiefkolynseis()
        LoadProblems()
        LoadSubjects()
        LoadCategories()
        loadcbHomeHomeTeachers()

        ' These four text boxes open their own lists on click, so they are left out. Every other
        ' text box, label and combo box directly in Me.Controls closes the open list when clicked
        ' or focused; controls nested in panels or tab pages are not visited.
        Dim names As String() = New String() {"txtApallages", "txtDieykolynseis", "txtProblems", "txtCategory"}
        For Each ctl As Control In Me.Controls
            If TypeOf ctl Is TextBox Then
                Dim myBox As TextBox = CType(ctl, TextBox)
                If Not names.Contains(ctl.Name) Then
                    AddHandler myBox.Click, Sub() closeLvs()
                    AddHandler myBox.GotFocus, Sub() closeLvs()
                End If
            End If

            If TypeOf ctl Is Label Then
                Dim lbl As Label = CType(ctl, Label)
                AddHandler lbl.Click, Sub() closeLvs()
                AddHandler lbl.GotFocus, Sub() closeLvs()
            End If

            If TypeOf ctl Is ComboBox Then
                Dim cb As ComboBox = CType(ctl, ComboBox)
                AddHandler cb.Click, Sub() closeLvs()
                AddHandler cb.GotFocus, Sub() closeLvs()
            End If
        Next

        ' The pages are copied with ToList so they can be removed while looping. Only tpStirixi
        ' stays, and tpMagnify and tpHome return only through txtProblems_TextChanged when their
        ' codes are chosen.
        For Each tp As TabPage In Me.tcExtraSettings.TabPages.Cast(Of TabPage).ToList()
            Dim names2 As String() = New String() {"tpStirixi"}
            If Not names2.Contains(tp.Name) Then
                tcExtraSettings.TabPages.Remove(tp)
            End If
        Next
    End Sub

    Private Sub frmStudentSpecialNeedsAddEdit_Click(sender As Object, e As EventArgs) Handles Me.Click
        closeLvs()
    End Sub

    ''' <summary>
    ''' Hides all four pop-up lists, and their VisibleChanged handler then resets the drop button
    ''' captions.
    ''' </summary>
    Private Sub closeLvs()

        lvApallages.Visible = False
        lvDiefkolynseis.Visible = False
        lvProblems.Visible = False
        lvCategory.Visible = False
    End Sub

    ''' <summary>
    ''' The dictionary key becomes the item text, which ItemChecked joins and the save methods
    ''' store; the value appears in the second column. Clear also drops columns, so the headers are
    ''' added again on each call.
    ''' </summary>
    Private Sub LoadDiefkolynseis()
        lvDiefkolynseis.Height = 300
        lvDiefkolynseis.Clear()
        lvDiefkolynseis.Columns.Add("Κωδικός")
        lvDiefkolynseis.Columns.Add("Διευκόλυνση")

        For Each kvp As KeyValuePair(Of String, String) In SpecialNeedsParoxesDic
            Dim newItem As New ListViewItem(kvp.Key.ToString)
            newItem.SubItems.Add(kvp.Value)
            lvDiefkolynseis.Items.Add(newItem)
            ' Resizing by content and then by header leaves each column wide enough for both.
            ' Because it runs after each item, the final widths fit the whole list.
            lvDiefkolynseis.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvDiefkolynseis.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        Next
    End Sub

    Private Sub LoadProblems()
        lvProblems.Height = 300
        lvProblems.Clear()
        lvProblems.Columns.Add("Κωδικός")
        lvProblems.Columns.Add("Πρόβλημα")
        ' Same pattern as LoadDiefkolynseis, filled from SpecialNeedsProblemsDic.
        lvProblems.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        For Each kvp As KeyValuePair(Of String, String) In SpecialNeedsProblemsDic
            Dim newItem As New ListViewItem(kvp.Key.ToString)
            newItem.SubItems.Add(kvp.Value)
            lvProblems.Items.Add(newItem)
            lvProblems.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvProblems.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds lvApallages with the student's timetable subjects, minus those already used as home
    ''' or support subjects, and keeps earlier ticks. It then hands the remaining non-exempt
    ''' subjects to cbStirixiSubject.
    ''' </summary>
    Private Sub LoadSubjects()
        Dim am As String = txtAM.Text.Replace("'", "''")
        ' Subject --------
        Dim sqlQuery As String
        Dim dt As DataTable

        ' Apallages --------
        Dim omitAndStirixiItems As String = "''"
        ' The list starts with '' so the NOT IN clause is never empty when lvHome and lvStirixi
        ' hold no items, and each name has its apostrophes doubled.
        For i As Integer = 0 To lvHome.Items.Count - 1
            omitAndStirixiItems &= ", '" & lvHome.Items(i).Text.Replace("'", "''") & "'"
        Next
        For i As Integer = 0 To lvStirixi.Items.Count - 1
            omitAndStirixiItems &= ", '" & lvStirixi.Items(i).Text.Replace("'", "''") & "'"
        Next

        ' Takes TimeTable subjects whose TmSynd is one of the student's choices or its class, over
        ' every Students row whose last AM_Length characters equal the typed AM. Results are
        ' distinct, sorted and aliased as Μάθημα, the name used below as DisplayMember and filter
        ' field.
        sqlQuery = "SELECT DISTINCT [Subject] AS Μάθημα FROM [TimeTable] WHERE TmSynd IN (
SELECT [Choice] FROM [StudentChoices] WHERE StudentID IN (
SELECT DISTINCT StudentID FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "')
UNION
SELECT Class FROM Students WHERE StudentID IN (
SELECT DISTINCT StudentID FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "'))
AND Subject NOT IN (" & omitAndStirixiItems & ")
ORDER BY Subject"
        dt = RunSqlAccessR(sqlQuery, -10, 0)
        ' The text is captured before the rebuild because each re-tick below raises ItemChecked,
        ' which rewrites txtApallages from the ticked items only. An exemption no longer offered
        ' therefore drops out of the text.
        Dim ss As String = txtApallages.Text
        lvApallages.Height = 200
        lvApallages.Clear()
        lvApallages.Columns.Add("Μάθημα")
        lvApallages.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)


        For Each row As DataRow In dt.Rows
            Dim newItem As New ListViewItem(row("Μάθημα").ToString)
            lvApallages.Items.Add(newItem)
            lvApallages.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvApallages.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        Next
        ' Splitting on ", " matches the join in lvDiefkolynseis_ItemChecked, and an empty text
        ' gives one empty piece that matches no item.
        Dim apallages_items As String() = ss.Split(New String() {", "}, StringSplitOptions.None)

        For Each itm As ListViewItem In lvApallages.Items
            If apallages_items.Contains(itm.Text) Then itm.Checked = True
        Next

        ' LoadSubjects also sets cbStirixiSubject's source. Because loadlvStirixiSubjects and
        ' loadlvHomeSubjects call LoadSubjects last, the combo ends up with this list. It omits
        ' home and support subjects, and exemptions are filtered out of it.
        Dim stirixiFilter As String = "''"
        For Each apallage As String In apallages_items
            stirixiFilter &= ", '" & apallage.Replace("'", "''") & "'"
        Next
        Dim dvStirixi As New DataView(dt)
        ' The filter runs on the same DataTable that filled lvApallages, so ticked exemptions are
        ' hidden without another query; the leading '' keeps the IN list non-empty.
        dvStirixi.RowFilter = "[Μάθημα] NOT IN (" & stirixiFilter & ")"
        ' Add stays enabled only while at least one subject remains after the filter.
        btnAddStirixiSubject.Enabled = dvStirixi.Count > 0
        cbStirixiSubject.DataSource = dvStirixi
        cbStirixiSubject.DisplayMember = "Μάθημα"
    End Sub

    ''' <summary>
    ''' Keys from SpecialNeedsTypesDic become the codes that txtProblems_TextChanged and the save
    ''' methods test for "ΚΟ" and "ΑΔ".
    ''' </summary>
    Private Sub LoadCategories()
        lvCategory.Height = 200
        lvCategory.Clear()
        lvCategory.Columns.Add("Κωδικός")
        lvCategory.Columns.Add("Κατηγορία")

        For Each kvp As KeyValuePair(Of String, String) In SpecialNeedsTypesDic
            Dim newItem As New ListViewItem(kvp.Key.ToString)
            newItem.SubItems.Add(kvp.Value)
            lvCategory.Items.Add(newItem)
            lvCategory.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvCategory.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        Next
    End Sub

    ''' <summary>
    ''' One handler serves the four drop buttons: the chosen list toggles and the other three hide,
    ''' so at most one list is open. Select Case on sender.name is late bound and needs Option
    ''' Strict Off.
    ''' </summary>
    Private Sub btnDiefkolinsisDrop_Click(sender As Object, e As EventArgs) Handles btnDiefkolinsisDrop.Click, btnProblemsDrop.Click, btnApallagesDrop.Click, btnCategoryDrop.Click
        Select Case sender.name
            Case "btnDiefkolinsisDrop"
                lvDiefkolynseis.Visible = Not lvDiefkolynseis.Visible
                lvProblems.Visible = False
                lvApallages.Visible = False
                lvCategory.Visible = False
            Case "btnProblemsDrop"
                lvProblems.Visible = Not lvProblems.Visible
                lvDiefkolynseis.Visible = False
                lvApallages.Visible = False
                lvCategory.Visible = False
            Case "btnApallagesDrop"
                lvApallages.Visible = Not lvApallages.Visible
                lvDiefkolynseis.Visible = False
                lvProblems.Visible = False
                lvCategory.Visible = False
            Case "btnCategoryDrop"
                lvCategory.Visible = Not lvCategory.Visible
                lvDiefkolynseis.Visible = False
                lvProblems.Visible = False
                lvApallages.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Keeps each drop button caption in step with its list, including when closeLvs hides it. The
    ''' two captions are assigned through implicit number-to-text conversion.
    ''' </summary>
    Private Sub lvDiefkolynseis_VisibleChanged(sender As Object, e As EventArgs) Handles lvDiefkolynseis.VisibleChanged, lvProblems.VisibleChanged, lvApallages.VisibleChanged, lvCategory.VisibleChanged
        Select Case sender.name
            Case "lvDiefkolynseis"
                If sender.Visible Then
                    btnDiefkolinsisDrop.Text = 5
                Else
                    btnDiefkolinsisDrop.Text = 6
                End If
            Case "lvProblems"
                If sender.Visible Then
                    btnProblemsDrop.Text = 5
                Else
                    btnProblemsDrop.Text = 6
                End If
            Case "lvApallages"
                If sender.Visible Then
                    btnApallagesDrop.Text = 5
                Else
                    btnApallagesDrop.Text = 6
                End If
            Case "lvCategory"
                If sender.Visible Then
                    btnCategoryDrop.Text = 5
                Else
                    btnCategoryDrop.Text = 6
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the matching text box from the ticked items in list order, joined by ", ". With
    ''' items "2", "5" and "9", ticking 9 and then 2 gives "2, 9", and with none ticked the text is
    ''' cleared. The new text raises txtProblems_TextChanged, which adjusts the tab pages.
    ''' </summary>
    Private Sub lvDiefkolynseis_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles lvDiefkolynseis.ItemChecked, lvProblems.ItemChecked, lvApallages.ItemChecked, lvCategory.ItemChecked
        Select Case sender.name
            Case "lvDiefkolynseis"
                txtDieykolynseis.Text = ""
                Dim ss As String = ""
                If sender.CheckedItems.Count > 0 Then
                    ss = sender.CheckedItems(0).Text
                    For i = 1 To sender.CheckedItems.Count - 1
                        ss &= ", " & sender.CheckedItems(i).Text
                    Next
                    txtDieykolynseis.Text = ss
                End If
            Case "lvProblems"
                txtProblems.Text = ""
                Dim ss As String = ""
                If sender.CheckedItems.Count > 0 Then
                    ss = sender.CheckedItems(0).Text
                    For i = 1 To sender.CheckedItems.Count - 1
                        ss &= ", " & sender.CheckedItems(i).Text
                    Next
                    txtProblems.Text = ss
                End If
            Case "lvApallages"
                txtApallages.Text = ""
                Dim ss As String = ""
                If sender.CheckedItems.Count > 0 Then
                    ss = sender.CheckedItems(0).Text
                    For i = 1 To sender.CheckedItems.Count - 1
                        ss &= ", " & sender.CheckedItems(i).Text
                    Next
                    txtApallages.Text = ss
                End If
            Case "lvCategory"
                txtCategory.Text = ""
                Dim ss As String = ""
                If sender.CheckedItems.Count > 0 Then
                    ss = sender.CheckedItems(0).Text
                    For i = 1 To sender.CheckedItems.Count - 1
                        ss &= ", " & sender.CheckedItems(i).Text
                    Next
                    txtCategory.Text = ss
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Clicking a code text box toggles its own list and closes the others, matching the drop
    ''' buttons.
    ''' </summary>
    Private Sub txtDieykolynseis_Click(sender As Object, e As EventArgs) Handles txtDieykolynseis.Click, txtProblems.Click, txtApallages.Click, txtCategory.Click
        Select Case sender.name
            Case "txtDieykolynseis"
                lvDiefkolynseis.Visible = Not lvDiefkolynseis.Visible
                lvProblems.Visible = False
                lvApallages.Visible = False
                lvCategory.Visible = False
            Case "txtProblems"
                lvProblems.Visible = Not lvProblems.Visible
                lvDiefkolynseis.Visible = False
                lvApallages.Visible = False
                lvCategory.Visible = False
            Case "txtApallages"
                lvApallages.Visible = Not lvApallages.Visible
                lvDiefkolynseis.Visible = False
                lvProblems.Visible = False
                lvCategory.Visible = False
            Case "txtCategory"
                lvCategory.Visible = Not lvCategory.Visible
                lvDiefkolynseis.Visible = False
                lvProblems.Visible = False
                lvApallages.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Runs on every change to the AM text. If a saved record has this AM, the form switches to
    ''' editing it; otherwise a matching student is shown as a new entry with details prefilled.
    ''' </summary>
    Private Sub txtAM_TextChanged(sender As Object, e As EventArgs) Handles txtAM.TextChanged
        Dim am As String = txtAM.Text.Replace("'", "''")
        Dim sqlQuery As String = "SELECT * FROM tblSpecialNeedsStudents WHERE AM='" & am & "'"
        Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
        If dt.Rows.Count > 0 Then
            ' Taking the saved key puts the form in edit mode, so a later save updates this row
            ' instead of inserting a second row for the same AM.
            _tblSpecialNeedsStudentsID = dt.Rows(0)("tblSpecialNeedsStudentsID")
            ClearDataFromScreen()
            loadAlways()
            loadEdit()
        Else
            sqlQuery = "SELECT [LastName], [FirstName], [Class], [OMP] FROM [Students] WHERE AM='" & am & "'"
            dt = RunSqlAccessR(sqlQuery, -10, 0)
            If dt.Rows.Count = 0 Then ' mathitis den iparxei stous active mathites
                ClearDataFromScreen()
            Else
                lblLastName.Text = dt.Rows(0)("LastName")
                lblFirstName.Text = dt.Rows(0)("FirstName")
                lblClass.Text = dt.Rows(0)("Class")
                lblOMPKat.Text = dt.Rows(0)("OMP")

                ' Registration data fills a field only when it has a value there, so an empty ID
                ' or sex leaves what the user typed.
                sqlQuery = "SELECT [ID], [Sex] FROM [tblRegistration_Students] WHERE AM='" & am & "'"
                dt = RunSqlAccessR(sqlQuery, -10, 0)
                If dt.Rows.Count > 0 Then
                    If dt.Rows(0)("ID").ToString.Length > 0 Then txtID.Text = dt.Rows(0)("ID").ToString
                    ' Any non-empty sex other than "Α" is shown as "Κ".
                    If dt.Rows(0)("Sex").ToString.Length > 0 Then cbSex.Text = If(dt.Rows(0)("Sex").ToString = "Α", "Α", "Κ")
                End If
                ' Subject lists depend on the AM, so they are rebuilt once a student matches.
                ' LoadSubjects runs first, so txtApallages is settled before the other two use it
                ' for exclusion.
                LoadSubjects()

                loadlvStirixiSubjects()
                loadlvHomeSubjects()
            End If
            txtAM.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Resets the student fields, unticks every list item and empties both subject lists and
    ''' summaries; txtComments is left untouched. Unticking raises ItemChecked, which clears the
    ''' four code text boxes and through them removes the magnify and home tabs.
    ''' </summary>
    Private Sub ClearDataFromScreen()
        lblLastName.Text = ""
        lblFirstName.Text = ""
        lblClass.Text = ""
        lblOMPKat.Text = ""
        cbSex.Text = ""
        txtID.Text = ""
        txtFileID.Text = ""

        For Each itm As ListViewItem In lvProblems.Items
            itm.Checked = False
        Next
        For Each itm As ListViewItem In lvDiefkolynseis.Items
            itm.Checked = False
        Next
        For Each itm As ListViewItem In lvApallages.Items
            itm.Checked = False
        Next
        For Each itm As ListViewItem In lvCategory.Items
            itm.Checked = False
        Next
        loadlvStirixiSubjects()
        For Each itm As ListViewItem In lvStirixi.Items
            itm.Remove()
        Next
        txtStirixiPeriods.Text = ""
        ' Summaries are rebuilt from the now empty list, which leaves the label empty.
        updatelblStirixiSummary()

        loadlvHomeSubjects()
        For Each itm As ListViewItem In lvHome.Items
            itm.Remove()
        Next
        txtHomePeriods.Text = ""
        updatelblHomeSummary()
    End Sub

    ''' <summary>
    ''' Exact code "16" in txtDieykolynseis shows tpMagnify, and "ΚΟ" in txtCategory shows tpHome.
    ''' "ΑΔ" hides tpStirixi and its absence restores it. Codes are matched as whole split elements,
    ''' so "116" does not count as "16".
    ''' </summary>
    Private Sub txtProblems_TextChanged(sender As Object, e As EventArgs) Handles txtDieykolynseis.TextChanged, txtProblems.TextChanged, txtApallages.TextChanged, txtCategory.TextChanged
        Select Case sender.name
            Case "txtDieykolynseis"
                Dim ss As String() = sender.Text.Split(New String() {", "}, StringSplitOptions.None)
                If ss.Contains("16") Then
                    tcExtraSettings.TabPages.Add(tpMagnify)
                Else
                    tcExtraSettings.TabPages.Remove(tpMagnify)
                End If
                txtDieykolynseis.Focus()
            Case "txtProblems", "txtApallages"
            Case "txtCategory"
                Dim ss As String() = sender.Text.Split(New String() {", "}, StringSplitOptions.None)
                If ss.Contains("ΚΟ") Then
                    tcExtraSettings.TabPages.Add(tpHome)
                Else
                    tcExtraSettings.TabPages.Remove(tpHome)
                End If
                If Not ss.Contains("ΑΔ") And Not tcExtraSettings.TabPages.Contains(tpStirixi) Then
                    tcExtraSettings.TabPages.Add(tpStirixi)
                End If
                If ss.Contains("ΑΔ") Then
                    tcExtraSettings.TabPages.Remove(tpStirixi)
                End If
                txtCategory.Focus()
        End Select

        ' The tab control is shown only while it holds at least one page.
        If tcExtraSettings.TabPages.Count > 0 Then
            tcExtraSettings.Visible = True
        Else
            tcExtraSettings.Visible = False
        End If
    End Sub

    Private Sub btnAddStirixiSubject_Click(sender As Object, e As EventArgs) Handles btnAddStirixiSubject.Click
        addStirixiSubject(cbStirixiSubject.Text, txtStirixiPeriods.Text)
    End Sub

    ''' <summary>
    ''' Adds one support row; an empty subject adds nothing. Empty periods default to 1 and commas
    ''' become dots, so "1,5" becomes "1.5" and is written back to txtStirixiPeriods. After the
    ''' periods come teachers found by exact AM, then teachers found on longer AMs ending in this
    ''' one.
    ''' </summary>
    Private Sub addStirixiSubject(StirixiSubject As String, StirixiPeriods As String)
        If Not StirixiSubject = "" Then
            Dim newItem As New ListViewItem(StirixiSubject)
            Dim koma_periods = Replace(If(StirixiPeriods = "", 1, StirixiPeriods), ",", ".")
            txtStirixiPeriods.Text = koma_periods
            StirixiPeriods = koma_periods
            newItem.SubItems.Add(StirixiPeriods)
            Dim teachers_class As String = ""
            Dim teachers_home As String = ""
            Dim am As String = txtAM.Text.Replace("'", "''")
            Dim subjectValue As String = StirixiSubject.Replace("'", "''")
            ' Matches only Students rows whose AM is longer than AM_Length and ends with the typed
            ' AM. Teachers of this subject for those rows go into teachers_class.
            Dim sqlQuery As String = "SELECT DISTINCT Subject, TeacherName FROM TimeTable WHERE TmSynd IN (SELECT [Class] FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "' AND LEN(AM)>" & AM_Length & " UNION SELECT Choice FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE RIGHT(AM," & AM_Length & ")='" & am & "' AND LEN(AM)>" & AM_Length & ")) AND Subject='" & subjectValue & "'"
            Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    teachers_class &= ", " & row("TeacherName")
                Next
                ' Each name was prefixed with ", ", so keeping all but the first two characters
                ' gives the plain list. For example, ", Ann, Bob" has 10 characters, and keeping
                ' the right 8 leaves "Ann, Bob".
                If teachers_class.Length > 2 Then teachers_class = Strings.Right(teachers_class, teachers_class.Length - 2)
            End If
            ' Same lookup by exact AM; these teachers go into teachers_home.
            sqlQuery = "SELECT DISTINCT Subject, TeacherName FROM TimeTable WHERE TmSynd IN (SELECT [Class] FROM [Students] WHERE AM='" & am & "' UNION SELECT Choice FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM='" & am & "')) AND Subject='" & subjectValue & "'"
            dt = RunSqlAccessR(sqlQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    teachers_home &= ", " & row("TeacherName")
                Next
                If teachers_home.Length > 2 Then teachers_home = Strings.Right(teachers_home, teachers_home.Length - 2)
            End If
            newItem.SubItems.Add(teachers_home)
            newItem.SubItems.Add(teachers_class)
            lvStirixi.Items.Add(newItem)
            lvStirixi.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvStirixi.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' Refreshing the combo removes the newly added subject from the choices.
            loadlvStirixiSubjects()
        End If
    End Sub


    ''' <summary>
    ''' Adds one home row with periods (defaulting to 1, comma to dot), teachers of the subject by
    ''' exact AM, and the home teacher's name and ID. An ID matching no teacher row, including the
    ''' blank -1 entry, is kept as -1 with an empty name.
    ''' </summary>
    Private Sub addHomeSubject(HomeSubject As String, HomePeriods As String, HomeTeacherID As Integer)
        If Not HomeSubject = "" Then
            Dim newItem As New ListViewItem(HomeSubject)
            Dim koma_periods = Replace(If(HomePeriods = "", 1, HomePeriods), ",", ".")
            txtHomePeriods.Text = koma_periods
            HomePeriods = koma_periods
            newItem.SubItems.Add(HomePeriods)

            Dim teachers_home As String = ""
            Dim am As String = txtAM.Text.Replace("'", "''")
            Dim sqlQuery As String = "SELECT DISTINCT Subject, TeacherName FROM TimeTable WHERE TmSynd IN (SELECT [Class] FROM [Students] WHERE AM='" & am & "' UNION SELECT Choice FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM='" & am & "')) AND Subject='" & HomeSubject.Replace("'", "''") & "'"
            Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    teachers_home &= ", " & row("TeacherName")
                Next
                If teachers_home.Length > 2 Then teachers_home = Strings.Right(teachers_home, teachers_home.Length - 2)
            End If
            newItem.SubItems.Add(teachers_home)

            sqlQuery = "SELECT  CONCAT([LastName],' ', [FirstName]) AS FullName FROM [tblSpecialNeedsStudents_HomeTeachers] WHERE [tblSpecialNeedsStudents_HomeTeachersID]=" & HomeTeacherID
            dt = RunSqlAccessR(sqlQuery, -10, 0)
            Dim HomeTeacherName As String = ""
            Dim HomeTeacherIDCheck As Integer = -1
            If dt.Rows.Count > 0 Then
                HomeTeacherName = dt.Rows(0)("FullName")
                HomeTeacherIDCheck = HomeTeacherID
            End If
            newItem.SubItems.Add(HomeTeacherName)
            ' This column feeds the third part of each entry in updatelblHomeSummary.
            newItem.SubItems.Add(HomeTeacherIDCheck)

            lvHome.Items.Add(newItem)
            lvHome.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            lvHome.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            ' Set after AutoResizeColumns so the ID column stays hidden, which needs lvHome to
            ' have at least five columns.
            lvHome.Columns(4).Width = 0
            loadlvHomeSubjects()
        End If
    End Sub

    Private Sub lvStirixi_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvStirixi.SelectedIndexChanged
        btnStirixiDelete.Enabled = lvStirixi.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Removes the first selected row and selects the row now at the same index, or the last row if
    ''' the removed one was last. With three rows, deleting index 2 leaves two rows and selects
    ''' index 1.
    ''' </summary>
    Private Sub btnStirixiDelete_Click(sender As Object, e As EventArgs) Handles btnStirixiDelete.Click
        Dim lvStirixiIndex As Integer = 0
        For Each itm As ListViewItem In lvStirixi.SelectedItems
            lvStirixiIndex = itm.Index
            lvStirixi.Items.Remove(itm)
            Exit For
        Next
        If lvStirixi.Items.Count > 0 Then
            If lvStirixiIndex > lvStirixi.Items.Count - 1 Then lvStirixiIndex = lvStirixi.Items.Count - 1
            If lvStirixiIndex < 0 Then lvStirixiIndex = 0
            lvStirixi.Items(lvStirixiIndex).Selected = True
        End If
        ' The removed subject returns to the combo, and the summary drops its entry.
        loadlvStirixiSubjects()
        updatelblStirixiSummary()
    End Sub

    ''' <summary>
    ''' Binds cbStirixiSubject to the student's subjects minus those already in lvStirixi and the
    ''' exemptions in txtApallages.
    ''' </summary>
    Private Sub loadlvStirixiSubjects()
        Dim am As String = txtAM.Text.Replace("'", "''")

        ' Subject --------
        Dim sqlQuery As String
        Dim dt As DataTable

        ' Apallages --------
        Dim omitAndStirixiItems As String = "''"
        For i As Integer = 0 To lvStirixi.Items.Count - 1
            omitAndStirixiItems &= ", '" & lvStirixi.Items(i).Text.Replace("'", "''") & "'"
        Next
        ' An empty txtApallages splits into one empty piece, which only adds another '' to the
        ' list.
        Dim apallages_items As String() = txtApallages.Text.Split(New String() {", "}, StringSplitOptions.None)
        For Each apallage As String In apallages_items
            omitAndStirixiItems &= ", '" & apallage.Replace("'", "''") & "'"
        Next

        sqlQuery = "SELECT DISTINCT [Subject] AS Μάθημα FROM [TimeTable] WHERE TmSynd IN (
SELECT [Choice] FROM [StudentChoices] WHERE StudentID IN (
SELECT DISTINCT StudentID FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "')
UNION
SELECT Class FROM Students WHERE StudentID IN (
SELECT DISTINCT StudentID FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "'))
AND Subject NOT IN (" & omitAndStirixiItems & ")
ORDER BY Subject"
        dt = RunSqlAccessR(sqlQuery, -10, 0)
        btnAddStirixiSubject.Enabled = dt.Rows.Count > 0
        cbStirixiSubject.DataSource = Nothing
        cbStirixiSubject.DataSource = dt
        cbStirixiSubject.DisplayMember = "Μάθημα"
        ' LoadSubjects also rebuilds lvApallages, so adding or removing a support subject changes
        ' which exemptions are offered.
        LoadSubjects()
    End Sub

    ''' <summary>
    ''' Binds cbHomeSubject to the student's subjects minus those in lvHome and the exemptions.
    ''' includeSubject keeps one listed subject available, so with Maths selected in lvHome, Maths
    ''' stays in the combo for editing.
    ''' </summary>
    Private Sub loadlvHomeSubjects(Optional includeSubject As String = "")
        Dim am As String = txtAM.Text.Replace("'", "''")

        ' Subject --------
        Dim sqlQuery As String
        Dim dt As DataTable

        ' Apallages --------
        Dim omitAndHomeItems As String = "''"
        For i As Integer = 0 To lvHome.Items.Count - 1
            If Not lvHome.Items(i).Text = includeSubject Then omitAndHomeItems &= ", '" & lvHome.Items(i).Text.Replace("'", "''") & "'"
        Next
        Dim apallages_items As String() = txtApallages.Text.Split(New String() {", "}, StringSplitOptions.None)
        For Each apallage As String In apallages_items
            omitAndHomeItems &= ", '" & apallage.Replace("'", "''") & "'"
        Next

        sqlQuery = "SELECT DISTINCT [Subject] AS Μάθημα FROM [TimeTable] WHERE TmSynd IN (
SELECT [Choice] FROM [StudentChoices] WHERE StudentID IN (
SELECT DISTINCT StudentID FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "')
UNION
SELECT Class FROM Students WHERE StudentID IN (
SELECT DISTINCT StudentID FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & am & "'))
AND Subject NOT IN (" & omitAndHomeItems & ")
ORDER BY Subject"
        dt = RunSqlAccessR(sqlQuery, -10, 0)
        btnAddHomeSubject.Enabled = dt.Rows.Count > 0
        cbHomeSubject.DataSource = Nothing
        cbHomeSubject.DataSource = dt
        cbHomeSubject.DisplayMember = "Μάθημα"
        LoadSubjects()
    End Sub

    ''' <summary>
    ''' Adds a blank row with value -1 ahead of the teachers; UNION collapses its repeats, and
    ''' sorting by FullName puts it first. If the table is empty the first SELECT returns nothing,
    ''' so no blank row appears.
    ''' </summary>
    Private Sub loadcbHomeHomeTeachers()
        Dim sqlQuery As String = "SELECT  -1 AS [tblSpecialNeedsStudents_HomeTeachersID], '' AS FullName FROM [tblSpecialNeedsStudents_HomeTeachers]
UNION
SELECT  [tblSpecialNeedsStudents_HomeTeachersID], CONCAT([LastName],' ', [FirstName]) AS FullName FROM [tblSpecialNeedsStudents_HomeTeachers] ORDER BY FullName"
        Dim dt As DataTable = RunSqlAccessR(sqlQuery, -10, 0)
        cbHomeHomeTeacher.DataSource = Nothing
        cbHomeHomeTeacher.DataSource = dt
        cbHomeHomeTeacher.DisplayMember = "FullName"
        cbHomeHomeTeacher.ValueMember = "tblSpecialNeedsStudents_HomeTeachersID"
    End Sub

    ''' <summary>
    ''' Add is enabled only when font name, type and size are all filled in.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMagnifyFontName.SelectedIndexChanged, cbMagnifyFontType.SelectedIndexChanged, txtMagnifyFontSize.TextChanged
        btnMagnifyAdd.Enabled = cbMagnifyFontName.Text <> "" And cbMagnifyFontType.Text <> "" And txtMagnifyFontSize.Text <> ""
    End Sub

    ''' <summary>
    ''' Invalidated fires whenever the list needs repainting, including after items change, so the
    ''' summary label follows lvStirixi.
    ''' </summary>
    Private Sub lvStirixi_Invalidated(sender As Object, e As InvalidateEventArgs) Handles lvStirixi.Invalidated
        updatelblStirixiSummary()
    End Sub

    ''' <summary>
    ''' Builds the "font, type, size" text that loadEdit splits back on ", ".
    ''' </summary>
    Private Sub btnMagnifyAdd_Click(sender As Object, e As EventArgs) Handles btnMagnifyAdd.Click
        lblMagnifySummary.Text = cbMagnifyFontName.Text & ", " & cbMagnifyFontType.Text & ", " & txtMagnifyFontSize.Text
    End Sub

    Private Sub updatelblStirixiSummary()
        Dim ss As String = ""
        For Each itm As ListViewItem In lvStirixi.Items
            ss &= ", " & itm.Text & "@" & itm.SubItems(1).Text
        Next
        ' Drops the leading ", " left by the loop.
        If ss.Length > 2 Then ss = Strings.Right(ss, ss.Length - 2)
        lblStirixiSummary.Text = ss
    End Sub

    Private Sub updatelblHomeSummary()
        Dim ss As String = ""
        For Each itm As ListViewItem In lvHome.Items
            ' Adds the hidden teacher ID as a third part, so an entry reads "subject@periods@id",
            ' with id -1 when no home teacher was chosen.
            ss &= ", " & itm.Text & "@" & itm.SubItems(1).Text & "@" & itm.SubItems(4).Text
        Next
        If ss.Length > 2 Then ss = Strings.Right(ss, ss.Length - 2)
        lblHomeSummary.Text = ss
    End Sub

    ''' <summary>
    ''' A key of -1 means no saved row yet, so the entry is inserted; otherwise the existing row is
    ''' updated.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Cursor = Cursors.WaitCursor
        If _tblSpecialNeedsStudentsID = -1 Then
            saveEntry()
        Else
            updateEntry()
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks the four required fields, stopping at the first empty one with a message and focus on
    ''' it, then inserts the row.
    ''' </summary>
    Private Sub saveEntry()
        If txtAM.Text = "" Then
            MsgBox("Δεν έχετε πληκτρολογήσει ΑΜ. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            txtAM.Focus()
            Exit Sub
        End If
        If cbSex.Text = "" Then
            MsgBox("Δεν έχετε επιλέξει φύλο. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            cbSex.Focus()
            Exit Sub
        End If
        If txtID.Text = "" Then
            MsgBox("Δεν έχετε πληκτρολογήσει ταυτότητα. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            txtID.Focus()
            Exit Sub
        End If
        If txtFileID.Text = "" Then
            MsgBox("Δεν έχετε πληκτρολογήσει αριθμό φακέλου. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            txtFileID.Focus()
            Exit Sub
        End If

        Dim am As String = txtAM.Text.Replace("'", "''")
        Dim sex As String = cbSex.Text
        Dim id As String = txtID.Text.Replace("'", "''")
        Dim file_id As String = txtFileID.Text.Replace("'", "''")
        Dim problems As String = txtProblems.Text
        Dim diefkolynseis As String = txtDieykolynseis.Text
        Dim apallages As String = txtApallages.Text
        Dim Category As String = txtCategory.Text
        Dim magnify As String = lblMagnifySummary.Text
        Dim stirixi As String = lblStirixiSummary.Text
        Dim homeSubjects As String = lblHomeSummary.Text
        ' Comments turn apostrophes and double quotes into spaces, while the other text fields
        ' double apostrophes; "it's" is saved as "it s".
        Dim Comments As String = txtComments.Text.Replace("'", " ").Replace("""", " ")

        ' Dependent data is blanked when its controlling code is missing, so values on hidden tabs
        ' are not saved. These checks are substring tests on the joined text.
        If Not diefkolynseis.Contains("16") Then magnify = ""
        If Category.Contains("ΑΔ") Then stirixi = ""
        If Not Category.Contains("ΚΟ") Then homeSubjects = ""

        ' Escaping comes after the blanking checks, so those checks see the raw text.
        sex = sex.Replace("'", "''")
        problems = problems.Replace("'", "''")
        diefkolynseis = diefkolynseis.Replace("'", "''")
        apallages = apallages.Replace("'", "''")
        Category = Category.Replace("'", "''")
        magnify = magnify.Replace("'", "''")
        stirixi = stirixi.Replace("'", "''")
        homeSubjects = homeSubjects.Replace("'", "''")

        Dim RecordsAffected As Integer = -1
        Dim sqlQuery As String = "INSERT INTO tblSpecialNeedsStudents([AM],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],homeSubjects, comments)
     VALUES ('" & am & "', '" & sex & "','" & id & "','" & file_id & "','" & problems & "','" & diefkolynseis & "','" & apallages & "','" & Category & "','" & magnify & "','" & stirixi & "', '" & homeSubjects & "', '" & Comments & "')"
        RunSqlAccessR(sqlQuery, RecordsAffected, 0)
        ' The key becomes whatever RecordsAffected holds after the call, and loadEdit then reloads
        ' the form by that value.
        _tblSpecialNeedsStudentsID = RecordsAffected

        ' Clearing and reloading rebuilds every list before loadEdit fills them from the stored
        ' row.
        ClearDataFromScreen()
        loadAlways()
        loadEdit()
        MessageBox.Show("Η αποθήκευση ολοκληρώθηκε με επιτυχία.", "Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Same validation, blanking and escaping as saveEntry, then updates the row with the current
    ''' key; the form is not reloaded afterwards.
    ''' </summary>
    Private Sub updateEntry()
        If txtAM.Text = "" Then
            MsgBox("Δεν έχετε πληκτρολογήσει ΑΜ. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            txtAM.Focus()
            Exit Sub
        End If
        If cbSex.Text = "" Then
            MsgBox("Δεν έχετε επιλέξει φύλο. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            cbSex.Focus()
            Exit Sub
        End If
        If txtID.Text = "" Then
            MsgBox("Δεν έχετε πληκτρολογήσει ταυτότητα. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            txtID.Focus()
            Exit Sub
        End If
        If txtFileID.Text = "" Then
            MsgBox("Δεν έχετε πληκτρολογήσει αριθμό φακέλου. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            txtFileID.Focus()
            Exit Sub
        End If

        Dim am As String = txtAM.Text.Replace("'", "''")
        Dim sex As String = cbSex.Text
        Dim id As String = txtID.Text.Replace("'", "''")
        Dim file_id As String = txtFileID.Text.Replace("'", "''")
        Dim problems As String = txtProblems.Text
        Dim diefkolynseis As String = txtDieykolynseis.Text
        Dim apallages As String = txtApallages.Text
        Dim Category As String = txtCategory.Text
        Dim magnify As String = lblMagnifySummary.Text
        Dim stirixi As String = lblStirixiSummary.Text
        Dim homeSubjects As String = lblHomeSummary.Text
        Dim Comments As String = txtComments.Text.Replace("'", " ").Replace("""", " ")

        If Not diefkolynseis.Contains("16") Then magnify = ""
        If Category.Contains("ΑΔ") Then stirixi = ""
        If Not Category.Contains("ΚΟ") Then homeSubjects = ""

        sex = sex.Replace("'", "''")
        problems = problems.Replace("'", "''")
        diefkolynseis = diefkolynseis.Replace("'", "''")
        apallages = apallages.Replace("'", "''")
        Category = Category.Replace("'", "''")
        magnify = magnify.Replace("'", "''")
        stirixi = stirixi.Replace("'", "''")
        homeSubjects = homeSubjects.Replace("'", "''")

        ' The key is concatenated through the String property, and AM is written again although
        ' txtAM is locked in edit mode.
        Dim sqlQuery As String = "UPDATE tblSpecialNeedsStudents SET [AM] = '" & am & "',[Sex] = '" & sex & "',[ID_No] = '" & id & "',[Ar_Fak] = '" & file_id & "',[problems] = '" & problems & "',[diefkolynseis] = '" & diefkolynseis & "',[apallages] = '" & apallages & "',[category] = '" & Category & "',[magnify] = '" & magnify & "',[stirixi] = '" & stirixi & "', homeSubjects = '" & homeSubjects & "', comments = '" & Comments & "' WHERE tblSpecialNeedsStudentsID=" & tblSpecialNeedsStudentsID
        RunSqlAccessR(sqlQuery, -10, 0)
        MessageBox.Show("Η ενημέρωση ολοκληρώθηκε με επιτυχία.", "Ενημέρωση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Deletes the stored row when there is one and resets the key to -1. A later save then inserts
    ''' a new row from whatever is still on screen.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If tblSpecialNeedsStudentsID <> -1 Then
            Dim sqlQuery As String = "DELETE FROM tblSpecialNeedsStudents WHERE tblSpecialNeedsStudentsID=" & tblSpecialNeedsStudentsID
            RunSqlAccessR(sqlQuery, -10, 0)
            _tblSpecialNeedsStudentsID = -1
        End If
    End Sub

    ''' <summary>
    ''' With the update caption, the edited values are added as a new row and the selected old row
    ''' is removed afterwards. The new row is not selected, so the removal takes the old one.
    ''' SelectedValue is the teacher ID, -1 for the blank entry.
    ''' </summary>
    Private Sub btnAddHomeSubject_Click(sender As Object, e As EventArgs) Handles btnAddHomeSubject.Click
        Dim trueForUpdate As Boolean = btnAddHomeSubject.Text = "Ενημέρωση"
        addHomeSubject(cbHomeSubject.Text, txtHomePeriods.Text, cbHomeHomeTeacher.SelectedValue)
        If trueForUpdate Then lvHomeDeleteSelected()
    End Sub

    Private Sub btnHomeDelete_Click(sender As Object, e As EventArgs) Handles btnHomeDelete.Click
        lvHomeDeleteSelected()
    End Sub

    ''' <summary>
    ''' Same removal and reselection as btnStirixiDelete_Click, also used by the update path of
    ''' btnAddHomeSubject_Click.
    ''' </summary>
    Private Sub lvHomeDeleteSelected()
        Dim lvHomeIndex As Integer = 0
        For Each itm As ListViewItem In lvHome.SelectedItems
            lvHomeIndex = itm.Index
            lvHome.Items.Remove(itm)
            Exit For
        Next
        If lvHome.Items.Count > 0 Then
            If lvHomeIndex > lvHome.Items.Count - 1 Then lvHomeIndex = lvHome.Items.Count - 1
            If lvHomeIndex < 0 Then lvHomeIndex = 0
            lvHome.Items(lvHomeIndex).Selected = True
        End If
        loadlvHomeSubjects()
        updatelblHomeSummary()
    End Sub

    Private Sub lvHome_Invalidated(sender As Object, e As InvalidateEventArgs) Handles lvHome.Invalidated
        updatelblHomeSummary()
    End Sub

    ''' <summary>
    ''' With exactly one row selected, its values go into the editors and its subject stays in the
    ''' combo through includeSubject. Otherwise the editors reset and the teacher combo moves to the
    ''' -1 blank row.
    ''' </summary>
    Private Sub lvHome_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvHome.SelectedIndexChanged
        btnHomeDelete.Enabled = lvHome.SelectedItems.Count > 0
        Dim selection As ListView.SelectedListViewItemCollection = lvHome.SelectedItems
        If selection.Count = 1 Then
            Dim itm As ListViewItem = selection(0)
            loadlvHomeSubjects(itm.Text)
            cbHomeSubject.Text = itm.Text
            txtHomePeriods.Text = lvHome.Items(itm.Index).SubItems(1).Text
            ' The teacher is matched by the display name in column 3, not by the hidden ID in
            ' column 4.
            cbHomeHomeTeacher.Text = lvHome.Items(itm.Index).SubItems(3).Text
        Else
            loadlvHomeSubjects()
            cbHomeSubject.Text = ""
            txtHomePeriods.Text = ""
            cbHomeHomeTeacher.SelectedValue = -1
        End If
    End Sub

    ''' <summary>
    ''' Opens the teacher editor modally, reloads the combo and restores the previous choice by
    ''' exact display text. If that name is gone, the combo keeps its default selection.
    ''' </summary>
    Private Sub btnAddEditHomeTeachers_Click(sender As Object, e As EventArgs) Handles btnAddEditHomeTeachers.Click
        Dim frm As New frmStudentSpecialNeeds_HomeTeachersAddEdit()
        frm.ShowDialog()
        frm = Nothing
        Dim currentItem As String = cbHomeHomeTeacher.Text
        loadcbHomeHomeTeachers()
        Dim itm As Integer = cbHomeHomeTeacher.FindStringExact(currentItem)
        If Not itm = -1 Then cbHomeHomeTeacher.SelectedIndex = itm
    End Sub

    ''' <summary>
    ''' Switches to the update caption only when the chosen subject equals the single selected
    ''' lvHome row. That caption tells btnAddHomeSubject_Click to replace the row.
    ''' </summary>
    Private Sub cbHomeSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbHomeSubject.SelectedIndexChanged
        btnAddHomeSubject.Text = "Αποθήκευση"
        Dim selection As ListView.SelectedListViewItemCollection = lvHome.SelectedItems
        If selection.Count = 1 Then
            Dim itm As ListViewItem = selection(0)
            If itm.Text = cbHomeSubject.Text Then btnAddHomeSubject.Text = "Ενημέρωση"
        End If
    End Sub

    ''' <summary>
    ''' Returns distinct subject names from stirixi text in first-seen order, ignoring pieces
    ''' without "@". For example, "A@1, B@2, A@3" gives A and B, and an empty string gives an empty
    ''' list.
    ''' </summary>
    Public Function ret_ListOfStirixiSubjects(stirixi_subjects As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim stirixis As String() = stirixi_subjects.Split(New String() {", "}, StringSplitOptions.None)
        For Each stirixi As String In stirixis
            Dim subjectParts As String() = stirixi.ToString.Split(New String() {"@"}, StringSplitOptions.None)
            If subjectParts.Length > 1 Then
                If Not lst.Contains(subjectParts(0)) Then
                    lst.Add(subjectParts(0))
                End If
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Same parsing for home text; periods and teacher ID parts are ignored.
    ''' </summary>
    Public Function ret_ListOfHomeSubjects(home_subjects As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim homes As String() = home_subjects.ToString.Split(New String() {", "}, StringSplitOptions.None)
        For Each home As String In homes
            Dim subjectParts As String() = home.ToString.Split(New String() {"@"}, StringSplitOptions.None)
            If subjectParts.Length > 1 Then
                If Not lst.Contains(subjectParts(0)) Then
                    lst.Add(subjectParts(0))
                End If
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Splits a list joined by ", " into distinct non-empty entries in first-seen order, so "3, 5,
    ''' 3" gives 3 and 5.
    ''' </summary>
    Public Function ret_ListOfApallagesSubjects(apallages_subjects As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim apallages As String() = apallages_subjects.ToString.Split(New String() {", "}, StringSplitOptions.None)
        For Each apallagi As String In apallages
            If Not lst.Contains(apallagi) And Not apallagi = "" Then lst.Add(apallagi)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Same rule as ret_ListOfApallagesSubjects, applied to diefkolynseis text.
    ''' </summary>
    Public Function ret_ListOfDiefkolynseis(diefkolynseis_ As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim diefkolynseis As String() = diefkolynseis_.ToString.Split(New String() {", "}, StringSplitOptions.None)
        For Each diefkolynsi As String In diefkolynseis
            If Not lst.Contains(diefkolynsi) And Not diefkolynsi = "" Then lst.Add(diefkolynsi)
        Next
        Return lst
    End Function

End Class
