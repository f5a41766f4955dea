<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmYlh
    Inherits System.Windows.Forms.Form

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmYlh))
        Me.dgvTmhmaSyndidaskalia = New System.Windows.Forms.DataGridView()
        Me.dgvYlh = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblNoData = New System.Windows.Forms.Label()
        Me.cmdExport2Excel = New System.Windows.Forms.Button()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.chkEidikiAgogi = New System.Windows.Forms.CheckBox()
        CType(Me.dgvTmhmaSyndidaskalia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvYlh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvTmhmaSyndidaskalia
        '
        Me.dgvTmhmaSyndidaskalia.AllowUserToAddRows = False
        Me.dgvTmhmaSyndidaskalia.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvTmhmaSyndidaskalia.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTmhmaSyndidaskalia.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTmhmaSyndidaskalia.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTmhmaSyndidaskalia.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTmhmaSyndidaskalia.Location = New System.Drawing.Point(18, 69)
        Me.dgvTmhmaSyndidaskalia.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTmhmaSyndidaskalia.Name = "dgvTmhmaSyndidaskalia"
        Me.dgvTmhmaSyndidaskalia.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvTmhmaSyndidaskalia.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTmhmaSyndidaskalia.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTmhmaSyndidaskalia.Size = New System.Drawing.Size(357, 557)
        Me.dgvTmhmaSyndidaskalia.TabIndex = 0
        '
        'dgvYlh
        '
        Me.dgvYlh.AllowUserToAddRows = False
        Me.dgvYlh.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.dgvYlh.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvYlh.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvYlh.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvYlh.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvYlh.Location = New System.Drawing.Point(384, 69)
        Me.dgvYlh.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvYlh.Name = "dgvYlh"
        Me.dgvYlh.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.dgvYlh.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvYlh.Size = New System.Drawing.Size(822, 557)
        Me.dgvYlh.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 44)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Τμήμα/Συνδιδασκαλία"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(380, 44)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Ύλη"
        '
        'lblNoData
        '
        Me.lblNoData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoData.AutoSize = True
        Me.lblNoData.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblNoData.Location = New System.Drawing.Point(497, 328)
        Me.lblNoData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNoData.Name = "lblNoData"
        Me.lblNoData.Size = New System.Drawing.Size(513, 46)
        Me.lblNoData.TabIndex = 4
        Me.lblNoData.Text = "Δεν υπάρχουν δεδομένα..."
        '
        'cmdExport2Excel
        '
        Me.cmdExport2Excel.Location = New System.Drawing.Point(1014, 16)
        Me.cmdExport2Excel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdExport2Excel.Name = "cmdExport2Excel"
        Me.cmdExport2Excel.Size = New System.Drawing.Size(88, 48)
        Me.cmdExport2Excel.TabIndex = 5
        Me.cmdExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.cmdExport2Excel.UseVisualStyleBackColor = True
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(426, 39)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(287, 26)
        Me.dtpFrom.TabIndex = 6
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(719, 39)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(288, 26)
        Me.dtpTo.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(422, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Από:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(715, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Μέχρι:"
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(1107, 16)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(99, 48)
        Me.cmdPrint.TabIndex = 11
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'chkEidikiAgogi
        '
        Me.chkEidikiAgogi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkEidikiAgogi.AutoSize = True
        Me.chkEidikiAgogi.Location = New System.Drawing.Point(18, 634)
        Me.chkEidikiAgogi.Name = "chkEidikiAgogi"
        Me.chkEidikiAgogi.Size = New System.Drawing.Size(400, 24)
        Me.chkEidikiAgogi.TabIndex = 12
        Me.chkEidikiAgogi.Text = "Να εμφανίζονται ΜΟΝΟ τα τμήματα Ειδικής Αγωγής"
        Me.chkEidikiAgogi.UseVisualStyleBackColor = True
        Me.chkEidikiAgogi.Visible = False
        '
        'frmYlh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1236, 670)
        Me.Controls.Add(Me.chkEidikiAgogi)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.cmdExport2Excel)
        Me.Controls.Add(Me.lblNoData)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvYlh)
        Me.Controls.Add(Me.dgvTmhmaSyndidaskalia)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmYlh"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ύλη"
        CType(Me.dgvTmhmaSyndidaskalia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvYlh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvTmhmaSyndidaskalia As DataGridView
    Friend WithEvents dgvYlh As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblNoData As Label
    Friend WithEvents cmdExport2Excel As Button
    Friend WithEvents dtpFrom As DateTimePicker
    Friend WithEvents dtpTo As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdPrint As Button
    Friend WithEvents chkEidikiAgogi As CheckBox
End Class
