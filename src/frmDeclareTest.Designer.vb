<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private selectedrowindex As Integer
    Private cmdsp As Integer
    Private dgvsp As Integer
    Private dgvw As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dgvClassesITeach = New System.Windows.Forms.DataGridView()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.dgvAllOrAvailableDates = New System.Windows.Forms.DataGridView()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdEditTests = New System.Windows.Forms.Button()
        Me.gbCustomDeclaration = New System.Windows.Forms.GroupBox()
        Me.cbAllOrAvailableDatesPeriod = New System.Windows.Forms.ComboBox()
        Me.dtAllOrAvailableDatesDate = New System.Windows.Forms.DateTimePicker()
        Me.cbClassesITeachSubject = New System.Windows.Forms.ComboBox()
        Me.cbClassesITeachTmSynd = New System.Windows.Forms.ComboBox()
        Me.chkCustomDeclaration = New System.Windows.Forms.CheckBox()
        Me.tmrCopytblDeclareTestTable_ = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtActivityMessage = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dgvStudentTests = New System.Windows.Forms.DataGridView()
        Me.cmdShowWeek = New System.Windows.Forms.Button()
        Me.cbNumberOfDaysToShowTestsFor = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbTestType = New System.Windows.Forms.ComboBox()
        CType(Me.dgvClassesITeach, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAllOrAvailableDates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCustomDeclaration.SuspendLayout()
        CType(Me.dgvStudentTests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvClassesITeach
        '
        Me.dgvClassesITeach.AllowUserToAddRows = False
        Me.dgvClassesITeach.AllowUserToDeleteRows = False
        Me.dgvClassesITeach.AllowUserToOrderColumns = True
        Me.dgvClassesITeach.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClassesITeach.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClassesITeach.Location = New System.Drawing.Point(18, 18)
        Me.dgvClassesITeach.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvClassesITeach.Name = "dgvClassesITeach"
        Me.dgvClassesITeach.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClassesITeach.Size = New System.Drawing.Size(428, 389)
        Me.dgvClassesITeach.TabIndex = 0
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.AllowUserToOrderColumns = True
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(454, 18)
        Me.dgvStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(432, 545)
        Me.dgvStudents.TabIndex = 1
        '
        'dgvAllOrAvailableDates
        '
        Me.dgvAllOrAvailableDates.AllowUserToAddRows = False
        Me.dgvAllOrAvailableDates.AllowUserToDeleteRows = False
        Me.dgvAllOrAvailableDates.AllowUserToOrderColumns = True
        Me.dgvAllOrAvailableDates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAllOrAvailableDates.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAllOrAvailableDates.Location = New System.Drawing.Point(894, 18)
        Me.dgvAllOrAvailableDates.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvAllOrAvailableDates.Name = "dgvAllOrAvailableDates"
        Me.dgvAllOrAvailableDates.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAllOrAvailableDates.Size = New System.Drawing.Size(447, 389)
        Me.dgvAllOrAvailableDates.TabIndex = 2
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(1085, 609)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(256, 33)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Αποθήκευση Δήλωσης"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdEditTests
        '
        Me.cmdEditTests.Location = New System.Drawing.Point(1085, 648)
        Me.cmdEditTests.Name = "cmdEditTests"
        Me.cmdEditTests.Size = New System.Drawing.Size(256, 49)
        Me.cmdEditTests.TabIndex = 5
        Me.cmdEditTests.Text = "Προβολή/Διαγραφή/Εκτύπωση Δηλωμένων διαγωνισμάτων"
        Me.cmdEditTests.UseVisualStyleBackColor = True
        '
        'gbCustomDeclaration
        '
        Me.gbCustomDeclaration.Controls.Add(Me.cbAllOrAvailableDatesPeriod)
        Me.gbCustomDeclaration.Controls.Add(Me.dtAllOrAvailableDatesDate)
        Me.gbCustomDeclaration.Controls.Add(Me.cbClassesITeachSubject)
        Me.gbCustomDeclaration.Controls.Add(Me.cbClassesITeachTmSynd)
        Me.gbCustomDeclaration.Enabled = False
        Me.gbCustomDeclaration.Location = New System.Drawing.Point(18, 415)
        Me.gbCustomDeclaration.Name = "gbCustomDeclaration"
        Me.gbCustomDeclaration.Size = New System.Drawing.Size(428, 148)
        Me.gbCustomDeclaration.TabIndex = 6
        Me.gbCustomDeclaration.TabStop = False
        '
        'cbAllOrAvailableDatesPeriod
        '
        Me.cbAllOrAvailableDatesPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAllOrAvailableDatesPeriod.FormattingEnabled = True
        Me.cbAllOrAvailableDatesPeriod.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7"})
        Me.cbAllOrAvailableDatesPeriod.Location = New System.Drawing.Point(344, 65)
        Me.cbAllOrAvailableDatesPeriod.Name = "cbAllOrAvailableDatesPeriod"
        Me.cbAllOrAvailableDatesPeriod.Size = New System.Drawing.Size(78, 28)
        Me.cbAllOrAvailableDatesPeriod.TabIndex = 4
        '
        'dtAllOrAvailableDatesDate
        '
        Me.dtAllOrAvailableDatesDate.Location = New System.Drawing.Point(6, 103)
        Me.dtAllOrAvailableDatesDate.Name = "dtAllOrAvailableDatesDate"
        Me.dtAllOrAvailableDatesDate.Size = New System.Drawing.Size(416, 26)
        Me.dtAllOrAvailableDatesDate.TabIndex = 3
        '
        'cbClassesITeachSubject
        '
        Me.cbClassesITeachSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClassesITeachSubject.FormattingEnabled = True
        Me.cbClassesITeachSubject.Location = New System.Drawing.Point(6, 65)
        Me.cbClassesITeachSubject.Name = "cbClassesITeachSubject"
        Me.cbClassesITeachSubject.Size = New System.Drawing.Size(332, 28)
        Me.cbClassesITeachSubject.TabIndex = 2
        '
        'cbClassesITeachTmSynd
        '
        Me.cbClassesITeachTmSynd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClassesITeachTmSynd.FormattingEnabled = True
        Me.cbClassesITeachTmSynd.Location = New System.Drawing.Point(6, 31)
        Me.cbClassesITeachTmSynd.Name = "cbClassesITeachTmSynd"
        Me.cbClassesITeachTmSynd.Size = New System.Drawing.Size(416, 28)
        Me.cbClassesITeachTmSynd.TabIndex = 1
        '
        'chkCustomDeclaration
        '
        Me.chkCustomDeclaration.AutoSize = True
        Me.chkCustomDeclaration.Location = New System.Drawing.Point(24, 413)
        Me.chkCustomDeclaration.Name = "chkCustomDeclaration"
        Me.chkCustomDeclaration.Size = New System.Drawing.Size(205, 24)
        Me.chkCustomDeclaration.TabIndex = 0
        Me.chkCustomDeclaration.Text = "Προσαρμοσμένη Δήλωση"
        Me.chkCustomDeclaration.UseVisualStyleBackColor = True
        '
        'tmrCopytblDeclareTestTable_
        '
        Me.tmrCopytblDeclareTestTable_.Enabled = True
        Me.tmrCopytblDeclareTestTable_.Interval = 300000
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(920, 412)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(274, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Κανένας μαθητής δεν έχει διαγώνισμα"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(920, 447)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(319, 20)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Μερικοί ή όλοι οι μαθητές έχουν διαγώνισμα"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(920, 482)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(235, 20)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Εσείς έχετε δηλώσει διαγώνισμα"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(920, 517)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(404, 45)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Υπάρχει δραστηριότητα που επηρεάζει μερικούς ή όλους τους μαθητές"
        '
        'txtActivityMessage
        '
        Me.txtActivityMessage.Location = New System.Drawing.Point(893, 411)
        Me.txtActivityMessage.Multiline = True
        Me.txtActivityMessage.Name = "txtActivityMessage"
        Me.txtActivityMessage.ReadOnly = True
        Me.txtActivityMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActivityMessage.Size = New System.Drawing.Size(447, 103)
        Me.txtActivityMessage.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Green
        Me.Label5.Location = New System.Drawing.Point(893, 412)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 25)
        Me.Label5.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Orange
        Me.Label6.Location = New System.Drawing.Point(893, 446)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(25, 25)
        Me.Label6.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Purple
        Me.Label7.Location = New System.Drawing.Point(893, 483)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(25, 25)
        Me.Label7.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.DarkGoldenrod
        Me.Label8.Location = New System.Drawing.Point(893, 517)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 25)
        Me.Label8.TabIndex = 17
        '
        'dgvStudentTests
        '
        Me.dgvStudentTests.AllowUserToAddRows = False
        Me.dgvStudentTests.AllowUserToDeleteRows = False
        Me.dgvStudentTests.AllowUserToOrderColumns = True
        Me.dgvStudentTests.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudentTests.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudentTests.Location = New System.Drawing.Point(18, 573)
        Me.dgvStudentTests.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvStudentTests.Name = "dgvStudentTests"
        Me.dgvStudentTests.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudentTests.Size = New System.Drawing.Size(1060, 124)
        Me.dgvStudentTests.TabIndex = 3
        '
        'cmdShowWeek
        '
        Me.cmdShowWeek.Location = New System.Drawing.Point(454, 18)
        Me.cmdShowWeek.Name = "cmdShowWeek"
        Me.cmdShowWeek.Size = New System.Drawing.Size(41, 547)
        Me.cmdShowWeek.TabIndex = 18
        Me.cmdShowWeek.Tag = "0"
        Me.cmdShowWeek.Text = "<<" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Π" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ε" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ρ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ι" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "σ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "σ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ό" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "τ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ε" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ρ" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "α" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<<"
        Me.cmdShowWeek.UseVisualStyleBackColor = True
        '
        'cbNumberOfDaysToShowTestsFor
        '
        Me.cbNumberOfDaysToShowTestsFor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNumberOfDaysToShowTestsFor.FormattingEnabled = True
        Me.cbNumberOfDaysToShowTestsFor.Items.AddRange(New Object() {"7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.cbNumberOfDaysToShowTestsFor.Location = New System.Drawing.Point(235, 579)
        Me.cbNumberOfDaysToShowTestsFor.Name = "cbNumberOfDaysToShowTestsFor"
        Me.cbNumberOfDaysToShowTestsFor.Size = New System.Drawing.Size(52, 28)
        Me.cbNumberOfDaysToShowTestsFor.TabIndex = 19
        Me.cbNumberOfDaysToShowTestsFor.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(20, 582)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(209, 20)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Εμφάνιση διαγωνισμάτων για:"
        Me.Label9.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(293, 582)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 20)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "μέρες."
        Me.Label10.Visible = False
        '
        'cbTestType
        '
        Me.cbTestType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTestType.FormattingEnabled = True
        Me.cbTestType.Location = New System.Drawing.Point(1085, 573)
        Me.cbTestType.Name = "cbTestType"
        Me.cbTestType.Size = New System.Drawing.Size(256, 28)
        Me.cbTestType.TabIndex = 23
        '
        'frmDeclareTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1362, 709)
        Me.Controls.Add(Me.cbTestType)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cbNumberOfDaysToShowTestsFor)
        Me.Controls.Add(Me.cmdShowWeek)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.txtActivityMessage)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdEditTests)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.dgvStudentTests)
        Me.Controls.Add(Me.chkCustomDeclaration)
        Me.Controls.Add(Me.dgvAllOrAvailableDates)
        Me.Controls.Add(Me.dgvClassesITeach)
        Me.Controls.Add(Me.gbCustomDeclaration)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmDeclareTest"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Δήλωση Διαγωνίσματος"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvClassesITeach, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAllOrAvailableDates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCustomDeclaration.ResumeLayout(False)
        CType(Me.dgvStudentTests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvClassesITeach As System.Windows.Forms.DataGridView
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents dgvAllOrAvailableDates As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdEditTests As System.Windows.Forms.Button
    Friend WithEvents gbCustomDeclaration As System.Windows.Forms.GroupBox
    Friend WithEvents cbAllOrAvailableDatesPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents dtAllOrAvailableDatesDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbClassesITeachSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cbClassesITeachTmSynd As System.Windows.Forms.ComboBox
    Friend WithEvents chkCustomDeclaration As System.Windows.Forms.CheckBox
    Friend WithEvents tmrCopytblDeclareTestTable_ As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtActivityMessage As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dgvStudentTests As System.Windows.Forms.DataGridView
    Friend WithEvents cmdShowWeek As System.Windows.Forms.Button
    Friend WithEvents cbNumberOfDaysToShowTestsFor As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbTestType As System.Windows.Forms.ComboBox
End Class
