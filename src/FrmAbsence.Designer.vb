Partial Class FrmAbsence
    Inherits System.Windows.Forms.Form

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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAbsence))
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.DataGridView4 = New System.Windows.Forms.DataGridView()
        Me.DataGridView5 = New System.Windows.Forms.DataGridView()
        Me.DataGridView6 = New System.Windows.Forms.DataGridView()
        Me.DataGridView7 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label8Ylh = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DataGridView8 = New System.Windows.Forms.DataGridView()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.LinkLabel11 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel22 = New System.Windows.Forms.LinkLabel()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.LinkLabel33 = New System.Windows.Forms.LinkLabel()
        Me.TextBox33 = New System.Windows.Forms.TextBox()
        Me.LinkLabel44 = New System.Windows.Forms.LinkLabel()
        Me.TextBox44 = New System.Windows.Forms.TextBox()
        Me.LinkLabel55 = New System.Windows.Forms.LinkLabel()
        Me.TextBox55 = New System.Windows.Forms.TextBox()
        Me.LinkLabel66 = New System.Windows.Forms.LinkLabel()
        Me.TextBox66 = New System.Windows.Forms.TextBox()
        Me.LinkLabel77 = New System.Windows.Forms.LinkLabel()
        Me.TextBox77 = New System.Windows.Forms.TextBox()
        Me.LinkLabel88 = New System.Windows.Forms.LinkLabel()
        Me.TextBox88 = New System.Windows.Forms.TextBox()
        Me.pbInstruction = New System.Windows.Forms.PictureBox()
        Me.lblInstruction = New System.Windows.Forms.Label()
        Me.LinkLabel111 = New System.Windows.Forms.LinkLabel()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbInstruction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(650, 13)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker1.TabIndex = 3
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(48, 55)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Size = New System.Drawing.Size(900, 200)
        Me.DataGridView1.TabIndex = 1
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.DataGridView2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(48, 265)
        Me.DataGridView2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView2.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridView2.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView2.TabIndex = 4
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Beige
        Me.DataGridView3.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Location = New System.Drawing.Point(48, 326)
        Me.DataGridView3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.RowHeadersVisible = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView3.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView3.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView3.TabIndex = 5
        '
        'DataGridView4
        '
        Me.DataGridView4.AllowUserToAddRows = False
        Me.DataGridView4.AllowUserToResizeRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Beige
        Me.DataGridView4.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridView4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView4.Location = New System.Drawing.Point(48, 386)
        Me.DataGridView4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView4.Name = "DataGridView4"
        Me.DataGridView4.RowHeadersVisible = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView4.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DataGridView4.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView4.TabIndex = 7
        '
        'DataGridView5
        '
        Me.DataGridView5.AllowUserToAddRows = False
        Me.DataGridView5.AllowUserToResizeRows = False
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Beige
        Me.DataGridView5.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.DataGridView5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView5.Location = New System.Drawing.Point(48, 446)
        Me.DataGridView5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView5.Name = "DataGridView5"
        Me.DataGridView5.RowHeadersVisible = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView5.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridView5.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView5.TabIndex = 8
        '
        'DataGridView6
        '
        Me.DataGridView6.AllowUserToAddRows = False
        Me.DataGridView6.AllowUserToResizeRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.Beige
        Me.DataGridView6.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridView6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView6.Location = New System.Drawing.Point(48, 506)
        Me.DataGridView6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView6.Name = "DataGridView6"
        Me.DataGridView6.RowHeadersVisible = False
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView6.RowsDefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridView6.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView6.TabIndex = 9
        '
        'DataGridView7
        '
        Me.DataGridView7.AllowUserToAddRows = False
        Me.DataGridView7.AllowUserToResizeRows = False
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.Beige
        Me.DataGridView7.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle13
        Me.DataGridView7.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView7.Location = New System.Drawing.Point(48, 566)
        Me.DataGridView7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView7.Name = "DataGridView7"
        Me.DataGridView7.RowHeadersVisible = False
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView7.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.DataGridView7.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView7.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 55)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 20)
        Me.Label1.TabIndex = 11
        Me.Label1.Tag = "DataGridView1"
        Me.Label1.Text = "1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 265)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 20)
        Me.Label2.TabIndex = 12
        Me.Label2.Tag = "DataGridView2"
        Me.Label2.Text = "2"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 326)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 20)
        Me.Label3.TabIndex = 13
        Me.Label3.Tag = "DataGridView3"
        Me.Label3.Text = "3"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 386)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 20)
        Me.Label4.TabIndex = 14
        Me.Label4.Tag = "DataGridView4"
        Me.Label4.Text = "4"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 446)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 20)
        Me.Label5.TabIndex = 15
        Me.Label5.Tag = "DataGridView5"
        Me.Label5.Text = "5"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 506)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 20)
        Me.Label6.TabIndex = 16
        Me.Label6.Tag = "DataGridView6"
        Me.Label6.Text = "6"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 566)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 20)
        Me.Label7.TabIndex = 17
        Me.Label7.Tag = "DataGridView7"
        Me.Label7.Text = "7"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(957, 55)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(280, 200)
        Me.TextBox1.TabIndex = 19
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(956, 265)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(280, 50)
        Me.TextBox2.TabIndex = 20
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(957, 326)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Size = New System.Drawing.Size(280, 50)
        Me.TextBox3.TabIndex = 21
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(956, 386)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox4.Size = New System.Drawing.Size(280, 50)
        Me.TextBox4.TabIndex = 22
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(957, 446)
        Me.TextBox5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox5.Size = New System.Drawing.Size(280, 50)
        Me.TextBox5.TabIndex = 23
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(957, 506)
        Me.TextBox6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox6.Multiline = True
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox6.Size = New System.Drawing.Size(280, 50)
        Me.TextBox6.TabIndex = 24
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(956, 566)
        Me.TextBox7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox7.Multiline = True
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox7.Size = New System.Drawing.Size(280, 50)
        Me.TextBox7.TabIndex = 25
        '
        'Label8Ylh
        '
        Me.Label8Ylh.AutoSize = True
        Me.Label8Ylh.Location = New System.Drawing.Point(955, 18)
        Me.Label8Ylh.Name = "Label8Ylh"
        Me.Label8Ylh.Size = New System.Drawing.Size(39, 20)
        Me.Label8Ylh.TabIndex = 20
        Me.Label8Ylh.Text = "Ύλη"
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(48, 8)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(116, 35)
        Me.cmdPrint.TabIndex = 23
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(956, 626)
        Me.TextBox8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox8.Multiline = True
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox8.Size = New System.Drawing.Size(280, 50)
        Me.TextBox8.TabIndex = 26
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 626)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 20)
        Me.Label8.TabIndex = 25
        Me.Label8.Tag = "DataGridView7"
        Me.Label8.Text = "8"
        '
        'DataGridView8
        '
        Me.DataGridView8.AllowUserToAddRows = False
        Me.DataGridView8.AllowUserToResizeRows = False
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.Beige
        Me.DataGridView8.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle15
        Me.DataGridView8.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView8.Location = New System.Drawing.Point(48, 626)
        Me.DataGridView8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView8.Name = "DataGridView8"
        Me.DataGridView8.RowHeadersVisible = False
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView8.RowsDefaultCellStyle = DataGridViewCellStyle16
        Me.DataGridView8.Size = New System.Drawing.Size(900, 50)
        Me.DataGridView8.TabIndex = 24
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(957, 55)
        Me.TextBox11.Multiline = True
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.ReadOnly = True
        Me.TextBox11.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox11.Size = New System.Drawing.Size(280, 30)
        Me.TextBox11.TabIndex = 27
        '
        'LinkLabel11
        '
        Me.LinkLabel11.AutoSize = True
        Me.LinkLabel11.Location = New System.Drawing.Point(965, 58)
        Me.LinkLabel11.Name = "LinkLabel11"
        Me.LinkLabel11.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel11.TabIndex = 28
        Me.LinkLabel11.TabStop = True
        Me.LinkLabel11.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'LinkLabel22
        '
        Me.LinkLabel22.AutoSize = True
        Me.LinkLabel22.Location = New System.Drawing.Point(963, 268)
        Me.LinkLabel22.Name = "LinkLabel22"
        Me.LinkLabel22.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel22.TabIndex = 30
        Me.LinkLabel22.TabStop = True
        Me.LinkLabel22.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(956, 265)
        Me.TextBox22.Multiline = True
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.ReadOnly = True
        Me.TextBox22.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox22.Size = New System.Drawing.Size(280, 30)
        Me.TextBox22.TabIndex = 29
        '
        'LinkLabel33
        '
        Me.LinkLabel33.AutoSize = True
        Me.LinkLabel33.Location = New System.Drawing.Point(962, 329)
        Me.LinkLabel33.Name = "LinkLabel33"
        Me.LinkLabel33.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel33.TabIndex = 32
        Me.LinkLabel33.TabStop = True
        Me.LinkLabel33.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox33
        '
        Me.TextBox33.Location = New System.Drawing.Point(957, 326)
        Me.TextBox33.Multiline = True
        Me.TextBox33.Name = "TextBox33"
        Me.TextBox33.ReadOnly = True
        Me.TextBox33.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox33.Size = New System.Drawing.Size(280, 30)
        Me.TextBox33.TabIndex = 31
        '
        'LinkLabel44
        '
        Me.LinkLabel44.AutoSize = True
        Me.LinkLabel44.Location = New System.Drawing.Point(962, 389)
        Me.LinkLabel44.Name = "LinkLabel44"
        Me.LinkLabel44.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel44.TabIndex = 34
        Me.LinkLabel44.TabStop = True
        Me.LinkLabel44.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox44
        '
        Me.TextBox44.Location = New System.Drawing.Point(956, 386)
        Me.TextBox44.Multiline = True
        Me.TextBox44.Name = "TextBox44"
        Me.TextBox44.ReadOnly = True
        Me.TextBox44.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox44.Size = New System.Drawing.Size(280, 30)
        Me.TextBox44.TabIndex = 33
        '
        'LinkLabel55
        '
        Me.LinkLabel55.AutoSize = True
        Me.LinkLabel55.Location = New System.Drawing.Point(962, 449)
        Me.LinkLabel55.Name = "LinkLabel55"
        Me.LinkLabel55.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel55.TabIndex = 36
        Me.LinkLabel55.TabStop = True
        Me.LinkLabel55.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox55
        '
        Me.TextBox55.Location = New System.Drawing.Point(957, 446)
        Me.TextBox55.Multiline = True
        Me.TextBox55.Name = "TextBox55"
        Me.TextBox55.ReadOnly = True
        Me.TextBox55.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox55.Size = New System.Drawing.Size(280, 30)
        Me.TextBox55.TabIndex = 35
        '
        'LinkLabel66
        '
        Me.LinkLabel66.AutoSize = True
        Me.LinkLabel66.Location = New System.Drawing.Point(963, 509)
        Me.LinkLabel66.Name = "LinkLabel66"
        Me.LinkLabel66.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel66.TabIndex = 38
        Me.LinkLabel66.TabStop = True
        Me.LinkLabel66.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox66
        '
        Me.TextBox66.Location = New System.Drawing.Point(957, 506)
        Me.TextBox66.Multiline = True
        Me.TextBox66.Name = "TextBox66"
        Me.TextBox66.ReadOnly = True
        Me.TextBox66.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox66.Size = New System.Drawing.Size(280, 30)
        Me.TextBox66.TabIndex = 37
        '
        'LinkLabel77
        '
        Me.LinkLabel77.AutoSize = True
        Me.LinkLabel77.Location = New System.Drawing.Point(962, 569)
        Me.LinkLabel77.Name = "LinkLabel77"
        Me.LinkLabel77.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel77.TabIndex = 40
        Me.LinkLabel77.TabStop = True
        Me.LinkLabel77.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox77
        '
        Me.TextBox77.Location = New System.Drawing.Point(956, 566)
        Me.TextBox77.Multiline = True
        Me.TextBox77.Name = "TextBox77"
        Me.TextBox77.ReadOnly = True
        Me.TextBox77.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox77.Size = New System.Drawing.Size(280, 30)
        Me.TextBox77.TabIndex = 39
        '
        'LinkLabel88
        '
        Me.LinkLabel88.AutoSize = True
        Me.LinkLabel88.Location = New System.Drawing.Point(963, 629)
        Me.LinkLabel88.Name = "LinkLabel88"
        Me.LinkLabel88.Size = New System.Drawing.Size(226, 20)
        Me.LinkLabel88.TabIndex = 42
        Me.LinkLabel88.TabStop = True
        Me.LinkLabel88.Text = "Εμφάνιση Προηγούμενης ύλης"
        '
        'TextBox88
        '
        Me.TextBox88.Location = New System.Drawing.Point(956, 626)
        Me.TextBox88.Multiline = True
        Me.TextBox88.Name = "TextBox88"
        Me.TextBox88.ReadOnly = True
        Me.TextBox88.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox88.Size = New System.Drawing.Size(280, 30)
        Me.TextBox88.TabIndex = 41
        '
        'pbInstruction
        '
        Me.pbInstruction.Image = My.Resources.Resources.ClickOnAM
        Me.pbInstruction.Location = New System.Drawing.Point(351, 12)
        Me.pbInstruction.Name = "pbInstruction"
        Me.pbInstruction.Size = New System.Drawing.Size(103, 35)
        Me.pbInstruction.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbInstruction.TabIndex = 43
        Me.pbInstruction.TabStop = False
        '
        'lblInstruction
        '
        Me.lblInstruction.Location = New System.Drawing.Point(170, 8)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblInstruction.Size = New System.Drawing.Size(175, 42)
        Me.lblInstruction.TabIndex = 44
        Me.lblInstruction.Text = "Κλίκ στο ΑΜ για καταχώρηση απουσίας"
        '
        'LinkLabel111
        '
        Me.LinkLabel111.AutoSize = True
        Me.LinkLabel111.Location = New System.Drawing.Point(1028, 24)
        Me.LinkLabel111.Name = "LinkLabel111"
        Me.LinkLabel111.Size = New System.Drawing.Size(198, 20)
        Me.LinkLabel111.TabIndex = 45
        Me.LinkLabel111.TabStop = True
        Me.LinkLabel111.Text = "Αποστολή στους Απόντες"
        Me.LinkLabel111.Visible = False
        '
        'FrmAbsence
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1281, 669)
        Me.Controls.Add(Me.LinkLabel111)
        Me.Controls.Add(Me.lblInstruction)
        Me.Controls.Add(Me.pbInstruction)
        Me.Controls.Add(Me.LinkLabel88)
        Me.Controls.Add(Me.TextBox88)
        Me.Controls.Add(Me.LinkLabel77)
        Me.Controls.Add(Me.TextBox77)
        Me.Controls.Add(Me.LinkLabel66)
        Me.Controls.Add(Me.TextBox66)
        Me.Controls.Add(Me.LinkLabel55)
        Me.Controls.Add(Me.TextBox55)
        Me.Controls.Add(Me.LinkLabel44)
        Me.Controls.Add(Me.TextBox44)
        Me.Controls.Add(Me.LinkLabel33)
        Me.Controls.Add(Me.TextBox33)
        Me.Controls.Add(Me.LinkLabel22)
        Me.Controls.Add(Me.TextBox22)
        Me.Controls.Add(Me.LinkLabel11)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DataGridView8)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.Label8Ylh)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView7)
        Me.Controls.Add(Me.DataGridView6)
        Me.Controls.Add(Me.DataGridView5)
        Me.Controls.Add(Me.DataGridView4)
        Me.Controls.Add(Me.DataGridView3)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(Resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FrmAbsence"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Melvirel"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbInstruction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
