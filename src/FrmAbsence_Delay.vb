' A maximized Windows Forms screen of five read-only grids laid out left to right, with legend
' labels, an absence button, a delete button and a print menu, plus fields for tally settings and
' data tables. The constructor runs InitializeComponent, which creates every control and suspends
' layout while setting properties and adding controls to Controls. It then ends grid
' initialization and resumes layout in one pass. The punishment controls, the unpunished-only
' checkbox, the link label and the print menu all start hidden.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

    Dim AbsencePerMinutes As Boolean = True
    Dim MinutesPerAbsence As Integer = 45
    Dim DelayPerAbsence As Integer = 3
    ''' <summary>
    ''' Stays Nothing until assigned, as does Absence_Delay_Punishments_, so any read before
    ''' assignment throws.
    ''' </summary>
    Dim Absence_Delay_ As DataTable
    ''' <summary>
    ''' Starts at -1, an index no grid row can have, so it reads as "no subject row selected".
    ''' </summary>
    Dim SelectedSubjectRow As Integer = -1
    Dim PunishDependingOnMinutesCount As Boolean = True
    Dim Absence_Delay_Punishments_ As DataTable
    ''' <summary>
    ''' The date range LoaddgvSubjects counts. The form shows no date range, so it spans every date.
    ''' </summary>
    Dim dtpFrom As New DateTimePicker With {.Value = DateTimePicker.MinimumDateTime}
    ''' <summary>
    ''' Neither picker is added to Controls, so both exist only to hold their Value.
    ''' </summary>
    Dim dtpTo As New DateTimePicker With {.Value = DateTimePicker.MaximumDateTime}

    ''' <summary>
    ''' Every control field below stays Nothing until InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose, not when called from the
            ' finalizer.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.dgvSubjects = New System.Windows.Forms.DataGridView()
        Me.dgvDatesPeriods = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnAddAbsence = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dgvAddedAbsence = New System.Windows.Forms.DataGridView()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdAddPunishment = New System.Windows.Forms.Button()
        Me.cmbPunishmentChoices = New System.Windows.Forms.ComboBox()
        Me.cmdDeletePun = New System.Windows.Forms.Button()
        Me.chkShowOnlyUnPunished = New System.Windows.Forms.CheckBox()
        Me.llblOffence_Assign = New System.Windows.Forms.LinkLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_ClassOverview = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSubjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDatesPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAddedAbsence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvClasses.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Location = New System.Drawing.Point(13, 30)
        Me.dgvClasses.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvClasses.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClasses.Size = New System.Drawing.Size(73, 598)
        Me.dgvClasses.TabIndex = 1
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.dgvStudents.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(94, 30)
        Me.dgvStudents.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.dgvStudents.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(326, 598)
        Me.dgvStudents.TabIndex = 2
        '
        'dgvSubjects
        '
        Me.dgvSubjects.AllowUserToAddRows = False
        Me.dgvSubjects.AllowUserToDeleteRows = False
        Me.dgvSubjects.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Beige
        Me.dgvSubjects.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvSubjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSubjects.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSubjects.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSubjects.Location = New System.Drawing.Point(428, 30)
        Me.dgvSubjects.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvSubjects.Name = "dgvSubjects"
        Me.dgvSubjects.RowHeadersVisible = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Bisque
        Me.dgvSubjects.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvSubjects.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSubjects.Size = New System.Drawing.Size(218, 340)
        Me.dgvSubjects.TabIndex = 2
        '
        'dgvDatesPeriods
        '
        Me.dgvDatesPeriods.AllowUserToAddRows = False
        Me.dgvDatesPeriods.AllowUserToDeleteRows = False
        Me.dgvDatesPeriods.AllowUserToResizeRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Beige
        Me.dgvDatesPeriods.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvDatesPeriods.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDatesPeriods.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDatesPeriods.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvDatesPeriods.Location = New System.Drawing.Point(654, 30)
        Me.dgvDatesPeriods.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvDatesPeriods.Name = "dgvDatesPeriods"
        Me.dgvDatesPeriods.RowHeadersVisible = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.Bisque
        Me.dgvDatesPeriods.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvDatesPeriods.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDatesPeriods.Size = New System.Drawing.Size(374, 340)
        Me.dgvDatesPeriods.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(427, 376)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Σ.Κ.:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(475, 376)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(171, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Συνολικά λεπτά καθυστέρησης ανά μάθημα."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(427, 396)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Σ.Α.:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(475, 396)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(171, 43)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Συνολικά αριθμός απουσιών που αντιστοιχούν στα λεπτά καθυστέρησης."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(426, 479)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(43, 20)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Λ.Α.:"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(475, 479)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(171, 43)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Λεπτά που δεν δικαιολογούν καταχώριση απουσίας."
        '
        'btnAddAbsence
        '
        Me.btnAddAbsence.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddAbsence.Location = New System.Drawing.Point(654, 376)
        Me.btnAddAbsence.Name = "btnAddAbsence"
        Me.btnAddAbsence.Size = New System.Drawing.Size(374, 44)
        Me.btnAddAbsence.TabIndex = 5
        Me.btnAddAbsence.Text = "Καταχώριση Απουσίας"
        Me.btnAddAbsence.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(427, 439)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(42, 20)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Α.Κ.:"
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(475, 439)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(171, 20)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Αριθμός απουσίών που έχουν καταχωρηθεί ήδη"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(427, 459)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 20)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Α.Π.:"
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Location = New System.Drawing.Point(475, 459)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(171, 20)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Απουσίες που πρέπει να καταχωριθούν"
        '
        'dgvAddedAbsence
        '
        Me.dgvAddedAbsence.AllowUserToAddRows = False
        Me.dgvAddedAbsence.AllowUserToDeleteRows = False
        Me.dgvAddedAbsence.AllowUserToResizeRows = False
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Beige
        Me.dgvAddedAbsence.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvAddedAbsence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAddedAbsence.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAddedAbsence.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAddedAbsence.Location = New System.Drawing.Point(654, 429)
        Me.dgvAddedAbsence.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvAddedAbsence.Name = "dgvAddedAbsence"
        Me.dgvAddedAbsence.RowHeadersVisible = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.Bisque
        Me.dgvAddedAbsence.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvAddedAbsence.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAddedAbsence.Size = New System.Drawing.Size(374, 199)
        Me.dgvAddedAbsence.TabIndex = 2
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(654, 637)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(108, 46)
        Me.cmdDelete.TabIndex = 6
        Me.cmdDelete.Text = "Διαγραφή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdAddPunishment
        '
        Me.cmdAddPunishment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddPunishment.Location = New System.Drawing.Point(890, 655)
        Me.cmdAddPunishment.Name = "cmdAddPunishment"
        Me.cmdAddPunishment.Size = New System.Drawing.Size(138, 28)
        Me.cmdAddPunishment.TabIndex = 7
        Me.cmdAddPunishment.Text = "Επιβολή Π.Μ."
        Me.cmdAddPunishment.UseVisualStyleBackColor = True
        Me.cmdAddPunishment.Visible = False
        '
        'cmbPunishmentChoices
        '
        Me.cmbPunishmentChoices.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPunishmentChoices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPunishmentChoices.FormattingEnabled = True
        Me.cmbPunishmentChoices.Items.AddRange(New Object() {"Παρατήρηση", "1 Μέρα Αποβολή", "Άλλο"})
        Me.cmbPunishmentChoices.Location = New System.Drawing.Point(604, 655)
        Me.cmbPunishmentChoices.Name = "cmbPunishmentChoices"
        Me.cmbPunishmentChoices.Size = New System.Drawing.Size(189, 28)
        Me.cmbPunishmentChoices.TabIndex = 8
        Me.cmbPunishmentChoices.Visible = False
        '
        'cmdDeletePun
        '
        Me.cmdDeletePun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeletePun.Location = New System.Drawing.Point(799, 655)
        Me.cmdDeletePun.Name = "cmdDeletePun"
        Me.cmdDeletePun.Size = New System.Drawing.Size(85, 28)
        Me.cmdDeletePun.TabIndex = 9
        Me.cmdDeletePun.Text = "Διαγραφή"
        Me.cmdDeletePun.UseVisualStyleBackColor = True
        Me.cmdDeletePun.Visible = False
        '
        'chkShowOnlyUnPunished
        '
        Me.chkShowOnlyUnPunished.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowOnlyUnPunished.AutoSize = True
        Me.chkShowOnlyUnPunished.Location = New System.Drawing.Point(13, 659)
        Me.chkShowOnlyUnPunished.Name = "chkShowOnlyUnPunished"
        Me.chkShowOnlyUnPunished.Size = New System.Drawing.Size(490, 24)
        Me.chkShowOnlyUnPunished.TabIndex = 10
        Me.chkShowOnlyUnPunished.Text = "Να εμφανίζονται μόνο οι καθυστερήσεις που δεν έχουν τιμωρηθεί"
        Me.chkShowOnlyUnPunished.UseVisualStyleBackColor = True
        Me.chkShowOnlyUnPunished.Visible = False
        '
        'llblOffence_Assign
        '
        Me.llblOffence_Assign.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblOffence_Assign.AutoSize = True
        Me.llblOffence_Assign.Location = New System.Drawing.Point(902, 632)
        Me.llblOffence_Assign.Name = "llblOffence_Assign"
        Me.llblOffence_Assign.Size = New System.Drawing.Size(112, 20)
        Me.llblOffence_Assign.TabIndex = 23
        Me.llblOffence_Assign.TabStop = True
        Me.llblOffence_Assign.Text = "Ανάθεση Π.Μ.:"
        Me.llblOffence_Assign.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1041, 24)
        Me.MenuStrip1.TabIndex = 25
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuPrint
        '
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint_ClassOverview})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(77, 20)
        Me.mnuPrint.Text = "Εκτύπωση"
        Me.mnuPrint.Visible = False
        '
        'mnuPrint_ClassOverview
        '
        Me.mnuPrint_ClassOverview.Name = "mnuPrint_ClassOverview"
        Me.mnuPrint_ClassOverview.Size = New System.Drawing.Size(288, 22)
        Me.mnuPrint_ClassOverview.Text = "Συγκεντρωτικής Κατάστασης Τμήματος"
        '
        'FrmAbsence_Delay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1041, 695)
        Me.Controls.Add(Me.llblOffence_Assign)
        Me.Controls.Add(Me.chkShowOnlyUnPunished)
        Me.Controls.Add(Me.cmdDeletePun)
        Me.Controls.Add(Me.cmbPunishmentChoices)
        Me.Controls.Add(Me.cmdAddPunishment)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.btnAddAbsence)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvAddedAbsence)
        Me.Controls.Add(Me.dgvDatesPeriods)
        Me.Controls.Add(Me.dgvSubjects)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.dgvClasses)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "FrmAbsence_Delay"
        Me.Text = "Διαχείριση Καθυστερήσεων"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSubjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDatesPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAddedAbsence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls. Assigning a new instance moves those
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents dgvClasses As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Every grid here edits only programmatically and bars adding, deleting and resizing rows, so
    ''' rows change only through code.
    ''' </summary>
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The only grid anchored both left and right, so it alone widens with the form.
    ''' </summary>
    Friend WithEvents dgvSubjects As System.Windows.Forms.DataGridView
    Friend WithEvents dgvDatesPeriods As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnAddAbsence As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    ''' <summary>
    ''' The only grid anchored top and bottom, so it alone grows taller with the form. cmdDelete is
    ''' anchored bottom-right so it stays below it.
    ''' </summary>
    Friend WithEvents dgvAddedAbsence As System.Windows.Forms.DataGridView
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdAddPunishment As System.Windows.Forms.Button
    ''' <summary>
    ''' Items are fixed and DropDownList blocks typed text, so SelectedIndex is 0 to 2, or -1 when
    ''' nothing is chosen.
    ''' </summary>
    Friend WithEvents cmbPunishmentChoices As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDeletePun As System.Windows.Forms.Button
    Friend WithEvents chkShowOnlyUnPunished As System.Windows.Forms.CheckBox
    Friend WithEvents llblOffence_Assign As System.Windows.Forms.LinkLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' Starting hidden also puts its only child item, mnuPrint_ClassOverview, out of reach until it
    ''' is shown.
    ''' </summary>
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_ClassOverview As System.Windows.Forms.ToolStripMenuItem
End Class
