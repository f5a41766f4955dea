<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStudentAccessSettings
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbViewAbsenceFor = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkAllowAccessToAbsence = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.chkStudentExamsTimeTableReady = New System.Windows.Forms.CheckBox()
        Me.chkExamsTimeTableReady = New System.Windows.Forms.CheckBox()
        Me.chkAllowAccessToExamsStudents = New System.Windows.Forms.CheckBox()
        Me.chkAllowAccessToExamsTeachers = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.dtpAllowClubsTo_Time = New System.Windows.Forms.DateTimePicker()
        Me.dtpAllowClubsTo_Date = New System.Windows.Forms.DateTimePicker()
        Me.dtpAllowClubsFrom_Time = New System.Windows.Forms.DateTimePicker()
        Me.dtpAllowClubsFrom_Date = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkAllowAccessToClubs = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.chkAllowAccessToOffencesStudents = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.chkAllowAccessToTestGradesStudent = New System.Windows.Forms.CheckBox()
        Me.chkClubs_DefaultFirstChoice = New System.Windows.Forms.CheckBox()
        Me.chkclubs_ReadyToDisplay = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(907, 275)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cbViewAbsenceFor)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.chkAllowAccessToAbsence)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(899, 242)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Απουσίες"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(355, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(306, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "(επιλέξτε 0 για να εμφανίζονται όλες οι απουσίες)"
        '
        'cbViewAbsenceFor
        '
        Me.cbViewAbsenceFor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbViewAbsenceFor.FormattingEnabled = True
        Me.cbViewAbsenceFor.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "6", "8", "10", "12", "16", "20", "24", "28", "32"})
        Me.cbViewAbsenceFor.Location = New System.Drawing.Point(282, 40)
        Me.cbViewAbsenceFor.Name = "cbViewAbsenceFor"
        Me.cbViewAbsenceFor.Size = New System.Drawing.Size(67, 28)
        Me.cbViewAbsenceFor.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(65, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(211, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Για περίοδο (σε εβδομάδες):"
        '
        'chkAllowAccessToAbsence
        '
        Me.chkAllowAccessToAbsence.AutoSize = True
        Me.chkAllowAccessToAbsence.Location = New System.Drawing.Point(32, 16)
        Me.chkAllowAccessToAbsence.Name = "chkAllowAccessToAbsence"
        Me.chkAllowAccessToAbsence.Size = New System.Drawing.Size(421, 24)
        Me.chkAllowAccessToAbsence.TabIndex = 0
        Me.chkAllowAccessToAbsence.Text = "Να επιτρέπεται η πρόσβαση στις Απουσίες Εβδομάδας"
        Me.chkAllowAccessToAbsence.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkStudentExamsTimeTableReady)
        Me.TabPage2.Controls.Add(Me.chkExamsTimeTableReady)
        Me.TabPage2.Controls.Add(Me.chkAllowAccessToExamsStudents)
        Me.TabPage2.Controls.Add(Me.chkAllowAccessToExamsTeachers)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(899, 242)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Εξετάσεις"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkStudentExamsTimeTableReady
        '
        Me.chkStudentExamsTimeTableReady.AutoSize = True
        Me.chkStudentExamsTimeTableReady.Location = New System.Drawing.Point(65, 133)
        Me.chkStudentExamsTimeTableReady.Name = "chkStudentExamsTimeTableReady"
        Me.chkStudentExamsTimeTableReady.Size = New System.Drawing.Size(362, 24)
        Me.chkStudentExamsTimeTableReady.TabIndex = 8
        Me.chkStudentExamsTimeTableReady.Text = "Το πρόγραμμα εξετάσεων μαθητών είναι έτοιμο"
        Me.chkStudentExamsTimeTableReady.UseVisualStyleBackColor = True
        '
        'chkExamsTimeTableReady
        '
        Me.chkExamsTimeTableReady.AutoSize = True
        Me.chkExamsTimeTableReady.Location = New System.Drawing.Point(65, 49)
        Me.chkExamsTimeTableReady.Name = "chkExamsTimeTableReady"
        Me.chkExamsTimeTableReady.Size = New System.Drawing.Size(391, 24)
        Me.chkExamsTimeTableReady.TabIndex = 8
        Me.chkExamsTimeTableReady.Text = "Το πρόγραμμα επιτηρήσεων καθηγητών είναι έτοιμο"
        Me.chkExamsTimeTableReady.UseVisualStyleBackColor = True
        '
        'chkAllowAccessToExamsStudents
        '
        Me.chkAllowAccessToExamsStudents.AutoSize = True
        Me.chkAllowAccessToExamsStudents.Location = New System.Drawing.Point(33, 103)
        Me.chkAllowAccessToExamsStudents.Name = "chkAllowAccessToExamsStudents"
        Me.chkAllowAccessToExamsStudents.Size = New System.Drawing.Size(593, 24)
        Me.chkAllowAccessToExamsStudents.TabIndex = 7
        Me.chkAllowAccessToExamsStudents.Text = "Πρόσβαση στο Ατομικό Πρόγραμμα Εξετάσεων Μαθητών (όταν θα είναι έτοιμο)"
        Me.chkAllowAccessToExamsStudents.UseVisualStyleBackColor = True
        '
        'chkAllowAccessToExamsTeachers
        '
        Me.chkAllowAccessToExamsTeachers.AutoSize = True
        Me.chkAllowAccessToExamsTeachers.Location = New System.Drawing.Point(33, 19)
        Me.chkAllowAccessToExamsTeachers.Name = "chkAllowAccessToExamsTeachers"
        Me.chkAllowAccessToExamsTeachers.Size = New System.Drawing.Size(620, 24)
        Me.chkAllowAccessToExamsTeachers.TabIndex = 6
        Me.chkAllowAccessToExamsTeachers.Text = "Πρόσβαση στο Ατομικό Πρόγραμμα Επιτηρήσεων Καθηγητών (όταν θα είναι έτοιμο)"
        Me.chkAllowAccessToExamsTeachers.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkclubs_ReadyToDisplay)
        Me.TabPage3.Controls.Add(Me.chkClubs_DefaultFirstChoice)
        Me.TabPage3.Controls.Add(Me.dtpAllowClubsTo_Time)
        Me.TabPage3.Controls.Add(Me.dtpAllowClubsTo_Date)
        Me.TabPage3.Controls.Add(Me.dtpAllowClubsFrom_Time)
        Me.TabPage3.Controls.Add(Me.dtpAllowClubsFrom_Date)
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.chkAllowAccessToClubs)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(899, 242)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Όμιλοι"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'dtpAllowClubsTo_Time
        '
        Me.dtpAllowClubsTo_Time.CustomFormat = "HH:mm"
        Me.dtpAllowClubsTo_Time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAllowClubsTo_Time.Location = New System.Drawing.Point(809, 47)
        Me.dtpAllowClubsTo_Time.Name = "dtpAllowClubsTo_Time"
        Me.dtpAllowClubsTo_Time.ShowUpDown = True
        Me.dtpAllowClubsTo_Time.Size = New System.Drawing.Size(71, 26)
        Me.dtpAllowClubsTo_Time.TabIndex = 6
        '
        'dtpAllowClubsTo_Date
        '
        Me.dtpAllowClubsTo_Date.Location = New System.Drawing.Point(504, 47)
        Me.dtpAllowClubsTo_Date.Name = "dtpAllowClubsTo_Date"
        Me.dtpAllowClubsTo_Date.Size = New System.Drawing.Size(299, 26)
        Me.dtpAllowClubsTo_Date.TabIndex = 5
        '
        'dtpAllowClubsFrom_Time
        '
        Me.dtpAllowClubsFrom_Time.CustomFormat = "HH:mm"
        Me.dtpAllowClubsFrom_Time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAllowClubsFrom_Time.Location = New System.Drawing.Point(367, 47)
        Me.dtpAllowClubsFrom_Time.Name = "dtpAllowClubsFrom_Time"
        Me.dtpAllowClubsFrom_Time.ShowUpDown = True
        Me.dtpAllowClubsFrom_Time.Size = New System.Drawing.Size(71, 26)
        Me.dtpAllowClubsFrom_Time.TabIndex = 4
        '
        'dtpAllowClubsFrom_Date
        '
        Me.dtpAllowClubsFrom_Date.Location = New System.Drawing.Point(62, 47)
        Me.dtpAllowClubsFrom_Date.Name = "dtpAllowClubsFrom_Date"
        Me.dtpAllowClubsFrom_Date.Size = New System.Drawing.Size(299, 26)
        Me.dtpAllowClubsFrom_Date.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(444, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Μέχρι:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Από:"
        '
        'chkAllowAccessToClubs
        '
        Me.chkAllowAccessToClubs.AutoSize = True
        Me.chkAllowAccessToClubs.Location = New System.Drawing.Point(18, 17)
        Me.chkAllowAccessToClubs.Name = "chkAllowAccessToClubs"
        Me.chkAllowAccessToClubs.Size = New System.Drawing.Size(263, 24)
        Me.chkAllowAccessToClubs.TabIndex = 0
        Me.chkAllowAccessToClubs.Text = "Να επιτρέπεται η επιλογή ομίλου"
        Me.chkAllowAccessToClubs.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.chkAllowAccessToOffencesStudents)
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(899, 242)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Καταγγελίες"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'chkAllowAccessToOffencesStudents
        '
        Me.chkAllowAccessToOffencesStudents.AutoSize = True
        Me.chkAllowAccessToOffencesStudents.Location = New System.Drawing.Point(18, 16)
        Me.chkAllowAccessToOffencesStudents.Name = "chkAllowAccessToOffencesStudents"
        Me.chkAllowAccessToOffencesStudents.Size = New System.Drawing.Size(353, 24)
        Me.chkAllowAccessToOffencesStudents.TabIndex = 0
        Me.chkAllowAccessToOffencesStudents.Text = "Να επιτρέπεται η πρόσβαση στις καταγγελίες"
        Me.chkAllowAccessToOffencesStudents.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.chkAllowAccessToTestGradesStudent)
        Me.TabPage5.Location = New System.Drawing.Point(4, 29)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(899, 242)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Διαγωνίσματα"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'chkAllowAccessToTestGradesStudent
        '
        Me.chkAllowAccessToTestGradesStudent.AutoSize = True
        Me.chkAllowAccessToTestGradesStudent.Location = New System.Drawing.Point(22, 18)
        Me.chkAllowAccessToTestGradesStudent.Name = "chkAllowAccessToTestGradesStudent"
        Me.chkAllowAccessToTestGradesStudent.Size = New System.Drawing.Size(462, 24)
        Me.chkAllowAccessToTestGradesStudent.TabIndex = 0
        Me.chkAllowAccessToTestGradesStudent.Text = "Να επιτρέπεται η πρόσβαση στις βαθμολογίες διαγωνισμάτων"
        Me.chkAllowAccessToTestGradesStudent.UseVisualStyleBackColor = True
        '
        'chkClubs_DefaultFirstChoice
        '
        Me.chkClubs_DefaultFirstChoice.AutoSize = True
        Me.chkClubs_DefaultFirstChoice.Location = New System.Drawing.Point(18, 88)
        Me.chkClubs_DefaultFirstChoice.Name = "chkClubs_DefaultFirstChoice"
        Me.chkClubs_DefaultFirstChoice.Size = New System.Drawing.Size(651, 24)
        Me.chkClubs_DefaultFirstChoice.TabIndex = 7
        Me.chkClubs_DefaultFirstChoice.Text = "Να καταχωρείται αυτόματα η πρώτη επιλογή του μαθητή ως ο όμιλος στον οποίο ανήκει"
        Me.chkClubs_DefaultFirstChoice.UseVisualStyleBackColor = True
        '
        'chkclubs_ReadyToDisplay
        '
        Me.chkclubs_ReadyToDisplay.AutoSize = True
        Me.chkclubs_ReadyToDisplay.Location = New System.Drawing.Point(18, 118)
        Me.chkclubs_ReadyToDisplay.Name = "chkclubs_ReadyToDisplay"
        Me.chkclubs_ReadyToDisplay.Size = New System.Drawing.Size(462, 24)
        Me.chkclubs_ReadyToDisplay.TabIndex = 8
        Me.chkclubs_ReadyToDisplay.Text = "Να εμφανίζεται στους μαθητές ο όμιλος στον οποίο ανήκουν"
        Me.chkclubs_ReadyToDisplay.UseVisualStyleBackColor = True
        '
        'FrmStudentAccessSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(931, 299)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmStudentAccessSettings"
        Me.Text = "Ρυθμίσεις Πρόσβασης Μαθητών"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbViewAbsenceFor As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAllowAccessToAbsence As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkAllowAccessToExamsStudents As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowAccessToExamsTeachers As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents dtpAllowClubsTo_Time As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpAllowClubsTo_Date As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpAllowClubsFrom_Time As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpAllowClubsFrom_Date As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkAllowAccessToClubs As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents chkAllowAccessToOffencesStudents As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowAccessToTestGradesStudent As System.Windows.Forms.CheckBox
    Friend WithEvents chkExamsTimeTableReady As System.Windows.Forms.CheckBox
    Friend WithEvents chkStudentExamsTimeTableReady As System.Windows.Forms.CheckBox
    Friend WithEvents chkclubs_ReadyToDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents chkClubs_DefaultFirstChoice As System.Windows.Forms.CheckBox
End Class
