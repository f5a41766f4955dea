' Fills the registration form's name, origin, address and school fields with suggestion lists and
' its class, segment and OMP drop-downs with choices, all drawn from values already stored in the
' student and registration tables. Each text field gets its lists through the same steps: query
' distinct values, clear the box's custom source, switch it to SuggestAppend with CustomSource,
' then add every row's value as text. The current text of cmbSex narrows several of the lists, so
' their contents depend on what that box holds at the moment of the call. Drop-downs are bound
' through DataSource and DisplayMember instead of autocomplete sources.
Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

    Private Sub LoadAutoComplete()
        ' Doubling single quotes keeps the sex text inside the SQL literal. With an empty cmbSex
        ' the pattern becomes '%%', which matches every row whose Sex is not null.
        Dim SQL As String = "SELECT Distinct LastName FROM tblRegistration_Students WHERE Sex Like '%" & cmbSex.Text.Replace("'", "''") & "%'"
        Dim LastName As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' Clearing first means a second call replaces the suggestions instead of adding to the
        ' ones loaded earlier.
        txtLastName.AutoCompleteCustomSource.Clear()
        txtLastName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtLastName.AutoCompleteSource = AutoCompleteSource.CustomSource
        ' Each DataRow value goes through ToString, so a null cell becomes an empty suggestion
        ' rather than an error.
        txtLastName.AutoCompleteCustomSource.AddRange((From row As DataRow In LastName.Rows Select Text = row("LastName").ToString).ToArray)


        SQL = "SELECT Distinct FirstName FROM tblRegistration_Students WHERE Sex Like '%" & cmbSex.Text.Replace("'", "''") & "%'"
        Dim FirstName As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' The sex code tested here is the same one used further down to gather father-name
        ' sources, so first-name suggestions also take in stored father names. Any other text,
        ' including an empty box, takes in mother names instead.
        If cmbSex.Text = "Α" Then
            ' The alias gives the column the same name as the first table's column, so Merge
            ' appends these rows under FirstName, which is the column read below.
            SQL = "SELECT Distinct FatherName AS FirstName FROM tblRegistration_Students"
            FirstName.Merge(RunSqlAccessR(SQL, -10, 0))
        Else
            SQL = "SELECT Distinct MotherName  AS FirstName FROM tblRegistration_Students"
            FirstName.Merge(RunSqlAccessR(SQL, -10, 0))
        End If
        txtFirstName.AutoCompleteCustomSource.Clear()
        txtFirstName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtFirstName.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtFirstName.AutoCompleteCustomSource.AddRange((From row As DataRow In FirstName.Rows Select Text = row("FirstName").ToString).ToArray)

        ' Father-name suggestions join students' own first names for one sex code with names
        ' already typed as fathers. Both queries alias to FatherName so the merged rows share one
        ' column.
        SQL = "SELECT Distinct FirstName AS FatherName FROM tblRegistration_Students WHERE Sex ='Α'"
        Dim FatherName As DataTable = RunSqlAccessR(SQL, -10, 0)
        SQL = "SELECT Distinct FatherName AS FatherName FROM tblRegistration_Students"
        FatherName.Merge(RunSqlAccessR(SQL, -10, 0))
        txtFatherName.AutoCompleteCustomSource.Clear()
        txtFatherName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtFatherName.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtFatherName.AutoCompleteCustomSource.AddRange((From row As DataRow In FatherName.Rows Select Text = row("FatherName").ToString).ToArray)


        ' Mother-name suggestions follow the father-name pattern, using the other sex code and the
        ' stored mother names.
        SQL = "SELECT Distinct FirstName AS MotherName FROM tblRegistration_Students WHERE Sex ='Θ'"
        Dim MotherName As DataTable = RunSqlAccessR(SQL, -10, 0)
        SQL = "SELECT Distinct MotherName AS MotherName FROM tblRegistration_Students"
        MotherName.Merge(RunSqlAccessR(SQL, -10, 0))
        txtMotherName.AutoCompleteCustomSource.Clear()
        txtMotherName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtMotherName.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtMotherName.AutoCompleteCustomSource.AddRange((From row As DataRow In MotherName.Rows Select Text = row("MotherName").ToString).ToArray)


        SQL = "SELECT Distinct BirthPlace FROM tblRegistration_Students"
        Dim BirthPlace As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtBirthPlace.AutoCompleteCustomSource.Clear()
        txtBirthPlace.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtBirthPlace.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtBirthPlace.AutoCompleteCustomSource.AddRange((From row As DataRow In BirthPlace.Rows Select Text = row("BirthPlace").ToString).ToArray)


        ' Religion, citizenship and nationality lists are narrowed by the current sex text.
        ' Birthplace, refugee origin and the parent profession and origin lists are not.
        SQL = "SELECT Distinct ReligiousStatus FROM tblRegistration_Students WHERE Sex Like '%" & cmbSex.Text.Replace("'", "''") & "%'"
        Dim ReligiousStatus As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtReligion.AutoCompleteCustomSource.Clear()
        txtReligion.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtReligion.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtReligion.AutoCompleteCustomSource.AddRange((From row As DataRow In ReligiousStatus.Rows Select Text = row("ReligiousStatus").ToString).ToArray)

        SQL = "SELECT Distinct RefFrom FROM tblRegistration_Students"
        Dim RefFrom As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtRefFrom.AutoCompleteCustomSource.Clear()
        txtRefFrom.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtRefFrom.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtRefFrom.AutoCompleteCustomSource.AddRange((From row As DataRow In RefFrom.Rows Select Text = row("RefFrom").ToString).ToArray)

        SQL = "SELECT Distinct Citizenship FROM tblRegistration_Students WHERE Sex Like '%" & cmbSex.Text.Replace("'", "''") & "%'"
        Dim Citizenship As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtCitizenship.AutoCompleteCustomSource.Clear()
        txtCitizenship.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtCitizenship.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtCitizenship.AutoCompleteCustomSource.AddRange((From row As DataRow In Citizenship.Rows Select Text = row("Citizenship").ToString).ToArray)

        SQL = "SELECT Distinct Nationality FROM tblRegistration_Students WHERE Sex Like '%" & cmbSex.Text.Replace("'", "''") & "%'"
        Dim Nationality As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtNationality.AutoCompleteCustomSource.Clear()
        txtNationality.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtNationality.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtNationality.AutoCompleteCustomSource.AddRange((From row As DataRow In Nationality.Rows Select Text = row("Nationality").ToString).ToArray)

        SQL = "SELECT Distinct F_Profession FROM tblRegistration_Students"
        Dim F_Profession As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtF_Profession.AutoCompleteCustomSource.Clear()
        txtF_Profession.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtF_Profession.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtF_Profession.AutoCompleteCustomSource.AddRange((From row As DataRow In F_Profession.Rows Select Text = row("F_Profession").ToString).ToArray)

        SQL = "SELECT Distinct F_Origin FROM tblRegistration_Students"
        Dim F_Origin As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtF_Origin.AutoCompleteCustomSource.Clear()
        txtF_Origin.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtF_Origin.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtF_Origin.AutoCompleteCustomSource.AddRange((From row As DataRow In F_Origin.Rows Select Text = row("F_Origin").ToString).ToArray)

        SQL = "SELECT Distinct F_Origin_Town FROM tblRegistration_Students"
        Dim F_Origin_Town As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtF_Origin_Town.AutoCompleteCustomSource.Clear()
        txtF_Origin_Town.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtF_Origin_Town.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtF_Origin_Town.AutoCompleteCustomSource.AddRange((From row As DataRow In F_Origin_Town.Rows Select Text = row("F_Origin_Town").ToString).ToArray)


        SQL = "SELECT Distinct M_Profession FROM tblRegistration_Students"
        Dim M_Profession As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtM_Profession.AutoCompleteCustomSource.Clear()
        txtM_Profession.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtM_Profession.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtM_Profession.AutoCompleteCustomSource.AddRange((From row As DataRow In M_Profession.Rows Select Text = row("M_Profession").ToString).ToArray)

        SQL = "SELECT Distinct M_Origin FROM tblRegistration_Students"
        Dim M_Origin As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtM_Origin.AutoCompleteCustomSource.Clear()
        txtM_Origin.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtM_Origin.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtM_Origin.AutoCompleteCustomSource.AddRange((From row As DataRow In M_Origin.Rows Select Text = row("M_Origin").ToString).ToArray)

        SQL = "SELECT Distinct M_Origin_Town FROM tblRegistration_Students"
        Dim M_Origin_Town As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtM_Origin_Town.AutoCompleteCustomSource.Clear()
        txtM_Origin_Town.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtM_Origin_Town.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtM_Origin_Town.AutoCompleteCustomSource.AddRange((From row As DataRow In M_Origin_Town.Rows Select Text = row("M_Origin_Town").ToString).ToArray)

        ' One query serves all three school boxes; each box is cleared and filled separately from
        ' the same rows.
        SQL = "SELECT Distinct SchoolOfOrigin FROM tblRegistration_Registration"
        Dim SchoolOfOrigin As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtSchoolOfOrigin.AutoCompleteCustomSource.Clear()
        txtSchoolOfOrigin.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtSchoolOfOrigin.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtSchoolOfOrigin.AutoCompleteCustomSource.AddRange((From row As DataRow In SchoolOfOrigin.Rows Select Text = row("SchoolOfOrigin").ToString).ToArray)
        txtSchoolOfOrigin2.AutoCompleteCustomSource.Clear()
        txtSchoolOfOrigin2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtSchoolOfOrigin2.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtSchoolOfOrigin2.AutoCompleteCustomSource.AddRange((From row As DataRow In SchoolOfOrigin.Rows Select Text = row("SchoolOfOrigin").ToString).ToArray)
        txtSchoolOfOrigin3.AutoCompleteCustomSource.Clear()
        txtSchoolOfOrigin3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtSchoolOfOrigin3.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtSchoolOfOrigin3.AutoCompleteCustomSource.AddRange((From row As DataRow In SchoolOfOrigin.Rows Select Text = row("SchoolOfOrigin").ToString).ToArray)

        ' The SQL drops the last space-separated word of each address. For "Main Street 12",
        ' reverse gives "21 teertS niaM", CHARINDEX finds the space at 3, LEN is 14, and LEFT
        ' keeps 11 characters, "Main Street". An address with no space gives CHARINDEX 0 and is
        ' kept whole.
        SQL = "SELECT Distinct LEFT(HomeAddress,LEN(HomeAddress)-CHARINDEX(' ',reverse(HomeAddress),0)) AS HomeAddress FROM tblRegistration_Students"
        Dim HomeAddress As DataTable = RunSqlAccessR(SQL, -10, 0)
        txtHomeAddress.AutoCompleteCustomSource.Clear()
        txtHomeAddress.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtHomeAddress.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtHomeAddress.AutoCompleteCustomSource.AddRange((From row As DataRow In HomeAddress.Rows Select Text = row("HomeAddress").ToString).ToArray)

        ' UNION removes duplicates across both tables. The extra '' row gives the OMP box an empty
        ' choice, and ORDER BY places it first.
        SQL = "SELECT OMP FROM tblRegistration_Registration UNION SELECT OMP FROM tblRegistration_Students UNION SELECT '' AS OMP ORDER BY OMP"
        Dim OMP As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' The OMP box is bound as a list instead of being given an autocomplete source;
        ' DisplayMember picks the single OMP column to show.
        txtOMP.DataSource = OMP
        txtOMP.DisplayMember = "OMP"


        ' The class list has no blank row, unlike the segment and OMP lists.
        SQL = "SELECT DISTINCT Class FROM tblRegistration_Registration ORDER BY Class"
        ' Three separate tables are queried rather than one shared table. Combo boxes bound to the
        ' same DataTable share one position in the form's BindingContext, so picking a class in
        ' one box would move the others.
        Dim Class1 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim Class2 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim Class3 As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' Each segment box likewise gets its own table, six in all, each including the leading ''
        ' entry so a segment can be left unset.
        SQL = "SELECT DISTINCT Segment FROM tblRegistration_Registration UNION SELECT '' AS Segment ORDER BY Segment"
        Dim Segment1 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim Segment2 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim Segment3 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim reSegment1 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim reSegment2 As DataTable = RunSqlAccessR(SQL, -10, 0)
        Dim reSegment3 As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' Boxes are grouped by index: cmbClass, cmbSegment and cmbreSegment take the first set of
        ' tables, the "2" boxes the second set, and the "3" boxes the third.
        cmbClass.DataSource = Class1
        cmbClass.DisplayMember = "Class"
        cmbSegment.DataSource = Segment1
        cmbSegment.DisplayMember = "Segment"
        cmbreSegment.DataSource = reSegment1
        cmbreSegment.DisplayMember = "Segment"

        cmbClass2.DataSource = Class2
        cmbClass2.DisplayMember = "Class"
        cmbSegment2.DataSource = Segment2
        cmbSegment2.DisplayMember = "Segment"
        cmbreSegment2.DataSource = reSegment2
        cmbreSegment2.DisplayMember = "Segment"

        cmbClass3.DataSource = Class3
        cmbClass3.DisplayMember = "Class"
        cmbSegment3.DataSource = Segment3
        cmbSegment3.DisplayMember = "Segment"
        cmbreSegment3.DataSource = reSegment3
        cmbreSegment3.DisplayMember = "Segment"


        ' AutoCompleteRecursive gets the form itself and each whole table in turn: registration,
        ' then other info, then students. It runs after every per-field list above has been set.
        SQL = "SELECT * FROM tblRegistration_Registration"
        AutoCompleteRecursive(Me, RunSqlAccessR(SQL, -10, 0))

        SQL = "SELECT * FROM tblRegistration_OtherInfo"
        AutoCompleteRecursive(Me, RunSqlAccessR(SQL, -10, 0))

        SQL = "SELECT * FROM tblRegistration_Students"
        AutoCompleteRecursive(Me, RunSqlAccessR(SQL, -10, 0))

        ' The inner UNION gathers refugee origins from three columns, and the result keeps the
        ' first column's name, RefFrom, which is the name read below. The outer DISTINCT returns
        ' each place once.
        SQL = "SELECT DISTINCT RefFrom FROM (SELECT Distinct RefFrom FROM tblRegistration_Students UNION SELECT Distinct FatherRefugee_From FROM tblRegistration_Students UNION SELECT Distinct MotherRefugee_From FROM tblRegistration_Students) AS Set1"
        Dim FatherRefugee_From As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' Only txtFatherRefugee_From gets this combined list. txtRefFrom keeps the narrower list
        ' built from the RefFrom column alone.
        txtFatherRefugee_From.AutoCompleteCustomSource.Clear()
        txtFatherRefugee_From.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtFatherRefugee_From.AutoCompleteSource = AutoCompleteSource.CustomSource
        txtFatherRefugee_From.AutoCompleteCustomSource.AddRange((From row As DataRow In FatherRefugee_From.Rows Select Text = row("RefFrom").ToString).ToArray)

    End Sub
End Class
