<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegistration_Totals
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
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.lblGirls = New System.Windows.Forms.Label()
        Me.lblBoys = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.rbCNoReg = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.rbBNoReg = New System.Windows.Forms.RadioButton()
        Me.rbCReg = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblANoReg = New System.Windows.Forms.Label()
        Me.lblATotal = New System.Windows.Forms.Label()
        Me.lblAGirls = New System.Windows.Forms.Label()
        Me.lblABoys = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblBNoReg = New System.Windows.Forms.Label()
        Me.lblBTotal = New System.Windows.Forms.Label()
        Me.lblBGirls = New System.Windows.Forms.Label()
        Me.lblBBoys = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.rbBReg = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblCNoReg = New System.Windows.Forms.Label()
        Me.lblCTotal = New System.Windows.Forms.Label()
        Me.lblCGirls = New System.Windows.Forms.Label()
        Me.lblCBoys = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.rbANoReg = New System.Windows.Forms.RadioButton()
        Me.rbAReg = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.dgvKatB = New System.Windows.Forms.DataGridView()
        Me.dgvKatA = New System.Windows.Forms.DataGridView()
        Me.dgvKatC = New System.Windows.Forms.DataGridView()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dgvKatB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvKatA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvKatC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(700, 24)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(57, 20)
        Me.lblTotal.TabIndex = 1
        Me.lblTotal.Text = "Label4"
        '
        'lblGirls
        '
        Me.lblGirls.AutoSize = True
        Me.lblGirls.Location = New System.Drawing.Point(437, 24)
        Me.lblGirls.Name = "lblGirls"
        Me.lblGirls.Size = New System.Drawing.Size(57, 20)
        Me.lblGirls.TabIndex = 1
        Me.lblGirls.Text = "Label4"
        '
        'lblBoys
        '
        Me.lblBoys.AutoSize = True
        Me.lblBoys.Location = New System.Drawing.Point(174, 24)
        Me.lblBoys.Name = "lblBoys"
        Me.lblBoys.Size = New System.Drawing.Size(57, 20)
        Me.lblBoys.TabIndex = 1
        Me.lblBoys.Text = "Label4"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(532, 24)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(136, 20)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Σύνολο Μαθητών:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(270, 24)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(141, 20)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Σύνολο Κοριτσιών:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(8, 24)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(127, 20)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "Σύνολο Αγοριών:"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 510)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(956, 20)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "* Οι πληροφορίες που αφορούν τους μαθητές που ΔΕΝ γράφτηκαν είναι ενδεικτικές. Χρ" &
    "ειάζονται διασταύρωση πριν χρησιμοποιηθούν"
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(14, 394)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.Size = New System.Drawing.Size(952, 110)
        Me.dgvStudents.TabIndex = 20
        '
        'rbCNoReg
        '
        Me.rbCNoReg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbCNoReg.AutoSize = True
        Me.rbCNoReg.Location = New System.Drawing.Point(822, 204)
        Me.rbCNoReg.Name = "rbCNoReg"
        Me.rbCNoReg.Size = New System.Drawing.Size(149, 24)
        Me.rbCNoReg.TabIndex = 10
        Me.rbCNoReg.Text = "ΔΕΝ Γράφτηκαν*"
        Me.rbCNoReg.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(822, 204)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(143, 24)
        Me.RadioButton4.TabIndex = 11
        Me.RadioButton4.Text = "ΔΕΝ Γράφτηκαν"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'rbBNoReg
        '
        Me.rbBNoReg.AutoSize = True
        Me.rbBNoReg.Location = New System.Drawing.Point(474, 204)
        Me.rbBNoReg.Name = "rbBNoReg"
        Me.rbBNoReg.Size = New System.Drawing.Size(149, 24)
        Me.rbBNoReg.TabIndex = 12
        Me.rbBNoReg.Text = "ΔΕΝ Γράφτηκαν*"
        Me.rbBNoReg.UseVisualStyleBackColor = True
        '
        'rbCReg
        '
        Me.rbCReg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbCReg.AutoSize = True
        Me.rbCReg.Location = New System.Drawing.Point(710, 204)
        Me.rbCReg.Name = "rbCReg"
        Me.rbCReg.Size = New System.Drawing.Size(106, 24)
        Me.rbCReg.TabIndex = 14
        Me.rbCReg.Text = "Γράφτηκαν"
        Me.rbCReg.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(710, 204)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(106, 24)
        Me.RadioButton3.TabIndex = 13
        Me.RadioButton3.Text = "Γράφτηκαν"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblANoReg)
        Me.GroupBox1.Controls.Add(Me.lblATotal)
        Me.GroupBox1.Controls.Add(Me.lblAGirls)
        Me.GroupBox1.Controls.Add(Me.lblABoys)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 81)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(255, 115)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Α Τάξη"
        '
        'lblANoReg
        '
        Me.lblANoReg.AutoSize = True
        Me.lblANoReg.Location = New System.Drawing.Point(175, 84)
        Me.lblANoReg.Name = "lblANoReg"
        Me.lblANoReg.Size = New System.Drawing.Size(57, 20)
        Me.lblANoReg.TabIndex = 1
        Me.lblANoReg.Text = "Label4"
        '
        'lblATotal
        '
        Me.lblATotal.AutoSize = True
        Me.lblATotal.Location = New System.Drawing.Point(175, 64)
        Me.lblATotal.Name = "lblATotal"
        Me.lblATotal.Size = New System.Drawing.Size(57, 20)
        Me.lblATotal.TabIndex = 1
        Me.lblATotal.Text = "Label4"
        '
        'lblAGirls
        '
        Me.lblAGirls.AutoSize = True
        Me.lblAGirls.Location = New System.Drawing.Point(175, 44)
        Me.lblAGirls.Name = "lblAGirls"
        Me.lblAGirls.Size = New System.Drawing.Size(57, 20)
        Me.lblAGirls.TabIndex = 1
        Me.lblAGirls.Text = "Label4"
        '
        'lblABoys
        '
        Me.lblABoys.AutoSize = True
        Me.lblABoys.Location = New System.Drawing.Point(175, 24)
        Me.lblABoys.Name = "lblABoys"
        Me.lblABoys.Size = New System.Drawing.Size(57, 20)
        Me.lblABoys.TabIndex = 1
        Me.lblABoys.Text = "Label4"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(131, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Σύνολο Α Τάξης:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Σύνολο Κοριτσιών:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 84)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(135, 20)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "ΔΕΝ Γράφτηκαν*:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Σύνολο Αγοριών:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblBNoReg)
        Me.GroupBox2.Controls.Add(Me.lblBTotal)
        Me.GroupBox2.Controls.Add(Me.lblBGirls)
        Me.GroupBox2.Controls.Add(Me.lblBBoys)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(362, 81)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(255, 115)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "B Τάξη"
        '
        'lblBNoReg
        '
        Me.lblBNoReg.AutoSize = True
        Me.lblBNoReg.Location = New System.Drawing.Point(175, 84)
        Me.lblBNoReg.Name = "lblBNoReg"
        Me.lblBNoReg.Size = New System.Drawing.Size(57, 20)
        Me.lblBNoReg.TabIndex = 1
        Me.lblBNoReg.Text = "Label4"
        '
        'lblBTotal
        '
        Me.lblBTotal.AutoSize = True
        Me.lblBTotal.Location = New System.Drawing.Point(175, 64)
        Me.lblBTotal.Name = "lblBTotal"
        Me.lblBTotal.Size = New System.Drawing.Size(57, 20)
        Me.lblBTotal.TabIndex = 1
        Me.lblBTotal.Text = "Label4"
        '
        'lblBGirls
        '
        Me.lblBGirls.AutoSize = True
        Me.lblBGirls.Location = New System.Drawing.Point(175, 44)
        Me.lblBGirls.Name = "lblBGirls"
        Me.lblBGirls.Size = New System.Drawing.Size(57, 20)
        Me.lblBGirls.TabIndex = 1
        Me.lblBGirls.Text = "Label4"
        '
        'lblBBoys
        '
        Me.lblBBoys.AutoSize = True
        Me.lblBBoys.Location = New System.Drawing.Point(175, 24)
        Me.lblBBoys.Name = "lblBBoys"
        Me.lblBBoys.Size = New System.Drawing.Size(57, 20)
        Me.lblBBoys.TabIndex = 1
        Me.lblBBoys.Text = "Label4"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 64)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(131, 20)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Σύνολο Β Τάξης:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 84)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(135, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "ΔΕΝ Γράφτηκαν*:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 44)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(141, 20)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Σύνολο Κοριτσιών:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 24)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(127, 20)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Σύνολο Αγοριών:"
        '
        'rbBReg
        '
        Me.rbBReg.AutoSize = True
        Me.rbBReg.Location = New System.Drawing.Point(362, 204)
        Me.rbBReg.Name = "rbBReg"
        Me.rbBReg.Size = New System.Drawing.Size(106, 24)
        Me.rbBReg.TabIndex = 18
        Me.rbBReg.Text = "Γράφτηκαν"
        Me.rbBReg.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.lblCNoReg)
        Me.GroupBox3.Controls.Add(Me.lblCTotal)
        Me.GroupBox3.Controls.Add(Me.lblCGirls)
        Me.GroupBox3.Controls.Add(Me.lblCBoys)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Location = New System.Drawing.Point(710, 81)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Size = New System.Drawing.Size(255, 115)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Γ Τάξη"
        '
        'lblCNoReg
        '
        Me.lblCNoReg.AutoSize = True
        Me.lblCNoReg.Location = New System.Drawing.Point(175, 84)
        Me.lblCNoReg.Name = "lblCNoReg"
        Me.lblCNoReg.Size = New System.Drawing.Size(57, 20)
        Me.lblCNoReg.TabIndex = 1
        Me.lblCNoReg.Text = "Label4"
        '
        'lblCTotal
        '
        Me.lblCTotal.AutoSize = True
        Me.lblCTotal.Location = New System.Drawing.Point(175, 64)
        Me.lblCTotal.Name = "lblCTotal"
        Me.lblCTotal.Size = New System.Drawing.Size(57, 20)
        Me.lblCTotal.TabIndex = 1
        Me.lblCTotal.Text = "Label4"
        '
        'lblCGirls
        '
        Me.lblCGirls.AutoSize = True
        Me.lblCGirls.Location = New System.Drawing.Point(175, 44)
        Me.lblCGirls.Name = "lblCGirls"
        Me.lblCGirls.Size = New System.Drawing.Size(57, 20)
        Me.lblCGirls.TabIndex = 1
        Me.lblCGirls.Text = "Label4"
        '
        'lblCBoys
        '
        Me.lblCBoys.AutoSize = True
        Me.lblCBoys.Location = New System.Drawing.Point(175, 24)
        Me.lblCBoys.Name = "lblCBoys"
        Me.lblCBoys.Size = New System.Drawing.Size(57, 20)
        Me.lblCBoys.TabIndex = 1
        Me.lblCBoys.Text = "Label4"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 84)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "ΔΕΝ Γράφτηκαν*:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(5, 64)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(130, 20)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Σύνολο Γ Τάξης:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(5, 44)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(141, 20)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Σύνολο Κοριτσιών:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 24)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(127, 20)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Σύνολο Αγοριών:"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(362, 204)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(106, 24)
        Me.RadioButton1.TabIndex = 15
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Γράφτηκαν"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'rbANoReg
        '
        Me.rbANoReg.AutoSize = True
        Me.rbANoReg.Location = New System.Drawing.Point(127, 204)
        Me.rbANoReg.Name = "rbANoReg"
        Me.rbANoReg.Size = New System.Drawing.Size(149, 24)
        Me.rbANoReg.TabIndex = 16
        Me.rbANoReg.Text = "ΔΕΝ Γράφτηκαν*"
        Me.rbANoReg.UseVisualStyleBackColor = True
        '
        'rbAReg
        '
        Me.rbAReg.AutoSize = True
        Me.rbAReg.Location = New System.Drawing.Point(15, 204)
        Me.rbAReg.Name = "rbAReg"
        Me.rbAReg.Size = New System.Drawing.Size(106, 24)
        Me.rbAReg.TabIndex = 17
        Me.rbAReg.Text = "Γράφτηκαν"
        Me.rbAReg.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.lblTotal)
        Me.GroupBox4.Controls.Add(Me.lblGirls)
        Me.GroupBox4.Controls.Add(Me.lblBoys)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 13)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox4.Size = New System.Drawing.Size(950, 58)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Σχολείο"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(474, 204)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(143, 24)
        Me.RadioButton2.TabIndex = 19
        Me.RadioButton2.Text = "ΔΕΝ Γράφτηκαν"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'dgvKatB
        '
        Me.dgvKatB.AllowUserToAddRows = False
        Me.dgvKatB.AllowUserToDeleteRows = False
        Me.dgvKatB.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvKatB.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvKatB.Location = New System.Drawing.Point(362, 237)
        Me.dgvKatB.Name = "dgvKatB"
        Me.dgvKatB.RowHeadersVisible = False
        Me.dgvKatB.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvKatB.Size = New System.Drawing.Size(255, 150)
        Me.dgvKatB.TabIndex = 46
        '
        'dgvKatA
        '
        Me.dgvKatA.AllowUserToAddRows = False
        Me.dgvKatA.AllowUserToDeleteRows = False
        Me.dgvKatA.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvKatA.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvKatA.Location = New System.Drawing.Point(12, 237)
        Me.dgvKatA.Name = "dgvKatA"
        Me.dgvKatA.RowHeadersVisible = False
        Me.dgvKatA.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvKatA.Size = New System.Drawing.Size(255, 150)
        Me.dgvKatA.TabIndex = 47
        '
        'dgvKatC
        '
        Me.dgvKatC.AllowUserToAddRows = False
        Me.dgvKatC.AllowUserToDeleteRows = False
        Me.dgvKatC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvKatC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvKatC.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvKatC.Location = New System.Drawing.Point(710, 237)
        Me.dgvKatC.Name = "dgvKatC"
        Me.dgvKatC.RowHeadersVisible = False
        Me.dgvKatC.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvKatC.Size = New System.Drawing.Size(255, 150)
        Me.dgvKatC.TabIndex = 48
        '
        'frmRegistration_Totals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(982, 543)
        Me.Controls.Add(Me.dgvKatC)
        Me.Controls.Add(Me.dgvKatA)
        Me.Controls.Add(Me.dgvKatB)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.rbCNoReg)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.rbBNoReg)
        Me.Controls.Add(Me.rbCReg)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.rbBReg)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.rbANoReg)
        Me.Controls.Add(Me.rbAReg)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.RadioButton2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmRegistration_Totals"
        Me.Text = "Σύνολα"
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.dgvKatB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvKatA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvKatC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTotal As Label
    Friend WithEvents lblGirls As Label
    Friend WithEvents lblBoys As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents dgvStudents As DataGridView
    Friend WithEvents rbCNoReg As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents rbBNoReg As RadioButton
    Friend WithEvents rbCReg As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents lblANoReg As Label
    Friend WithEvents lblATotal As Label
    Friend WithEvents lblAGirls As Label
    Friend WithEvents lblABoys As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblBNoReg As Label
    Friend WithEvents lblBTotal As Label
    Friend WithEvents lblBGirls As Label
    Friend WithEvents lblBBoys As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents rbBReg As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lblCNoReg As Label
    Friend WithEvents lblCTotal As Label
    Friend WithEvents lblCGirls As Label
    Friend WithEvents lblCBoys As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents rbANoReg As RadioButton
    Friend WithEvents rbAReg As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents dgvKatB As DataGridView
    Friend WithEvents dgvKatA As DataGridView
    Friend WithEvents dgvKatC As DataGridView
End Class
