<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAddActivity
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAddActivity))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtActName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtActDesc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbFromPer = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbToPer = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpActDate = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbTeachers = New System.Windows.Forms.ComboBox()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.lblDelTeacherName = New System.Windows.Forms.Label()
        Me.cbRpt = New System.Windows.Forms.CheckBox()
        Me.lblReccurence = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblStudentsInActivity = New System.Windows.Forms.Label()
        Me.chkNonSchoolTime = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbCategory = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkIncludeInDDK = New System.Windows.Forms.CheckBox()
        Me.chkAbsenceSetByClassTeacher = New System.Windows.Forms.CheckBox()
        Me.tvStudents = New System.Windows.Forms.TreeView()
        Me.cbSubCategory = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkActivityLocked = New System.Windows.Forms.CheckBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.cbActName = New System.Windows.Forms.ComboBox()
        Me.cbDDKGrade = New System.Windows.Forms.ComboBox()
        Me.btnSaveAndApprove = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(187, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Όνομα Δραστηριότητας:"
        '
        'txtActName
        '
        Me.txtActName.Location = New System.Drawing.Point(11, 65)
        Me.txtActName.Name = "txtActName"
        Me.txtActName.Size = New System.Drawing.Size(340, 26)
        Me.txtActName.TabIndex = 1
        Me.txtActName.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(110, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Περιγραφή:"
        '
        'txtActDesc
        '
        Me.txtActDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtActDesc.Location = New System.Drawing.Point(205, 38)
        Me.txtActDesc.Multiline = True
        Me.txtActDesc.Name = "txtActDesc"
        Me.txtActDesc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtActDesc.Size = New System.Drawing.Size(340, 85)
        Me.txtActDesc.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 186)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Περίοδος:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(96, 186)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "από"
        '
        'cbFromPer
        '
        Me.cbFromPer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFromPer.FormattingEnabled = True
        Me.cbFromPer.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7"})
        Me.cbFromPer.Location = New System.Drawing.Point(138, 183)
        Me.cbFromPer.Name = "cbFromPer"
        Me.cbFromPer.Size = New System.Drawing.Size(44, 28)
        Me.cbFromPer.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(188, 186)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 20)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "μέχρι"
        '
        'cbToPer
        '
        Me.cbToPer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbToPer.FormattingEnabled = True
        Me.cbToPer.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7"})
        Me.cbToPer.Location = New System.Drawing.Point(240, 183)
        Me.cbToPer.Name = "cbToPer"
        Me.cbToPer.Size = New System.Drawing.Size(44, 28)
        Me.cbToPer.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 222)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 20)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Ημερομηνία:"
        '
        'dtpActDate
        '
        Me.dtpActDate.Location = New System.Drawing.Point(127, 217)
        Me.dtpActDate.Name = "dtpActDate"
        Me.dtpActDate.Size = New System.Drawing.Size(418, 26)
        Me.dtpActDate.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(123, 383)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(276, 25)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Υπεύθυνος Καθηγητής (όπου ισχύει)"
        '
        'cbTeachers
        '
        Me.cbTeachers.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbTeachers.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbTeachers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTeachers.FormattingEnabled = True
        Me.cbTeachers.Location = New System.Drawing.Point(127, 408)
        Me.cbTeachers.Name = "cbTeachers"
        Me.cbTeachers.Size = New System.Drawing.Size(418, 28)
        Me.cbTeachers.TabIndex = 15
        '
        'lblTeacherName
        '
        Me.lblTeacherName.Location = New System.Drawing.Point(123, 411)
        Me.lblTeacherName.Name = "lblTeacherName"
        Me.lblTeacherName.Size = New System.Drawing.Size(397, 28)
        Me.lblTeacherName.TabIndex = 16
        Me.lblTeacherName.Text = "Label8"
        '
        'lblDelTeacherName
        '
        Me.lblDelTeacherName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDelTeacherName.Location = New System.Drawing.Point(526, 411)
        Me.lblDelTeacherName.Name = "lblDelTeacherName"
        Me.lblDelTeacherName.Size = New System.Drawing.Size(19, 28)
        Me.lblDelTeacherName.TabIndex = 17
        Me.lblDelTeacherName.Text = "x"
        '
        'cbRpt
        '
        Me.cbRpt.AutoSize = True
        Me.cbRpt.Location = New System.Drawing.Point(12, 249)
        Me.cbRpt.Name = "cbRpt"
        Me.cbRpt.Size = New System.Drawing.Size(109, 24)
        Me.cbRpt.TabIndex = 18
        Me.cbRpt.Text = "Επανάληψη"
        Me.cbRpt.UseVisualStyleBackColor = True
        '
        'lblReccurence
        '
        Me.lblReccurence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReccurence.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblReccurence.Location = New System.Drawing.Point(127, 253)
        Me.lblReccurence.Name = "lblReccurence"
        Me.lblReccurence.Size = New System.Drawing.Size(418, 121)
        Me.lblReccurence.TabIndex = 19
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(855, 553)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(129, 33)
        Me.cmdSave.TabIndex = 20
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(12, 553)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(114, 33)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Άκυρο"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label8.Location = New System.Drawing.Point(124, 442)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(340, 108)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = resources.GetString("Label8.Text")
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.Visible = False
        '
        'lblStudentsInActivity
        '
        Me.lblStudentsInActivity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStudentsInActivity.AutoSize = True
        Me.lblStudentsInActivity.Location = New System.Drawing.Point(576, 530)
        Me.lblStudentsInActivity.Name = "lblStudentsInActivity"
        Me.lblStudentsInActivity.Size = New System.Drawing.Size(394, 20)
        Me.lblStudentsInActivity.TabIndex = 23
        Me.lblStudentsInActivity.Text = "Κανένας μαθητής δεν συμμετέχει στη δραστηριότητα"
        '
        'chkNonSchoolTime
        '
        Me.chkNonSchoolTime.Location = New System.Drawing.Point(291, 183)
        Me.chkNonSchoolTime.Name = "chkNonSchoolTime"
        Me.chkNonSchoolTime.Size = New System.Drawing.Size(218, 28)
        Me.chkNonSchoolTime.TabIndex = 28
        Me.chkNonSchoolTime.Text = "Εκτός ωραρίου σχολείου"
        Me.chkNonSchoolTime.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(576, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 20)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Κατηγορία:"
        '
        'cbCategory
        '
        Me.cbCategory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategory.FormattingEnabled = True
        Me.cbCategory.Items.AddRange(New Object() {"Άλλη δραστηριότητα", "Συνθετικές - διαθεματικές εργασίες", " -Μεγάλες και αξιόλογες εργασίες που υποβάλλονται" & _
                        " μέσω του σχολείου σε διαγωνισμούς", " -Απλές ατομικές δημιουργικές εργασίες (Projects 4 - 5 σελ) τουλάχιστον σε 3 μαθ" & _
                        "ήματα, εγκεκριμένες από καθηγητή", "Δραστηριότητες στο σχολείο", " -Συμμετοχή στη χορωδία", " -Συμμετοχή στην ορχήστρα - φιλαρμονική", " -Συμμετοχή στον αθλητισμό (ομάδα)", " -Συμμετοχή στον αθλητισμό (στίβος)", " -Συμμετοχή στον αθλητισμό (άλλο)", " -Ενεργός συμμετοχή στον όμιλο " & _
                        "(πιστοποίηση από Υπεύθυνο)", " -Συμμετοχή στο Μ.Σ. του τμήματος", " -Συμμετοχή στο Κ.Μ.Σ., στην Ε.Σ.Ε.Μ., στην Π.Σ.Ε.Μ.", " -Εκδόσεις", " -Συμμ" & _
                        "ετοχή σε εκδήλωση", " -Συμμετοχή σε συνέδριο", " -Συμμετοχή σε ευρωπαϊκά και άλλα προγράμματα", " -Συμμετοχή" & _
                        " σε χορούς", " -Ομιλίες - απαγγελίες", " -Παρέλαση", " -Εκπροσώπιση του σχολείου σε δοξολογίες", " -Άλλη συμμετοχή", "Δια" & _
                        "γωνισμοί που γίνονται υπό την αιγίδα του Υ.Π.Π", " -Επαρχιακοί", " -Παγκύπριοι", " -Πανελλήνιοι, Πανευρωπαϊκοί, Διεθνείς", " -Ενδοσχολικ" & _
                        "οί", "Εθελοντισμός στο σχολείο", " -Αιμοδοσία", " -Περιβαλλοντική δράση", " -Βάψιμο τοίχων", " -Μεταφορά θρανίων", " -Σημαιοστολ" & _
                        "ισμός, Μικροφωνική, Έπαρση - Υποστολή της σημαίας", " -Μαθητική πρόνοια", " -Έρανοι", "Εθελοντισμός εκτός σχολείου", " -Συμμετοχή " & _
                        "στη διεξαγωγή εράνων", " -Εθελοντική εργασία σε κοινων. οργανώσεις και ιδρύματα", " -Φιλανθρωπικές επισκέψεις - προσφορά δώρων - ψυχ" & _
                        "αγωγία", " -Περιβαλλοντική δράση", "Συμμετοχή σε εξωσχολικές δραστηριότητες κατά την τρέχουσα σχολική χρονιά", " -άρθρα" & _
                        ", δημοσιεύσεις σε έγκριτα περιοδικά ή εφημερίδες", " -προσκοπείο", " -κατηχιτικό", " -πολιτιστική δράση στην κοινότητα", " -σε εθνικέ" & _
                        "ς ομάδες", " -περιβαλλοντική δράση"})
        Me.cbCategory.Location = New System.Drawing.Point(580, 29)
        Me.cbCategory.Name = "cbCategory"
        Me.cbCategory.Size = New System.Drawing.Size(404, 28)
        Me.cbCategory.TabIndex = 30
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(398, 130)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 20)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Μον. ΔΔΚ:"
        '
        'chkIncludeInDDK
        '
        Me.chkIncludeInDDK.AutoSize = True
        Me.chkIncludeInDDK.Checked = True
        Me.chkIncludeInDDK.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeInDDK.Location = New System.Drawing.Point(12, 129)
        Me.chkIncludeInDDK.Name = "chkIncludeInDDK"
        Me.chkIncludeInDDK.Size = New System.Drawing.Size(345, 24)
        Me.chkIncludeInDDK.TabIndex = 33
        Me.chkIncludeInDDK.Text = "Να συμπ. στο ΔΔΚ για σκοπούς αξιολόγησης"
        Me.chkIncludeInDDK.UseVisualStyleBackColor = True
        '
        'chkAbsenceSetByClassTeacher
        '
        Me.chkAbsenceSetByClassTeacher.AutoSize = True
        Me.chkAbsenceSetByClassTeacher.Location = New System.Drawing.Point(12, 159)
        Me.chkAbsenceSetByClassTeacher.Name = "chkAbsenceSetByClassTeacher"
        Me.chkAbsenceSetByClassTeacher.Size = New System.Drawing.Size(443, 24)
        Me.chkAbsenceSetByClassTeacher.TabIndex = 34
        Me.chkAbsenceSetByClassTeacher.Text = "Υπεύθυνος για τις απουσίες είναι ο καθηγητής της τάξης."
        Me.chkAbsenceSetByClassTeacher.UseVisualStyleBackColor = True
        '
        'tvStudents
        '
        Me.tvStudents.AllowDrop = True
        Me.tvStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvStudents.CheckBoxes = True
        Me.tvStudents.Location = New System.Drawing.Point(580, 149)
        Me.tvStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tvStudents.Name = "tvStudents"
        Me.tvStudents.Size = New System.Drawing.Size(404, 376)
        Me.tvStudents.TabIndex = 35
        '
        'cbSubCategory
        '
        Me.cbSubCategory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSubCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSubCategory.FormattingEnabled = True
        Me.cbSubCategory.Items.AddRange(New Object() {"Άλλη δραστηριότητα", "Συνθετικές - διαθεματικές εργασίες", " -Μεγάλες και αξιόλογες εργασίες που υποβάλλονται" & _
                        " μέσω του σχολείου σε διαγωνισμούς", " -Απλές ατομικές δημιουργικές εργασίες (Projects 4 - 5 σελ) τουλάχιστον σε 3 μαθ" & _
                        "ήματα, εγκεκριμένες από καθηγητή", "Δραστηριότητες στο σχολείο", " -Συμμετοχή στη χορωδία", " -Συμμετοχή στην ορχήστρα - φιλαρμονική", " -Συμμετοχή στον αθλητισμό (ομάδα)", " -Συμμετοχή στον αθλητισμό (στίβος)", " -Συμμετοχή στον αθλητισμό (άλλο)", " -Ενεργός συμμετοχή στον όμιλο " & _
                        "(πιστοποίηση από Υπεύθυνο)", " -Συμμετοχή στο Μ.Σ. του τμήματος", " -Συμμετοχή στο Κ.Μ.Σ., στην Ε.Σ.Ε.Μ., στην Π.Σ.Ε.Μ.", " -Εκδόσεις", " -Συμμ" & _
                        "ετοχή σε εκδήλωση", " -Συμμετοχή σε συνέδριο", " -Συμμετοχή σε ευρωπαϊκά και άλλα προγράμματα", " -Συμμετοχή" & _
                        " σε χορούς", " -Ομιλίες - απαγγελίες", " -Παρέλαση", " -Εκπροσώπιση του σχολείου σε δοξολογίες", " -Άλλη συμμετοχή", "Δια" & _
                        "γωνισμοί που γίνονται υπό την αιγίδα του Υ.Π.Π", " -Επαρχιακοί", " -Παγκύπριοι", " -Πανελλήνιοι, Πανευρωπαϊκοί, Διεθνείς", " -Ενδοσχολικ" & _
                        "οί", "Εθελοντισμός στο σχολείο", " -Αιμοδοσία", " -Περιβαλλοντική δράση", " -Βάψιμο τοίχων", " -Μεταφορά θρανίων", " -Σημαιοστολ" & _
                        "ισμός, Μικροφωνική, Έπαρση - Υποστολή της σημαίας", " -Μαθητική πρόνοια", " -Έρανοι", "Εθελοντισμός εκτός σχολείου", " -Συμμετοχή " & _
                        "στη διεξαγωγή εράνων", " -Εθελοντική εργασία σε κοινων. οργανώσεις και ιδρύματα", " -Φιλανθρωπικές επισκέψεις - προσφορά δώρων - ψυχ" & _
                        "αγωγία", " -Περιβαλλοντική δράση", "Συμμετοχή σε εξωσχολικές δραστηριότητες κατά την τρέχουσα σχολική χρονιά", " -άρθρα" & _
                        ", δημοσιεύσεις σε έγκριτα περιοδικά ή εφημερίδες", " -προσκοπείο", " -κατηχιτικό", " -πολιτιστική δράση στην κοινότητα", " -σε εθνικέ" & _
                        "ς ομάδες", " -περιβαλλοντική δράση"})
        Me.cbSubCategory.Location = New System.Drawing.Point(580, 63)
        Me.cbSubCategory.Name = "cbSubCategory"
        Me.cbSubCategory.Size = New System.Drawing.Size(404, 28)
        Me.cbSubCategory.TabIndex = 30
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(576, 124)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(345, 20)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Επιλέξτε Συμμετέχοντες στη Δραστηριότητα:"
        '
        'chkActivityLocked
        '
        Me.chkActivityLocked.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkActivityLocked.AutoSize = True
        Me.chkActivityLocked.Location = New System.Drawing.Point(580, 99)
        Me.chkActivityLocked.Name = "chkActivityLocked"
        Me.chkActivityLocked.Size = New System.Drawing.Size(331, 24)
        Me.chkActivityLocked.TabIndex = 37
        Me.chkActivityLocked.Text = "Κλειδωμένη (αλλαγές μόνο από δημιουργό)"
        Me.chkActivityLocked.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(576, 6)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(88, 20)
        Me.LinkLabel1.TabIndex = 38
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Κατηγορία:"
        Me.LinkLabel1.Visible = False
        '
        'cbActName
        '
        Me.cbActName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbActName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbActName.FormattingEnabled = True
        Me.cbActName.Location = New System.Drawing.Point(205, 6)
        Me.cbActName.Name = "cbActName"
        Me.cbActName.Size = New System.Drawing.Size(340, 28)
        Me.cbActName.TabIndex = 39
        '
        'cbDDKGrade
        '
        Me.cbDDKGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDDKGrade.FormattingEnabled = True
        Me.cbDDKGrade.Location = New System.Drawing.Point(486, 127)
        Me.cbDDKGrade.Name = "cbDDKGrade"
        Me.cbDDKGrade.Size = New System.Drawing.Size(59, 28)
        Me.cbDDKGrade.TabIndex = 40
        '
        'btnSaveAndApprove
        '
        Me.btnSaveAndApprove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAndApprove.Location = New System.Drawing.Point(580, 553)
        Me.btnSaveAndApprove.Name = "btnSaveAndApprove"
        Me.btnSaveAndApprove.Size = New System.Drawing.Size(250, 33)
        Me.btnSaveAndApprove.TabIndex = 41
        Me.btnSaveAndApprove.Text = "Αποθήκευση και Έγκριση ΔΔΚ"
        Me.btnSaveAndApprove.UseVisualStyleBackColor = True
        Me.btnSaveAndApprove.Visible = False
        '
        'FrmAddActivity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(996, 597)
        Me.Controls.Add(Me.btnSaveAndApprove)
        Me.Controls.Add(Me.cbDDKGrade)
        Me.Controls.Add(Me.cbActName)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.chkActivityLocked)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tvStudents)
        Me.Controls.Add(Me.chkAbsenceSetByClassTeacher)
        Me.Controls.Add(Me.chkIncludeInDDK)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cbSubCategory)
        Me.Controls.Add(Me.cbCategory)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.chkNonSchoolTime)
        Me.Controls.Add(Me.lblStudentsInActivity)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lblReccurence)
        Me.Controls.Add(Me.cbTeachers)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cbRpt)
        Me.Controls.Add(Me.dtpActDate)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbToPer)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbFromPer)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtActDesc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtActName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTeacherName)
        Me.Controls.Add(Me.lblDelTeacherName)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmAddActivity"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Προσθήκη Δραστηριότητας"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtActName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtActDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbFromPer As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbToPer As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dtpActDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbTeachers As System.Windows.Forms.ComboBox
    Friend WithEvents lblTeacherName As System.Windows.Forms.Label
    Friend WithEvents lblDelTeacherName As System.Windows.Forms.Label
    Friend WithEvents cbRpt As System.Windows.Forms.CheckBox
    Friend WithEvents lblReccurence As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblStudentsInActivity As System.Windows.Forms.Label
    Friend WithEvents chkNonSchoolTime As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkIncludeInDDK As System.Windows.Forms.CheckBox
    Friend WithEvents chkAbsenceSetByClassTeacher As System.Windows.Forms.CheckBox
    Friend WithEvents tvStudents As System.Windows.Forms.TreeView
    Friend WithEvents cbSubCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkActivityLocked As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents cbActName As System.Windows.Forms.ComboBox
    Friend WithEvents cbDDKGrade As System.Windows.Forms.ComboBox
    Friend WithEvents btnSaveAndApprove As System.Windows.Forms.Button
End Class
