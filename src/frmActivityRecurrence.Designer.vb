<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivityRecurrence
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.gbMonthly = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtMtMonthEvery = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbMtItem = New System.Windows.Forms.ComboBox()
        Me.cbMtItemNo = New System.Windows.Forms.ComboBox()
        Me.rbMtEvery = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtMtMonth = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMtDay = New System.Windows.Forms.TextBox()
        Me.rbMtDay = New System.Windows.Forms.RadioButton()
        Me.gbWeekly = New System.Windows.Forms.GroupBox()
        Me.cbWklFri = New System.Windows.Forms.CheckBox()
        Me.cbWklThu = New System.Windows.Forms.CheckBox()
        Me.cbWklWed = New System.Windows.Forms.CheckBox()
        Me.cbWklTue = New System.Windows.Forms.CheckBox()
        Me.cbWklMon = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtWklEvery = New System.Windows.Forms.TextBox()
        Me.rbWklEvery = New System.Windows.Forms.RadioButton()
        Me.gbDaily = New System.Windows.Forms.GroupBox()
        Me.rbDlEvery = New System.Windows.Forms.RadioButton()
        Me.rbDlWeekDays = New System.Windows.Forms.RadioButton()
        Me.txtDlEvery = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbMonthly = New System.Windows.Forms.RadioButton()
        Me.rbWeekly = New System.Windows.Forms.RadioButton()
        Me.rbDaily = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbEndOn = New System.Windows.Forms.RadioButton()
        Me.rbEndAfter = New System.Windows.Forms.RadioButton()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtEndAfter = New System.Windows.Forms.TextBox()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.gbMonthly.SuspendLayout()
        Me.gbWeekly.SuspendLayout()
        Me.gbDaily.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.gbMonthly)
        Me.GroupBox1.Controls.Add(Me.gbWeekly)
        Me.GroupBox1.Controls.Add(Me.gbDaily)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.rbMonthly)
        Me.GroupBox1.Controls.Add(Me.rbWeekly)
        Me.GroupBox1.Controls.Add(Me.rbDaily)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 14)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(703, 232)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Συχνότητα Επανάληψης"
        '
        'gbMonthly
        '
        Me.gbMonthly.Controls.Add(Me.Label10)
        Me.gbMonthly.Controls.Add(Me.txtMtMonthEvery)
        Me.gbMonthly.Controls.Add(Me.Label9)
        Me.gbMonthly.Controls.Add(Me.cbMtItem)
        Me.gbMonthly.Controls.Add(Me.cbMtItemNo)
        Me.gbMonthly.Controls.Add(Me.rbMtEvery)
        Me.gbMonthly.Controls.Add(Me.Label8)
        Me.gbMonthly.Controls.Add(Me.txtMtMonth)
        Me.gbMonthly.Controls.Add(Me.Label7)
        Me.gbMonthly.Controls.Add(Me.txtMtDay)
        Me.gbMonthly.Controls.Add(Me.rbMtDay)
        Me.gbMonthly.Location = New System.Drawing.Point(216, 17)
        Me.gbMonthly.Name = "gbMonthly"
        Me.gbMonthly.Size = New System.Drawing.Size(528, 175)
        Me.gbMonthly.TabIndex = 2
        Me.gbMonthly.TabStop = False
        Me.gbMonthly.Text = "Μηνιαία"
        Me.gbMonthly.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(424, 65)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 20)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "μήνα/ες"
        '
        'txtMtMonthEvery
        '
        Me.txtMtMonthEvery.Location = New System.Drawing.Point(383, 62)
        Me.txtMtMonthEvery.Name = "txtMtMonthEvery"
        Me.txtMtMonthEvery.Size = New System.Drawing.Size(32, 26)
        Me.txtMtMonthEvery.TabIndex = 10
        Me.txtMtMonthEvery.Text = "1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(334, 65)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 20)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "κάθε"
        '
        'cbMtItem
        '
        Me.cbMtItem.FormattingEnabled = True
        Me.cbMtItem.Items.AddRange(New Object() {"μέρα", "καθημερινή", "Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"})
        Me.cbMtItem.Location = New System.Drawing.Point(207, 62)
        Me.cbMtItem.Name = "cbMtItem"
        Me.cbMtItem.Size = New System.Drawing.Size(121, 28)
        Me.cbMtItem.TabIndex = 8
        '
        'cbMtItemNo
        '
        Me.cbMtItemNo.FormattingEnabled = True
        Me.cbMtItemNo.Items.AddRange(New Object() {"πρώτη", "δεύτερη", "τρίτη", "τέταρτη", "τελευταία"})
        Me.cbMtItemNo.Location = New System.Drawing.Point(80, 62)
        Me.cbMtItemNo.Name = "cbMtItemNo"
        Me.cbMtItemNo.Size = New System.Drawing.Size(121, 28)
        Me.cbMtItemNo.TabIndex = 7
        '
        'rbMtEvery
        '
        Me.rbMtEvery.AutoSize = True
        Me.rbMtEvery.Location = New System.Drawing.Point(14, 63)
        Me.rbMtEvery.Name = "rbMtEvery"
        Me.rbMtEvery.Size = New System.Drawing.Size(63, 24)
        Me.rbMtEvery.TabIndex = 6
        Me.rbMtEvery.Text = "Κάθε"
        Me.rbMtEvery.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(207, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 20)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "μήνα/ες"
        '
        'txtMtMonth
        '
        Me.txtMtMonth.Location = New System.Drawing.Point(169, 24)
        Me.txtMtMonth.Name = "txtMtMonth"
        Me.txtMtMonth.Size = New System.Drawing.Size(32, 26)
        Me.txtMtMonth.TabIndex = 4
        Me.txtMtMonth.Text = "1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(127, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 20)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "κάθε"
        '
        'txtMtDay
        '
        Me.txtMtDay.Location = New System.Drawing.Point(89, 24)
        Me.txtMtDay.Name = "txtMtDay"
        Me.txtMtDay.Size = New System.Drawing.Size(32, 26)
        Me.txtMtDay.TabIndex = 2
        Me.txtMtDay.Text = "1"
        '
        'rbMtDay
        '
        Me.rbMtDay.AutoSize = True
        Me.rbMtDay.Checked = True
        Me.rbMtDay.Location = New System.Drawing.Point(14, 25)
        Me.rbMtDay.Name = "rbMtDay"
        Me.rbMtDay.Size = New System.Drawing.Size(74, 24)
        Me.rbMtDay.TabIndex = 1
        Me.rbMtDay.TabStop = True
        Me.rbMtDay.Text = "Ημέρα"
        Me.rbMtDay.UseVisualStyleBackColor = True
        '
        'gbWeekly
        '
        Me.gbWeekly.Controls.Add(Me.cbWklFri)
        Me.gbWeekly.Controls.Add(Me.cbWklThu)
        Me.gbWeekly.Controls.Add(Me.cbWklWed)
        Me.gbWeekly.Controls.Add(Me.cbWklTue)
        Me.gbWeekly.Controls.Add(Me.cbWklMon)
        Me.gbWeekly.Controls.Add(Me.Label6)
        Me.gbWeekly.Controls.Add(Me.txtWklEvery)
        Me.gbWeekly.Controls.Add(Me.rbWklEvery)
        Me.gbWeekly.Location = New System.Drawing.Point(185, 23)
        Me.gbWeekly.Name = "gbWeekly"
        Me.gbWeekly.Size = New System.Drawing.Size(528, 175)
        Me.gbWeekly.TabIndex = 10
        Me.gbWeekly.TabStop = False
        Me.gbWeekly.Text = "Εβδομαδιαία"
        Me.gbWeekly.Visible = False
        '
        'cbWklFri
        '
        Me.cbWklFri.AutoSize = True
        Me.cbWklFri.Location = New System.Drawing.Point(375, 64)
        Me.cbWklFri.Name = "cbWklFri"
        Me.cbWklFri.Size = New System.Drawing.Size(110, 24)
        Me.cbWklFri.TabIndex = 7
        Me.cbWklFri.Text = "Παρασκευή"
        Me.cbWklFri.UseVisualStyleBackColor = True
        '
        'cbWklThu
        '
        Me.cbWklThu.AutoSize = True
        Me.cbWklThu.Location = New System.Drawing.Point(285, 64)
        Me.cbWklThu.Name = "cbWklThu"
        Me.cbWklThu.Size = New System.Drawing.Size(84, 24)
        Me.cbWklThu.TabIndex = 6
        Me.cbWklThu.Text = "Πέμπτη"
        Me.cbWklThu.UseVisualStyleBackColor = True
        '
        'cbWklWed
        '
        Me.cbWklWed.AutoSize = True
        Me.cbWklWed.Location = New System.Drawing.Point(194, 64)
        Me.cbWklWed.Name = "cbWklWed"
        Me.cbWklWed.Size = New System.Drawing.Size(90, 24)
        Me.cbWklWed.TabIndex = 5
        Me.cbWklWed.Text = "Τετάρτη"
        Me.cbWklWed.UseVisualStyleBackColor = True
        '
        'cbWklTue
        '
        Me.cbWklTue.AutoSize = True
        Me.cbWklTue.Location = New System.Drawing.Point(128, 64)
        Me.cbWklTue.Name = "cbWklTue"
        Me.cbWklTue.Size = New System.Drawing.Size(68, 24)
        Me.cbWklTue.TabIndex = 4
        Me.cbWklTue.Text = "Τρίτη"
        Me.cbWklTue.UseVisualStyleBackColor = True
        '
        'cbWklMon
        '
        Me.cbWklMon.AutoSize = True
        Me.cbWklMon.Location = New System.Drawing.Point(31, 64)
        Me.cbWklMon.Name = "cbWklMon"
        Me.cbWklMon.Size = New System.Drawing.Size(91, 24)
        Me.cbWklMon.TabIndex = 3
        Me.cbWklMon.Text = "Δευτέρα"
        Me.cbWklMon.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(196, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(130, 20)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "εβδομάδα/ες την"
        '
        'txtWklEvery
        '
        Me.txtWklEvery.Location = New System.Drawing.Point(158, 26)
        Me.txtWklEvery.Name = "txtWklEvery"
        Me.txtWklEvery.Size = New System.Drawing.Size(32, 26)
        Me.txtWklEvery.TabIndex = 1
        Me.txtWklEvery.Text = "1"
        '
        'rbWklEvery
        '
        Me.rbWklEvery.AutoSize = True
        Me.rbWklEvery.Checked = True
        Me.rbWklEvery.Location = New System.Drawing.Point(6, 27)
        Me.rbWklEvery.Name = "rbWklEvery"
        Me.rbWklEvery.Size = New System.Drawing.Size(146, 24)
        Me.rbWklEvery.TabIndex = 0
        Me.rbWklEvery.TabStop = True
        Me.rbWklEvery.Text = "Επανάληψη κάθε"
        Me.rbWklEvery.UseVisualStyleBackColor = True
        '
        'gbDaily
        '
        Me.gbDaily.Controls.Add(Me.rbDlEvery)
        Me.gbDaily.Controls.Add(Me.rbDlWeekDays)
        Me.gbDaily.Controls.Add(Me.txtDlEvery)
        Me.gbDaily.Controls.Add(Me.Label1)
        Me.gbDaily.Location = New System.Drawing.Point(168, 29)
        Me.gbDaily.Name = "gbDaily"
        Me.gbDaily.Size = New System.Drawing.Size(528, 175)
        Me.gbDaily.TabIndex = 9
        Me.gbDaily.TabStop = False
        Me.gbDaily.Text = "Ημερήσια"
        Me.gbDaily.Visible = False
        '
        'rbDlEvery
        '
        Me.rbDlEvery.AutoSize = True
        Me.rbDlEvery.Checked = True
        Me.rbDlEvery.Location = New System.Drawing.Point(17, 27)
        Me.rbDlEvery.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbDlEvery.Name = "rbDlEvery"
        Me.rbDlEvery.Size = New System.Drawing.Size(63, 24)
        Me.rbDlEvery.TabIndex = 5
        Me.rbDlEvery.TabStop = True
        Me.rbDlEvery.Text = "Κάθε"
        Me.rbDlEvery.UseVisualStyleBackColor = True
        '
        'rbDlWeekDays
        '
        Me.rbDlWeekDays.AutoSize = True
        Me.rbDlWeekDays.Location = New System.Drawing.Point(17, 63)
        Me.rbDlWeekDays.Name = "rbDlWeekDays"
        Me.rbDlWeekDays.Size = New System.Drawing.Size(301, 24)
        Me.rbDlWeekDays.TabIndex = 8
        Me.rbDlWeekDays.TabStop = True
        Me.rbDlWeekDays.Text = "Καθημμερινά (εκτός Σαββατοκυρίακο)"
        Me.rbDlWeekDays.UseVisualStyleBackColor = True
        '
        'txtDlEvery
        '
        Me.txtDlEvery.Location = New System.Drawing.Point(88, 27)
        Me.txtDlEvery.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDlEvery.Name = "txtDlEvery"
        Me.txtDlEvery.Size = New System.Drawing.Size(32, 26)
        Me.txtDlEvery.TabIndex = 6
        Me.txtDlEvery.Text = "1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(127, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "μέρα/ες"
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(158, 29)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Size = New System.Drawing.Size(3, 175)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'rbMonthly
        '
        Me.rbMonthly.AutoSize = True
        Me.rbMonthly.Location = New System.Drawing.Point(14, 100)
        Me.rbMonthly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbMonthly.Name = "rbMonthly"
        Me.rbMonthly.Size = New System.Drawing.Size(82, 24)
        Me.rbMonthly.TabIndex = 2
        Me.rbMonthly.TabStop = True
        Me.rbMonthly.Text = "Μηνιαία"
        Me.rbMonthly.UseVisualStyleBackColor = True
        Me.rbMonthly.Visible = False
        '
        'rbWeekly
        '
        Me.rbWeekly.AutoSize = True
        Me.rbWeekly.Location = New System.Drawing.Point(14, 65)
        Me.rbWeekly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbWeekly.Name = "rbWeekly"
        Me.rbWeekly.Size = New System.Drawing.Size(118, 24)
        Me.rbWeekly.TabIndex = 1
        Me.rbWeekly.TabStop = True
        Me.rbWeekly.Text = "Εβδομαδιαία"
        Me.rbWeekly.UseVisualStyleBackColor = True
        '
        'rbDaily
        '
        Me.rbDaily.AutoSize = True
        Me.rbDaily.Location = New System.Drawing.Point(14, 29)
        Me.rbDaily.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbDaily.Name = "rbDaily"
        Me.rbDaily.Size = New System.Drawing.Size(96, 24)
        Me.rbDaily.TabIndex = 0
        Me.rbDaily.TabStop = True
        Me.rbDaily.Text = "Ημερήσια"
        Me.rbDaily.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbEndOn)
        Me.GroupBox2.Controls.Add(Me.rbEndAfter)
        Me.GroupBox2.Controls.Add(Me.dtpEndDate)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtEndAfter)
        Me.GroupBox2.Controls.Add(Me.dtpStartDate)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 256)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(703, 159)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Διάρκεια Επανάληψης"
        '
        'rbEndOn
        '
        Me.rbEndOn.AutoSize = True
        Me.rbEndOn.Location = New System.Drawing.Point(363, 71)
        Me.rbEndOn.Name = "rbEndOn"
        Me.rbEndOn.Size = New System.Drawing.Size(110, 24)
        Me.rbEndOn.TabIndex = 8
        Me.rbEndOn.TabStop = True
        Me.rbEndOn.Text = "Τέλος στις:"
        Me.rbEndOn.UseVisualStyleBackColor = True
        '
        'rbEndAfter
        '
        Me.rbEndAfter.AutoSize = True
        Me.rbEndAfter.Checked = True
        Me.rbEndAfter.Location = New System.Drawing.Point(363, 26)
        Me.rbEndAfter.Name = "rbEndAfter"
        Me.rbEndAfter.Size = New System.Drawing.Size(145, 24)
        Me.rbEndAfter.TabIndex = 7
        Me.rbEndAfter.TabStop = True
        Me.rbEndAfter.Text = "Τέλος μετά από:"
        Me.rbEndAfter.UseVisualStyleBackColor = True
        '
        'dtpEndDate
        '
        Me.dtpEndDate.CustomFormat = "ddd dd/MM/yyyy"
        Me.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndDate.Location = New System.Drawing.Point(479, 71)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(154, 26)
        Me.dtpEndDate.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(554, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "επαναλήψεις"
        '
        'txtEndAfter
        '
        Me.txtEndAfter.Location = New System.Drawing.Point(514, 26)
        Me.txtEndAfter.Name = "txtEndAfter"
        Me.txtEndAfter.Size = New System.Drawing.Size(34, 26)
        Me.txtEndAfter.TabIndex = 3
        Me.txtEndAfter.Text = "10"
        '
        'dtpStartDate
        '
        Me.dtpStartDate.CustomFormat = "ddd dd/MM/yyyy"
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartDate.Location = New System.Drawing.Point(65, 27)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(154, 26)
        Me.dtpStartDate.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Αρχή:"
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(116, 458)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(103, 45)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "ΟΚ"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(263, 462)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 41)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Άκυρο"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmActivityRecurrence
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(732, 515)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmActivityRecurrence"
        Me.Text = "Επανάληψη Δραστηριότητας"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbMonthly.ResumeLayout(False)
        Me.gbMonthly.PerformLayout()
        Me.gbWeekly.ResumeLayout(False)
        Me.gbWeekly.PerformLayout()
        Me.gbDaily.ResumeLayout(False)
        Me.gbDaily.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents rbDaily As System.Windows.Forms.RadioButton
    Friend WithEvents gbDaily As System.Windows.Forms.GroupBox
    Friend WithEvents rbDlWeekDays As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDlEvery As System.Windows.Forms.TextBox
    Friend WithEvents rbDlEvery As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtEndAfter As System.Windows.Forms.TextBox
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents rbWklEvery As System.Windows.Forms.RadioButton
    Friend WithEvents gbMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents cbWklFri As System.Windows.Forms.CheckBox
    Friend WithEvents cbWklThu As System.Windows.Forms.CheckBox
    Friend WithEvents cbWklWed As System.Windows.Forms.CheckBox
    Friend WithEvents cbWklTue As System.Windows.Forms.CheckBox
    Friend WithEvents cbWklMon As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtWklEvery As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtMtMonthEvery As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cbMtItem As System.Windows.Forms.ComboBox
    Friend WithEvents cbMtItemNo As System.Windows.Forms.ComboBox
    Friend WithEvents rbMtEvery As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtMtMonth As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMtDay As System.Windows.Forms.TextBox
    Friend WithEvents rbMtDay As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents rbEndOn As System.Windows.Forms.RadioButton
    Friend WithEvents rbEndAfter As System.Windows.Forms.RadioButton
End Class
