<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCovid_Test_Investigate
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dtpExpiryDate = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkPresent = New System.Windows.Forms.CheckBox()
        Me.txtPeriod = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgvResult = New System.Windows.Forms.DataGridView()
        Me.btnExport2Excel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblTotalStudents = New System.Windows.Forms.Label()
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpExpiryDate
        '
        Me.dtpExpiryDate.Location = New System.Drawing.Point(451, 50)
        Me.dtpExpiryDate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dtpExpiryDate.Name = "dtpExpiryDate"
        Me.dtpExpiryDate.Size = New System.Drawing.Size(298, 26)
        Me.dtpExpiryDate.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(42, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(221, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Να εμφανίζονται οι μαθητές..."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(101, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(343, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "των οποίων το safe pass θα είναι ληγμένο τη(ν):"
        '
        'chkPresent
        '
        Me.chkPresent.AutoSize = True
        Me.chkPresent.Location = New System.Drawing.Point(120, 96)
        Me.chkPresent.Name = "chkPresent"
        Me.chkPresent.Size = New System.Drawing.Size(267, 24)
        Me.chkPresent.TabIndex = 3
        Me.chkPresent.Text = "ΚΑΙ είναι παρόντες/παρούσες την"
        Me.chkPresent.UseVisualStyleBackColor = True
        '
        'txtPeriod
        '
        Me.txtPeriod.Enabled = False
        Me.txtPeriod.Location = New System.Drawing.Point(393, 94)
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.Size = New System.Drawing.Size(51, 26)
        Me.txtPeriod.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(450, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "περίοδο."
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = False
        Me.dgvResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResult.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvResult.Location = New System.Drawing.Point(46, 126)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.Size = New System.Drawing.Size(874, 164)
        Me.dgvResult.TabIndex = 6
        '
        'btnExport2Excel
        '
        Me.btnExport2Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport2Excel.Location = New System.Drawing.Point(709, 296)
        Me.btnExport2Excel.Name = "btnExport2Excel"
        Me.btnExport2Excel.Size = New System.Drawing.Size(211, 29)
        Me.btnExport2Excel.TabIndex = 7
        Me.btnExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.btnExport2Excel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(42, 300)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 20)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Σύνολο Μαθητών:"
        '
        'lblTotalStudents
        '
        Me.lblTotalStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalStudents.AutoSize = True
        Me.lblTotalStudents.Location = New System.Drawing.Point(184, 300)
        Me.lblTotalStudents.Name = "lblTotalStudents"
        Me.lblTotalStudents.Size = New System.Drawing.Size(0, 20)
        Me.lblTotalStudents.TabIndex = 9
        '
        'frmCovid_Test_Investigate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(932, 334)
        Me.Controls.Add(Me.lblTotalStudents)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnExport2Excel)
        Me.Controls.Add(Me.dgvResult)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPeriod)
        Me.Controls.Add(Me.chkPresent)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpExpiryDate)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmCovid_Test_Investigate"
        Me.Text = "Έλεγχος Safe Pass"
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dtpExpiryDate As DateTimePicker
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents chkPresent As CheckBox
    Friend WithEvents txtPeriod As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents dgvResult As DataGridView
    Friend WithEvents btnExport2Excel As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents lblTotalStudents As Label
End Class
