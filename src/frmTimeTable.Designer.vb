<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTimeTable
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimeTable))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Period = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimeTableID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Δευτέρα = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Τρίτη = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Τετάρτη = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Πέμπτη = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Παρασκευή = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTeacher = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Beige
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Period, Me.TimeTableID, Me.Δευτέρα, Me.Τρίτη, Me.Τετάρτη, Me.Πέμπτη, Me.Παρασκευή})
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(18, 52)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(887, 485)
        Me.DataGridView1.TabIndex = 0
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Καθηγητής:"
        '
        'lblTeacher
        '
        Me.lblTeacher.AutoSize = True
        Me.lblTeacher.Location = New System.Drawing.Point(124, 14)
        Me.lblTeacher.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTeacher.Name = "lblTeacher"
        Me.lblTeacher.Size = New System.Drawing.Size(0, 20)
        Me.lblTeacher.TabIndex = 5
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(669, 545)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(115, 36)
        Me.cmdPrint.TabIndex = 6
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(790, 545)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(115, 36)
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Text = "Άκυρο"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'frmTimeTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(921, 593)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.lblTeacher)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmTimeTable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Πρόγραμμα"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Period As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimeTableID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Δευτέρα As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Τρίτη As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Τετάρτη As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Πέμπτη As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Παρασκευή As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTeacher As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As Button
    Friend WithEvents cmdClose As Button
End Class
