<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectTeacher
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectTeacher))
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbSelectTeacher = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtUserPMP = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Period = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimeTableID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Δευτέρα = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Τρίτη = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Τετάρτη = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Πέμπτη = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Παρασκευή = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(410, 344)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(124, 35)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(176, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(273, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Επιλέξτε το όνομα σας απο τη λίστα"
        '
        'cmbSelectTeacher
        '
        Me.cmbSelectTeacher.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbSelectTeacher.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbSelectTeacher.FormattingEnabled = True
        Me.cmbSelectTeacher.Location = New System.Drawing.Point(180, 34)
        Me.cmbSelectTeacher.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbSelectTeacher.Name = "cmbSelectTeacher"
        Me.cmbSelectTeacher.Size = New System.Drawing.Size(354, 28)
        Me.cmbSelectTeacher.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 9)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "ΠΜΠ"
        '
        'txtUserPMP
        '
        Me.txtUserPMP.Location = New System.Drawing.Point(24, 34)
        Me.txtUserPMP.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUserPMP.Name = "txtUserPMP"
        Me.txtUserPMP.Size = New System.Drawing.Size(148, 26)
        Me.txtUserPMP.TabIndex = 5
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(24, 344)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(112, 35)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Άκυρο"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Period, Me.TimeTableID, Me.Δευτέρα, Me.Τρίτη, Me.Τετάρτη, Me.Πέμπτη, Me.Παρασκευή})
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(6, 78)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Size = New System.Drawing.Size(558, 236)
        Me.DataGridView1.TabIndex = 7
        '
        'Period
        '
        Me.Period.HeaderText = ""
        Me.Period.Name = "Period"
        Me.Period.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Period.Width = 15
        '
        'TimeTableID
        '
        Me.TimeTableID.HeaderText = "TimeTableID"
        Me.TimeTableID.Name = "TimeTableID"
        Me.TimeTableID.Visible = False
        '
        'Δευτέρα
        '
        Me.Δευτέρα.HeaderText = "Δευτέρα"
        Me.Δευτέρα.Name = "Δευτέρα"
        Me.Δευτέρα.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Τρίτη
        '
        Me.Τρίτη.HeaderText = "Τρίτη"
        Me.Τρίτη.Name = "Τρίτη"
        '
        'Τετάρτη
        '
        Me.Τετάρτη.HeaderText = "Τετάρτη"
        Me.Τετάρτη.Name = "Τετάρτη"
        '
        'Πέμπτη
        '
        Me.Πέμπτη.HeaderText = "Πέμπτη"
        Me.Πέμπτη.Name = "Πέμπτη"
        '
        'Παρασκευή
        '
        Me.Παρασκευή.HeaderText = "Παρασκευή"
        Me.Παρασκευή.Name = "Παρασκευή"
        '
        'frmSelectTeacher
        '
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(571, 393)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtUserPMP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbSelectTeacher)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdSave)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmSelectTeacher"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Επιλέξτε καθηγητή"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSelectTeacher As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUserPMP As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Period As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimeTableID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Δευτέρα As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Τρίτη As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Τετάρτη As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Πέμπτη As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Παρασκευή As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
