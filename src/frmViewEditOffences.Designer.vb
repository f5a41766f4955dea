<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmViewEditOffences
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
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabOff = New System.Windows.Forms.TabControl()
        Me.MyOff = New System.Windows.Forms.TabPage()
        Me.dgvMyOffences = New System.Windows.Forms.DataGridView()
        Me.MyClassOff = New System.Windows.Forms.TabPage()
        Me.dgvOtherOffences = New System.Windows.Forms.DataGridView()
        Me.AllOff = New System.Windows.Forms.TabPage()
        Me.dgvAllOffences = New System.Windows.Forms.DataGridView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.txtSearchAM = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbTeacherBD = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cbClassBD = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cbStudent = New System.Windows.Forms.ComboBox()
        Me.TabOff.SuspendLayout()
        Me.MyOff.SuspendLayout()
        CType(Me.dgvMyOffences, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyClassOff.SuspendLayout()
        CType(Me.dgvOtherOffences, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AllOff.SuspendLayout()
        CType(Me.dgvAllOffences, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(18, 571)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(129, 36)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 467)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(370, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Πατήστε διπλό κλικ στην καταγγελία για να ανοίξει"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(418, 467)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 20)
        Me.Label2.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(464, 467)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(325, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Η καταγγελία είναι προσωρινά αποθηκευμένη"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.Color.Orange
        Me.Label4.Location = New System.Drawing.Point(418, 491)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 20)
        Me.Label4.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(464, 491)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(507, 45)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Η καταγγελία έχει υποβληθεί και προβληθεί στους εμπλεκόμενους Β.Δ. Εκκρεμεί ποινή."
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.Color.Green
        Me.Label6.Location = New System.Drawing.Point(418, 539)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 20)
        Me.Label6.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(464, 539)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(385, 20)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Η καταγγελία έχει υποβληθεί και έχει επιβληθεί ποινή"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.BackColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(418, 562)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 20)
        Me.Label8.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Location = New System.Drawing.Point(464, 562)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(507, 45)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Η καταγγελία έχει υποβληθεί αλλά δεν την έχουν δει όλοι οι εμπλεκόμενοι Β.Δ."
        '
        'TabOff
        '
        Me.TabOff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabOff.Controls.Add(Me.MyOff)
        Me.TabOff.Controls.Add(Me.MyClassOff)
        Me.TabOff.Controls.Add(Me.AllOff)
        Me.TabOff.Location = New System.Drawing.Point(18, 72)
        Me.TabOff.Name = "TabOff"
        Me.TabOff.SelectedIndex = 0
        Me.TabOff.Size = New System.Drawing.Size(962, 381)
        Me.TabOff.TabIndex = 6
        '
        'MyOff
        '
        Me.MyOff.Controls.Add(Me.dgvMyOffences)
        Me.MyOff.Location = New System.Drawing.Point(4, 29)
        Me.MyOff.Name = "MyOff"
        Me.MyOff.Padding = New System.Windows.Forms.Padding(3)
        Me.MyOff.Size = New System.Drawing.Size(954, 348)
        Me.MyOff.TabIndex = 0
        Me.MyOff.Text = "Οι δικές μου καταγγελίες"
        Me.MyOff.UseVisualStyleBackColor = True
        '
        'dgvMyOffences
        '
        Me.dgvMyOffences.AllowUserToAddRows = False
        Me.dgvMyOffences.AllowUserToDeleteRows = False
        Me.dgvMyOffences.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMyOffences.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMyOffences.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMyOffences.Location = New System.Drawing.Point(3, 3)
        Me.dgvMyOffences.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvMyOffences.Name = "dgvMyOffences"
        Me.dgvMyOffences.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMyOffences.Size = New System.Drawing.Size(948, 342)
        Me.dgvMyOffences.TabIndex = 1
        '
        'MyClassOff
        '
        Me.MyClassOff.Controls.Add(Me.dgvOtherOffences)
        Me.MyClassOff.Location = New System.Drawing.Point(4, 29)
        Me.MyClassOff.Name = "MyClassOff"
        Me.MyClassOff.Padding = New System.Windows.Forms.Padding(3)
        Me.MyClassOff.Size = New System.Drawing.Size(954, 348)
        Me.MyClassOff.TabIndex = 1
        Me.MyClassOff.Text = "Καταγγελίες Τμήματος"
        Me.MyClassOff.UseVisualStyleBackColor = True
        '
        'dgvOtherOffences
        '
        Me.dgvOtherOffences.AllowUserToAddRows = False
        Me.dgvOtherOffences.AllowUserToDeleteRows = False
        Me.dgvOtherOffences.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOtherOffences.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOtherOffences.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOtherOffences.Location = New System.Drawing.Point(3, 3)
        Me.dgvOtherOffences.Name = "dgvOtherOffences"
        Me.dgvOtherOffences.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOtherOffences.Size = New System.Drawing.Size(948, 342)
        Me.dgvOtherOffences.TabIndex = 1
        '
        'AllOff
        '
        Me.AllOff.Controls.Add(Me.dgvAllOffences)
        Me.AllOff.Location = New System.Drawing.Point(4, 29)
        Me.AllOff.Name = "AllOff"
        Me.AllOff.Padding = New System.Windows.Forms.Padding(3)
        Me.AllOff.Size = New System.Drawing.Size(954, 348)
        Me.AllOff.TabIndex = 2
        Me.AllOff.Text = "Εμφάνιση όλων των καταγγελιών"
        Me.AllOff.UseVisualStyleBackColor = True
        '
        'dgvAllOffences
        '
        Me.dgvAllOffences.AllowUserToAddRows = False
        Me.dgvAllOffences.AllowUserToDeleteRows = False
        Me.dgvAllOffences.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAllOffences.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAllOffences.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvAllOffences.Location = New System.Drawing.Point(3, 3)
        Me.dgvAllOffences.Name = "dgvAllOffences"
        Me.dgvAllOffences.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAllOffences.Size = New System.Drawing.Size(948, 342)
        Me.dgvAllOffences.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(94, 20)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "Αναζήτηση:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(327, 6)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(177, 26)
        Me.txtSearch.TabIndex = 8
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(153, 571)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(119, 36)
        Me.btnPrint.TabIndex = 9
        Me.btnPrint.Text = "Εκτύπωση"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'txtSearchAM
        '
        Me.txtSearchAM.Location = New System.Drawing.Point(172, 6)
        Me.txtSearchAM.Name = "txtSearchAM"
        Me.txtSearchAM.Size = New System.Drawing.Size(100, 26)
        Me.txtSearchAM.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(129, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 20)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "ΑΜ:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(278, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(43, 20)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "ή/και"
        '
        'cbTeacherBD
        '
        Me.cbTeacherBD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTeacherBD.FormattingEnabled = True
        Me.cbTeacherBD.Location = New System.Drawing.Point(172, 38)
        Me.cbTeacherBD.Name = "cbTeacherBD"
        Me.cbTeacherBD.Size = New System.Drawing.Size(332, 28)
        Me.cbTeacherBD.TabIndex = 13
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(47, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(123, 20)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "Διοικητικός ΒΔ:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(524, 41)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 20)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "Τμήμα:"
        '
        'cbClassBD
        '
        Me.cbClassBD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClassBD.FormattingEnabled = True
        Me.cbClassBD.Location = New System.Drawing.Point(588, 38)
        Me.cbClassBD.Name = "cbClassBD"
        Me.cbClassBD.Size = New System.Drawing.Size(121, 28)
        Me.cbClassBD.TabIndex = 16
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(715, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 20)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "Μαθητής:"
        '
        'cbStudent
        '
        Me.cbStudent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbStudent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStudent.FormattingEnabled = True
        Me.cbStudent.Location = New System.Drawing.Point(801, 38)
        Me.cbStudent.Name = "cbStudent"
        Me.cbStudent.Size = New System.Drawing.Size(170, 28)
        Me.cbStudent.TabIndex = 18
        '
        'frmViewEditOffences
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(992, 619)
        Me.Controls.Add(Me.cbStudent)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.cbClassBD)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cbTeacherBD)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtSearchAM)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TabOff)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmViewEditOffences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Προβολή Επεξεργασία Παραπτωμάτων"
        Me.TabOff.ResumeLayout(False)
        Me.MyOff.ResumeLayout(False)
        CType(Me.dgvMyOffences, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyClassOff.ResumeLayout(False)
        CType(Me.dgvOtherOffences, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AllOff.ResumeLayout(False)
        CType(Me.dgvAllOffences, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents TabOff As TabControl
    Friend WithEvents MyOff As TabPage
    Friend WithEvents dgvMyOffences As DataGridView
    Friend WithEvents MyClassOff As TabPage
    Friend WithEvents dgvOtherOffences As DataGridView
    Friend WithEvents AllOff As TabPage
    Friend WithEvents dgvAllOffences As DataGridView
    Friend WithEvents Label10 As Label
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents btnPrint As Button
    Friend WithEvents txtSearchAM As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents cbTeacherBD As ComboBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents cbClassBD As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents cbStudent As ComboBox
End Class
