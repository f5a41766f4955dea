<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPaidagogikesOmadesOverview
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
        Me.dgvTmSynd = New System.Windows.Forms.DataGridView()
        Me.dgvOverview = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.chkIncludeLegend = New System.Windows.Forms.CheckBox()
        Me.chkPrintCompact = New System.Windows.Forms.CheckBox()
        CType(Me.dgvTmSynd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvOverview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvTmSynd
        '
        Me.dgvTmSynd.AllowUserToAddRows = False
        Me.dgvTmSynd.AllowUserToDeleteRows = False
        Me.dgvTmSynd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTmSynd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTmSynd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTmSynd.Location = New System.Drawing.Point(18, 34)
        Me.dgvTmSynd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvTmSynd.Name = "dgvTmSynd"
        Me.dgvTmSynd.Size = New System.Drawing.Size(225, 227)
        Me.dgvTmSynd.TabIndex = 0
        '
        'dgvOverview
        '
        Me.dgvOverview.AllowUserToAddRows = False
        Me.dgvOverview.AllowUserToDeleteRows = False
        Me.dgvOverview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvOverview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOverview.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOverview.Location = New System.Drawing.Point(251, 34)
        Me.dgvOverview.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvOverview.Name = "dgvOverview"
        Me.dgvOverview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOverview.Size = New System.Drawing.Size(817, 227)
        Me.dgvOverview.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 9)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(172, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Τμήμα / Συνδιδασκαλία"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(251, 9)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(291, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Μαθητές - Βαθμολογία - Παρατηρήσεις"
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(955, 368)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(97, 42)
        Me.cmdPrint.TabIndex = 4
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(18, 368)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(97, 30)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(18, 269)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(271, 93)
        Me.Panel1.TabIndex = 7
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(189, 177)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(58, 20)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "01 - 09"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 177)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(119, 20)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Ε6: ΑΠΟΤΥΧΙΑ"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(188, 148)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 20)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "10 - 13"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 148)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(179, 20)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Ε5: ΣΧΕΔΟΝ ΚΑΛΟΣ/Η"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(188, 119)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 20)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "13 - 15"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 119)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(108, 20)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Ε4: ΚΑΛΟΣ/Η"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(189, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 20)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "15 - 17"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(4, 90)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(123, 20)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Ε3: ΜΕΤΡΙΟΣ/Α"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(189, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 20)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "17 - 19"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(158, 20)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Ε2: ΠΟΛΥ ΚΑΛΟΣ/Η"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(189, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 20)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "19 - 20"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(122, 20)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Ε1: ΑΡΙΣΤΟΣ/Η"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(99, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ΕΠΙΔΟΣΗ"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoScroll = True
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Label33)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Controls.Add(Me.Label21)
        Me.Panel2.Controls.Add(Me.Label32)
        Me.Panel2.Controls.Add(Me.Label25)
        Me.Panel2.Controls.Add(Me.Label20)
        Me.Panel2.Controls.Add(Me.Label31)
        Me.Panel2.Controls.Add(Me.Label24)
        Me.Panel2.Controls.Add(Me.Label28)
        Me.Panel2.Controls.Add(Me.Label19)
        Me.Panel2.Controls.Add(Me.Label30)
        Me.Panel2.Controls.Add(Me.Label23)
        Me.Panel2.Controls.Add(Me.Label27)
        Me.Panel2.Controls.Add(Me.Label18)
        Me.Panel2.Controls.Add(Me.Label29)
        Me.Panel2.Controls.Add(Me.Label22)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Location = New System.Drawing.Point(295, 269)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(772, 93)
        Me.Panel2.TabIndex = 8
        '
        'Label33
        '
        Me.Label33.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label33.Location = New System.Drawing.Point(366, 182)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(365, 43)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "ΔΕ ΦΕΡΝΕΙ ΣΤΟΛΗ ΓΥΜΝΑΣΤΙΚΗΣ, ΑΠΑΡΑΙΤΗΤΑ ΟΡΓΑΝΑ Κ.Τ.Λ."
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(330, 182)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(43, 20)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Π10:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(4, 142)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(300, 20)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Π05: ΔΕΙΧΝΕΙ ΚΑΜΨΗ ΣΤΗΝ ΕΠΙΔΟΣΗ"
        '
        'Label32
        '
        Me.Label32.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.Location = New System.Drawing.Point(366, 162)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(365, 20)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "ΧΡΕΙΑΖΕΤΑΙ ΒΕΛΤΙΩΣΗ ΣΤΗ ΣΥΜΠΕΡΙΦΟΡΑ"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(330, 162)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(43, 20)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "Π09:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(4, 122)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(323, 20)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Π04: ΔΕΙΧΝΕΙ ΒΕΛΤΙΩΣΗ ΣΤΗΝ ΕΠΙΔΟΣΗ"
        '
        'Label31
        '
        Me.Label31.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label31.Location = New System.Drawing.Point(366, 102)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(365, 60)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "ΣΕ ΣΥΓΚΡΙΣΗ ΜΕ ΤΗΝ ΠΡΟΦΟΡΙΚΗ Η ΕΠΙΔΟΣΗ ΤΟΥ ΣΤΗ ΓΡΑΠΤΗ ΕΞΕΤΑΣΗ ΣΥΝΗΘΩΣ ΕΙΝ" & _
            "ΑΙ ΜΕΙΩΜΕΝΗ"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(330, 102)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(43, 20)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Π08:"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(44, 82)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(280, 40)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΗ ΠΡΟΣΠΑΘΕΙΑ"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 82)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(43, 20)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Π03:"
        '
        'Label30
        '
        Me.Label30.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label30.Location = New System.Drawing.Point(366, 62)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(365, 40)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "ΑΠΑΙΤΕΙΤΑΙ ΚΑΛΥΤΕΡΗ ΠΡΟΕΤΟΙΜΑΣΙΑ ΣΤΟ ΣΠΙΤΙ"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(330, 62)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(43, 20)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "Π07:"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(44, 42)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(280, 40)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "ΚΑΤΑΒΑΛΛΕΙ ΙΚΑΝΟΠΟΙΗΤΙΚΗ ΠΡΟΣΠΑΘΕΙΑ"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(4, 42)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(43, 20)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Π02:"
        '
        'Label29
        '
        Me.Label29.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label29.Location = New System.Drawing.Point(366, 20)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(365, 42)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΟ ΕΝΔΙΑΦΕΡΟΝ ΚΑΙ ΣΥΜΜΕΤΟΧΗ ΣΤΟ ΜΑΘΗΜΑ"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(330, 20)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(43, 20)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "Π06:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(321, 20)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "Π01: ΚΑΤΑΒΑΛΛΕΙ ΠΟΛΛΗ ΠΡΟΣΠΑΘΕΙΑ"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(293, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(134, 20)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "ΠΑΡΑΤΗΡΗΣΕΙΣ"
        '
        'chkShowAll
        '
        Me.chkShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(134, 372)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(361, 24)
        Me.chkShowAll.TabIndex = 9
        Me.chkShowAll.Text = "Εμφάνιση όλων των Τμημάτων / Συνδιδασκαλιών"
        Me.chkShowAll.UseVisualStyleBackColor = True
        Me.chkShowAll.Visible = False
        '
        'chkIncludeLegend
        '
        Me.chkIncludeLegend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeLegend.AutoSize = True
        Me.chkIncludeLegend.Checked = True
        Me.chkIncludeLegend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeLegend.Location = New System.Drawing.Point(746, 368)
        Me.chkIncludeLegend.Name = "chkIncludeLegend"
        Me.chkIncludeLegend.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkIncludeLegend.Size = New System.Drawing.Size(204, 24)
        Me.chkIncludeLegend.TabIndex = 10
        Me.chkIncludeLegend.Text = "Εκτύπωση Υπομνήματος"
        Me.chkIncludeLegend.UseVisualStyleBackColor = True
        '
        'chkPrintCompact
        '
        Me.chkPrintCompact.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPrintCompact.AutoSize = True
        Me.chkPrintCompact.Location = New System.Drawing.Point(679, 390)
        Me.chkPrintCompact.Name = "chkPrintCompact"
        Me.chkPrintCompact.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkPrintCompact.Size = New System.Drawing.Size(271, 24)
        Me.chkPrintCompact.TabIndex = 11
        Me.chkPrintCompact.Text = "Εκτύπωση σε Συμπτυγμένη μορφή"
        Me.chkPrintCompact.UseVisualStyleBackColor = True
        '
        'FrmPaidagogikesOmadesOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(1064, 414)
        Me.Controls.Add(Me.chkPrintCompact)
        Me.Controls.Add(Me.chkIncludeLegend)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dgvOverview)
        Me.Controls.Add(Me.dgvTmSynd)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(1080, 452)
        Me.Name = "FrmPaidagogikesOmadesOverview"
        Me.Text = "Παιδαγωγικές Ομάδες - Συνολική εικόνα"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvTmSynd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvOverview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvTmSynd As System.Windows.Forms.DataGridView
    Friend WithEvents dgvOverview As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeLegend As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintCompact As System.Windows.Forms.CheckBox
End Class
