' Declares the controls of the activities form and, in InitializeComponent, creates them, sets
' their layout, text and anchoring, and adds them to the form and its two group boxes. Layout
' stays suspended during setup and resumes at the end, so controls are arranged once rather than
' after each change. The form opens maximized, with the grid anchored on all four sides so it
' stretches with the window.
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Defaults to False until code assigns it.
    ''' </summary>
    Private allowEdit As Boolean
    '--For printing activity students
    Public ListOfActivitiesToPrint() As Integer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing unless something assigns it, so this check avoids a null
            ' dereference. Finally still runs the base Dispose if this throws.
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
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdAddActivity = New System.Windows.Forms.Button()
        Me.dgvActivities = New System.Windows.Forms.DataGridView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDate = New System.Windows.Forms.CheckBox()
        Me.cbTeacher = New System.Windows.Forms.ComboBox()
        Me.cbPastActivities = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.cbPeriod = New System.Windows.Forms.ComboBox()
        Me.lblFilterText = New System.Windows.Forms.Label()
        Me.lblRemoveFilter = New System.Windows.Forms.Label()
        Me.cmdDeleteActivity = New System.Windows.Forms.Button()
        Me.cmdCopyActivity = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtSelectedActivity = New System.Windows.Forms.TextBox()
        Me.cmdEditActivity = New System.Windows.Forms.Button()
        Me.cmdPrintStudentList = New System.Windows.Forms.Button()
        Me.cmdDDK = New System.Windows.Forms.Button()
        Me.cmdAbsence = New System.Windows.Forms.Button()
        Me.cmdPrintEntypoDrasis = New System.Windows.Forms.Button()
        Me.cbStudent = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.dgvActivities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAddActivity
        '
        Me.cmdAddActivity.Location = New System.Drawing.Point(13, 14)
        Me.cmdAddActivity.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdAddActivity.Name = "cmdAddActivity"
        Me.cmdAddActivity.Size = New System.Drawing.Size(227, 52)
        Me.cmdAddActivity.TabIndex = 0
        Me.cmdAddActivity.Text = "Προσθήκη Δραστηριότητας"
        Me.cmdAddActivity.UseVisualStyleBackColor = True
        '
        'dgvActivities
        '
        Me.dgvActivities.AllowUserToAddRows = False
        Me.dgvActivities.AllowUserToDeleteRows = False
        Me.dgvActivities.AllowUserToResizeColumns = False
        Me.dgvActivities.AllowUserToResizeRows = False
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.Beige
        Me.dgvActivities.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvActivities.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvActivities.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvActivities.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvActivities.Location = New System.Drawing.Point(12, 193)
        Me.dgvActivities.Name = "dgvActivities"
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.Bisque
        Me.dgvActivities.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvActivities.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvActivities.Size = New System.Drawing.Size(1014, 133)
        Me.dgvActivities.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cbStudent)
        Me.GroupBox1.Controls.Add(Me.chkDate)
        Me.GroupBox1.Controls.Add(Me.cbTeacher)
        Me.GroupBox1.Controls.Add(Me.cbPastActivities)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.dtpDate)
        Me.GroupBox1.Controls.Add(Me.cbPeriod)
        Me.GroupBox1.Location = New System.Drawing.Point(280, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(746, 141)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Αναζήτηση Δραστηριότητας"
        '
        'chkDate
        '
        Me.chkDate.AutoSize = True
        Me.chkDate.Location = New System.Drawing.Point(10, 28)
        Me.chkDate.Name = "chkDate"
        Me.chkDate.Size = New System.Drawing.Size(117, 24)
        Me.chkDate.TabIndex = 6
        Me.chkDate.Text = "Ημερομηνία:"
        Me.chkDate.UseVisualStyleBackColor = True
        '
        'cbTeacher
        '
        Me.cbTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTeacher.FormattingEnabled = True
        Me.cbTeacher.Location = New System.Drawing.Point(134, 62)
        Me.cbTeacher.Name = "cbTeacher"
        Me.cbTeacher.Size = New System.Drawing.Size(285, 28)
        Me.cbTeacher.TabIndex = 5
        '
        'cbPastActivities
        '
        Me.cbPastActivities.AutoSize = True
        Me.cbPastActivities.Location = New System.Drawing.Point(434, 64)
        Me.cbPastActivities.Name = "cbPastActivities"
        Me.cbPastActivities.Size = New System.Drawing.Size(240, 24)
        Me.cbPastActivities.TabIndex = 9
        Me.cbPastActivities.Text = "Περασμένες δραστηριότητες"
        Me.cbPastActivities.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Καθηγητής:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(430, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Περίοδος:"
        '
        'dtpDate
        '
        Me.dtpDate.Enabled = False
        Me.dtpDate.Location = New System.Drawing.Point(134, 25)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(285, 26)
        Me.dtpDate.TabIndex = 1
        '
        'cbPeriod
        '
        Me.cbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPeriod.FormattingEnabled = True
        Me.cbPeriod.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7"})
        Me.cbPeriod.Location = New System.Drawing.Point(518, 23)
        Me.cbPeriod.Name = "cbPeriod"
        Me.cbPeriod.Size = New System.Drawing.Size(187, 28)
        Me.cbPeriod.TabIndex = 0
        '
        'lblFilterText
        '
        Me.lblFilterText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFilterText.AutoSize = True
        Me.lblFilterText.Location = New System.Drawing.Point(307, 158)
        Me.lblFilterText.Name = "lblFilterText"
        Me.lblFilterText.Size = New System.Drawing.Size(285, 20)
        Me.lblFilterText.TabIndex = 3
        Me.lblFilterText.Text = "Εμφανίζονται όλες οι δραστηριότητες"
        '
        'lblRemoveFilter
        '
        Me.lblRemoveFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRemoveFilter.AutoSize = True
        Me.lblRemoveFilter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRemoveFilter.Location = New System.Drawing.Point(281, 158)
        Me.lblRemoveFilter.Name = "lblRemoveFilter"
        Me.lblRemoveFilter.Size = New System.Drawing.Size(20, 20)
        Me.lblRemoveFilter.TabIndex = 4
        Me.lblRemoveFilter.Text = "X"
        '
        'cmdDeleteActivity
        '
        Me.cmdDeleteActivity.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdDeleteActivity.Enabled = False
        Me.cmdDeleteActivity.Location = New System.Drawing.Point(385, 332)
        Me.cmdDeleteActivity.Name = "cmdDeleteActivity"
        Me.cmdDeleteActivity.Size = New System.Drawing.Size(179, 57)
        Me.cmdDeleteActivity.TabIndex = 5
        Me.cmdDeleteActivity.Text = "Διαγραφή δραστηριότητας"
        Me.cmdDeleteActivity.UseVisualStyleBackColor = True
        '
        'cmdCopyActivity
        '
        Me.cmdCopyActivity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCopyActivity.Enabled = False
        Me.cmdCopyActivity.Location = New System.Drawing.Point(13, 332)
        Me.cmdCopyActivity.Name = "cmdCopyActivity"
        Me.cmdCopyActivity.Size = New System.Drawing.Size(166, 57)
        Me.cmdCopyActivity.TabIndex = 6
        Me.cmdCopyActivity.Text = "Αντιγραφή δραστηριότητας"
        Me.cmdCopyActivity.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtSelectedActivity)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 395)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(1013, 196)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Επιλεγμένη Δραστηριότητα"
        '
        'txtSelectedActivity
        '
        Me.txtSelectedActivity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSelectedActivity.Location = New System.Drawing.Point(6, 25)
        Me.txtSelectedActivity.Multiline = True
        Me.txtSelectedActivity.Name = "txtSelectedActivity"
        Me.txtSelectedActivity.ReadOnly = True
        Me.txtSelectedActivity.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSelectedActivity.Size = New System.Drawing.Size(1001, 177)
        Me.txtSelectedActivity.TabIndex = 0
        '
        'cmdEditActivity
        '
        Me.cmdEditActivity.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdEditActivity.Enabled = False
        Me.cmdEditActivity.Location = New System.Drawing.Point(185, 332)
        Me.cmdEditActivity.Name = "cmdEditActivity"
        Me.cmdEditActivity.Size = New System.Drawing.Size(194, 57)
        Me.cmdEditActivity.TabIndex = 8
        Me.cmdEditActivity.Text = "Επεξεργασία δραστηριότητας"
        Me.cmdEditActivity.UseVisualStyleBackColor = True
        '
        'cmdPrintStudentList
        '
        Me.cmdPrintStudentList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrintStudentList.Enabled = False
        Me.cmdPrintStudentList.Location = New System.Drawing.Point(780, 332)
        Me.cmdPrintStudentList.Name = "cmdPrintStudentList"
        Me.cmdPrintStudentList.Size = New System.Drawing.Size(240, 57)
        Me.cmdPrintStudentList.TabIndex = 10
        Me.cmdPrintStudentList.Text = "Εκτύπωση μαθητών δραστηριότητας"
        Me.cmdPrintStudentList.UseVisualStyleBackColor = True
        '
        'cmdDDK
        '
        Me.cmdDDK.Location = New System.Drawing.Point(13, 70)
        Me.cmdDDK.Name = "cmdDDK"
        Me.cmdDDK.Size = New System.Drawing.Size(227, 29)
        Me.cmdDDK.TabIndex = 11
        Me.cmdDDK.Text = "ΔΔΚ"
        Me.cmdDDK.UseVisualStyleBackColor = True
        Me.cmdDDK.Visible = False
        '
        'cmdAbsence
        '
        Me.cmdAbsence.Location = New System.Drawing.Point(13, 105)
        Me.cmdAbsence.Name = "cmdAbsence"
        Me.cmdAbsence.Size = New System.Drawing.Size(228, 29)
        Me.cmdAbsence.TabIndex = 12
        Me.cmdAbsence.Text = "Απουσίες Δραστηριότητας"
        Me.cmdAbsence.UseVisualStyleBackColor = True
        '
        'cmdPrintEntypoDrasis
        '
        Me.cmdPrintEntypoDrasis.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdPrintEntypoDrasis.Location = New System.Drawing.Point(571, 333)
        Me.cmdPrintEntypoDrasis.Name = "cmdPrintEntypoDrasis"
        Me.cmdPrintEntypoDrasis.Size = New System.Drawing.Size(203, 56)
        Me.cmdPrintEntypoDrasis.TabIndex = 13
        Me.cmdPrintEntypoDrasis.Text = "Εκτύπωση Έντυπο Καταγραφής Δράσης"
        Me.cmdPrintEntypoDrasis.UseVisualStyleBackColor = True
        '
        'cbStudent
        '
        Me.cbStudent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStudent.FormattingEnabled = True
        Me.cbStudent.Location = New System.Drawing.Point(134, 96)
        Me.cbStudent.Name = "cbStudent"
        Me.cbStudent.Size = New System.Drawing.Size(285, 28)
        Me.cbStudent.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Μαθητής:"
        '
        'FrmActivities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1038, 603)
        Me.Controls.Add(Me.cmdPrintEntypoDrasis)
        Me.Controls.Add(Me.cmdAbsence)
        Me.Controls.Add(Me.cmdDDK)
        Me.Controls.Add(Me.cmdPrintStudentList)
        Me.Controls.Add(Me.cmdEditActivity)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCopyActivity)
        Me.Controls.Add(Me.cmdDeleteActivity)
        Me.Controls.Add(Me.lblRemoveFilter)
        Me.Controls.Add(Me.lblFilterText)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.dgvActivities)
        Me.Controls.Add(Me.cmdAddActivity)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmActivities"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Δραστηριότητες"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvActivities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Enabled from the start, unlike the copy, edit, delete and print-student-list buttons.
    ''' </summary>
    Friend WithEvents cmdAddActivity As System.Windows.Forms.Button
    ''' <summary>
    ''' Cells change only from code (EditProgrammatically), and clicking selects the whole row.
    ''' </summary>
    Friend WithEvents dgvActivities As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts disabled, and nothing here enables it.
    ''' </summary>
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Items are the strings "1" to "7", and DropDownList allows no typed text, so the selection is
    ''' always one of these strings or nothing.
    ''' </summary>
    Friend WithEvents cbPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents lblFilterText As System.Windows.Forms.Label
    ''' <summary>
    ''' Shows an X with a hand cursor so it reads as clickable, placed just left of lblFilterText.
    ''' </summary>
    Friend WithEvents lblRemoveFilter As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts disabled, as do copy, edit and print-student-list, until their Enabled is set.
    ''' </summary>
    Friend WithEvents cmdDeleteActivity As System.Windows.Forms.Button
    Friend WithEvents cmdCopyActivity As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSelectedActivity As System.Windows.Forms.TextBox
    Friend WithEvents cmdEditActivity As Button
    ''' <summary>
    ''' A CheckBox, despite the cb prefix it shares with the combo boxes.
    ''' </summary>
    Friend WithEvents cbPastActivities As CheckBox
    Friend WithEvents cmdPrintStudentList As Button
    ''' <summary>
    ''' Hidden from start.
    ''' </summary>
    Friend WithEvents cmdDDK As Button
    ''' <summary>
    ''' A DropDownList with no design-time items, like cbStudent, so its list is empty until code
    ''' fills it.
    ''' </summary>
    Friend WithEvents cbTeacher As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents chkDate As CheckBox
    Friend WithEvents cmdAbsence As Button
    Friend WithEvents cmdPrintEntypoDrasis As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents cbStudent As ComboBox
End Class
