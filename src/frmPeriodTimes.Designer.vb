<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeriodTimes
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbSchoolType = New System.Windows.Forms.ComboBox()
        Me.gbLykeio = New System.Windows.Forms.GroupBox()
        Me.mt7e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt7s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.mt6e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt6s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.mt5e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt5s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.mt4e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt4s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.mt3e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt3s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.mt2e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt2s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.mt1e7 = New System.Windows.Forms.MaskedTextBox()
        Me.mt1s7 = New System.Windows.Forms.MaskedTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbGymnasio = New System.Windows.Forms.GroupBox()
        Me.mt8e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt8s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.mt7e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt7s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.mt6e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt6s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.mt5e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt5s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.mt4e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt4s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.mt3e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt3s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.mt2e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt2s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.mt1e8 = New System.Windows.Forms.MaskedTextBox()
        Me.mt1s8 = New System.Windows.Forms.MaskedTextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cbMon = New System.Windows.Forms.CheckBox()
        Me.cbTue = New System.Windows.Forms.CheckBox()
        Me.cbWed = New System.Windows.Forms.CheckBox()
        Me.cbThu = New System.Windows.Forms.CheckBox()
        Me.cbFri = New System.Windows.Forms.CheckBox()
        Me.gbMeres = New System.Windows.Forms.GroupBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.gbLykeio.SuspendLayout()
        Me.gbGymnasio.SuspendLayout()
        Me.gbMeres.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Τύπος Σχολείου:"
        '
        'cmbSchoolType
        '
        Me.cmbSchoolType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmbSchoolType.FormattingEnabled = True
        Me.cmbSchoolType.Location = New System.Drawing.Point(146, 11)
        Me.cmbSchoolType.Name = "cmbSchoolType"
        Me.cmbSchoolType.Size = New System.Drawing.Size(153, 28)
        Me.cmbSchoolType.TabIndex = 1
        '
        'gbLykeio
        '
        Me.gbLykeio.Controls.Add(Me.mt7e7)
        Me.gbLykeio.Controls.Add(Me.mt7s7)
        Me.gbLykeio.Controls.Add(Me.Label10)
        Me.gbLykeio.Controls.Add(Me.mt6e7)
        Me.gbLykeio.Controls.Add(Me.mt6s7)
        Me.gbLykeio.Controls.Add(Me.Label9)
        Me.gbLykeio.Controls.Add(Me.mt5e7)
        Me.gbLykeio.Controls.Add(Me.mt5s7)
        Me.gbLykeio.Controls.Add(Me.Label8)
        Me.gbLykeio.Controls.Add(Me.mt4e7)
        Me.gbLykeio.Controls.Add(Me.mt4s7)
        Me.gbLykeio.Controls.Add(Me.Label7)
        Me.gbLykeio.Controls.Add(Me.mt3e7)
        Me.gbLykeio.Controls.Add(Me.mt3s7)
        Me.gbLykeio.Controls.Add(Me.Label6)
        Me.gbLykeio.Controls.Add(Me.mt2e7)
        Me.gbLykeio.Controls.Add(Me.mt2s7)
        Me.gbLykeio.Controls.Add(Me.Label5)
        Me.gbLykeio.Controls.Add(Me.mt1e7)
        Me.gbLykeio.Controls.Add(Me.mt1s7)
        Me.gbLykeio.Controls.Add(Me.Label4)
        Me.gbLykeio.Controls.Add(Me.Label3)
        Me.gbLykeio.Controls.Add(Me.Label2)
        Me.gbLykeio.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.gbLykeio.Location = New System.Drawing.Point(16, 123)
        Me.gbLykeio.Name = "gbLykeio"
        Me.gbLykeio.Size = New System.Drawing.Size(283, 325)
        Me.gbLykeio.TabIndex = 2
        Me.gbLykeio.TabStop = False
        Me.gbLykeio.Text = "Ωράριο για μέρες με 7 περιόδους"
        '
        'mt7e7
        '
        Me.mt7e7.Location = New System.Drawing.Point(213, 239)
        Me.mt7e7.Mask = "00:00"
        Me.mt7e7.Name = "mt7e7"
        Me.mt7e7.Size = New System.Drawing.Size(50, 26)
        Me.mt7e7.TabIndex = 24
        Me.mt7e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt7e7.ValidatingType = GetType(Date)
        '
        'mt7s7
        '
        Me.mt7s7.Location = New System.Drawing.Point(145, 239)
        Me.mt7s7.Mask = "00:00"
        Me.mt7s7.Name = "mt7s7"
        Me.mt7s7.Size = New System.Drawing.Size(50, 26)
        Me.mt7s7.TabIndex = 23
        Me.mt7s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt7s7.ValidatingType = GetType(Date)
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 242)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 20)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "7η Περίοδος:"
        '
        'mt6e7
        '
        Me.mt6e7.Location = New System.Drawing.Point(213, 207)
        Me.mt6e7.Mask = "00:00"
        Me.mt6e7.Name = "mt6e7"
        Me.mt6e7.Size = New System.Drawing.Size(50, 26)
        Me.mt6e7.TabIndex = 21
        Me.mt6e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt6e7.ValidatingType = GetType(Date)
        '
        'mt6s7
        '
        Me.mt6s7.Location = New System.Drawing.Point(145, 207)
        Me.mt6s7.Mask = "00:00"
        Me.mt6s7.Name = "mt6s7"
        Me.mt6s7.Size = New System.Drawing.Size(50, 26)
        Me.mt6s7.TabIndex = 20
        Me.mt6s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt6s7.ValidatingType = GetType(Date)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 210)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 20)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "6η Περίοδος:"
        '
        'mt5e7
        '
        Me.mt5e7.Location = New System.Drawing.Point(213, 175)
        Me.mt5e7.Mask = "00:00"
        Me.mt5e7.Name = "mt5e7"
        Me.mt5e7.Size = New System.Drawing.Size(50, 26)
        Me.mt5e7.TabIndex = 18
        Me.mt5e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt5e7.ValidatingType = GetType(Date)
        '
        'mt5s7
        '
        Me.mt5s7.Location = New System.Drawing.Point(145, 175)
        Me.mt5s7.Mask = "00:00"
        Me.mt5s7.Name = "mt5s7"
        Me.mt5s7.Size = New System.Drawing.Size(50, 26)
        Me.mt5s7.TabIndex = 17
        Me.mt5s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt5s7.ValidatingType = GetType(Date)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 178)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 20)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "5η Περίοδος:"
        '
        'mt4e7
        '
        Me.mt4e7.Location = New System.Drawing.Point(213, 145)
        Me.mt4e7.Mask = "00:00"
        Me.mt4e7.Name = "mt4e7"
        Me.mt4e7.Size = New System.Drawing.Size(50, 26)
        Me.mt4e7.TabIndex = 15
        Me.mt4e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt4e7.ValidatingType = GetType(Date)
        '
        'mt4s7
        '
        Me.mt4s7.Location = New System.Drawing.Point(145, 145)
        Me.mt4s7.Mask = "00:00"
        Me.mt4s7.Name = "mt4s7"
        Me.mt4s7.Size = New System.Drawing.Size(50, 26)
        Me.mt4s7.TabIndex = 14
        Me.mt4s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt4s7.ValidatingType = GetType(Date)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 148)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 20)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "4η Περίοδος:"
        '
        'mt3e7
        '
        Me.mt3e7.Location = New System.Drawing.Point(213, 113)
        Me.mt3e7.Mask = "00:00"
        Me.mt3e7.Name = "mt3e7"
        Me.mt3e7.Size = New System.Drawing.Size(50, 26)
        Me.mt3e7.TabIndex = 12
        Me.mt3e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt3e7.ValidatingType = GetType(Date)
        '
        'mt3s7
        '
        Me.mt3s7.Location = New System.Drawing.Point(145, 113)
        Me.mt3s7.Mask = "00:00"
        Me.mt3s7.Name = "mt3s7"
        Me.mt3s7.Size = New System.Drawing.Size(50, 26)
        Me.mt3s7.TabIndex = 11
        Me.mt3s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt3s7.ValidatingType = GetType(Date)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 20)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "3η Περίοδος:"
        '
        'mt2e7
        '
        Me.mt2e7.Location = New System.Drawing.Point(213, 81)
        Me.mt2e7.Mask = "00:00"
        Me.mt2e7.Name = "mt2e7"
        Me.mt2e7.Size = New System.Drawing.Size(50, 26)
        Me.mt2e7.TabIndex = 9
        Me.mt2e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt2e7.ValidatingType = GetType(Date)
        '
        'mt2s7
        '
        Me.mt2s7.Location = New System.Drawing.Point(145, 81)
        Me.mt2s7.Mask = "00:00"
        Me.mt2s7.Name = "mt2s7"
        Me.mt2s7.Size = New System.Drawing.Size(50, 26)
        Me.mt2s7.TabIndex = 8
        Me.mt2s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt2s7.ValidatingType = GetType(Date)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 20)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "2η Περίοδος:"
        '
        'mt1e7
        '
        Me.mt1e7.Location = New System.Drawing.Point(213, 49)
        Me.mt1e7.Mask = "00:00"
        Me.mt1e7.Name = "mt1e7"
        Me.mt1e7.Size = New System.Drawing.Size(50, 26)
        Me.mt1e7.TabIndex = 6
        Me.mt1e7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt1e7.ValidatingType = GetType(Date)
        '
        'mt1s7
        '
        Me.mt1s7.Location = New System.Drawing.Point(145, 49)
        Me.mt1s7.Mask = "00:00"
        Me.mt1s7.Name = "mt1s7"
        Me.mt1s7.Size = New System.Drawing.Size(50, 26)
        Me.mt1s7.TabIndex = 5
        Me.mt1s7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt1s7.ValidatingType = GetType(Date)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(209, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Μέχρι:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(141, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Από:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "1η Περίοδος:"
        '
        'gbGymnasio
        '
        Me.gbGymnasio.Controls.Add(Me.mt8e8)
        Me.gbGymnasio.Controls.Add(Me.mt8s8)
        Me.gbGymnasio.Controls.Add(Me.Label20)
        Me.gbGymnasio.Controls.Add(Me.mt7e8)
        Me.gbGymnasio.Controls.Add(Me.mt7s8)
        Me.gbGymnasio.Controls.Add(Me.Label11)
        Me.gbGymnasio.Controls.Add(Me.mt6e8)
        Me.gbGymnasio.Controls.Add(Me.mt6s8)
        Me.gbGymnasio.Controls.Add(Me.Label12)
        Me.gbGymnasio.Controls.Add(Me.mt5e8)
        Me.gbGymnasio.Controls.Add(Me.mt5s8)
        Me.gbGymnasio.Controls.Add(Me.Label13)
        Me.gbGymnasio.Controls.Add(Me.mt4e8)
        Me.gbGymnasio.Controls.Add(Me.mt4s8)
        Me.gbGymnasio.Controls.Add(Me.Label14)
        Me.gbGymnasio.Controls.Add(Me.mt3e8)
        Me.gbGymnasio.Controls.Add(Me.mt3s8)
        Me.gbGymnasio.Controls.Add(Me.Label15)
        Me.gbGymnasio.Controls.Add(Me.mt2e8)
        Me.gbGymnasio.Controls.Add(Me.mt2s8)
        Me.gbGymnasio.Controls.Add(Me.Label16)
        Me.gbGymnasio.Controls.Add(Me.mt1e8)
        Me.gbGymnasio.Controls.Add(Me.mt1s8)
        Me.gbGymnasio.Controls.Add(Me.Label17)
        Me.gbGymnasio.Controls.Add(Me.Label18)
        Me.gbGymnasio.Controls.Add(Me.Label19)
        Me.gbGymnasio.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.gbGymnasio.Location = New System.Drawing.Point(380, 123)
        Me.gbGymnasio.Name = "gbGymnasio"
        Me.gbGymnasio.Size = New System.Drawing.Size(309, 325)
        Me.gbGymnasio.TabIndex = 3
        Me.gbGymnasio.TabStop = False
        Me.gbGymnasio.Text = "Ωράριο για μέρες με 8 περιόδους"
        '
        'mt8e8
        '
        Me.mt8e8.Location = New System.Drawing.Point(233, 271)
        Me.mt8e8.Mask = "00:00"
        Me.mt8e8.Name = "mt8e8"
        Me.mt8e8.Size = New System.Drawing.Size(50, 26)
        Me.mt8e8.TabIndex = 50
        Me.mt8e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt8e8.ValidatingType = GetType(Date)
        '
        'mt8s8
        '
        Me.mt8s8.Location = New System.Drawing.Point(165, 271)
        Me.mt8s8.Mask = "00:00"
        Me.mt8s8.Name = "mt8s8"
        Me.mt8s8.Size = New System.Drawing.Size(50, 26)
        Me.mt8s8.TabIndex = 49
        Me.mt8s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt8s8.ValidatingType = GetType(Date)
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(26, 274)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(104, 20)
        Me.Label20.TabIndex = 48
        Me.Label20.Text = "8η Περίοδος:"
        '
        'mt7e8
        '
        Me.mt7e8.Location = New System.Drawing.Point(233, 239)
        Me.mt7e8.Mask = "00:00"
        Me.mt7e8.Name = "mt7e8"
        Me.mt7e8.Size = New System.Drawing.Size(50, 26)
        Me.mt7e8.TabIndex = 47
        Me.mt7e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt7e8.ValidatingType = GetType(Date)
        '
        'mt7s8
        '
        Me.mt7s8.Location = New System.Drawing.Point(165, 239)
        Me.mt7s8.Mask = "00:00"
        Me.mt7s8.Name = "mt7s8"
        Me.mt7s8.Size = New System.Drawing.Size(50, 26)
        Me.mt7s8.TabIndex = 46
        Me.mt7s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt7s8.ValidatingType = GetType(Date)
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 242)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 20)
        Me.Label11.TabIndex = 45
        Me.Label11.Text = "7η Περίοδος:"
        '
        'mt6e8
        '
        Me.mt6e8.Location = New System.Drawing.Point(233, 207)
        Me.mt6e8.Mask = "00:00"
        Me.mt6e8.Name = "mt6e8"
        Me.mt6e8.Size = New System.Drawing.Size(50, 26)
        Me.mt6e8.TabIndex = 44
        Me.mt6e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt6e8.ValidatingType = GetType(Date)
        '
        'mt6s8
        '
        Me.mt6s8.Location = New System.Drawing.Point(165, 207)
        Me.mt6s8.Mask = "00:00"
        Me.mt6s8.Name = "mt6s8"
        Me.mt6s8.Size = New System.Drawing.Size(50, 26)
        Me.mt6s8.TabIndex = 43
        Me.mt6s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt6s8.ValidatingType = GetType(Date)
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(26, 210)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 20)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "6η Περίοδος:"
        '
        'mt5e8
        '
        Me.mt5e8.Location = New System.Drawing.Point(233, 175)
        Me.mt5e8.Mask = "00:00"
        Me.mt5e8.Name = "mt5e8"
        Me.mt5e8.Size = New System.Drawing.Size(50, 26)
        Me.mt5e8.TabIndex = 41
        Me.mt5e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt5e8.ValidatingType = GetType(Date)
        '
        'mt5s8
        '
        Me.mt5s8.Location = New System.Drawing.Point(165, 175)
        Me.mt5s8.Mask = "00:00"
        Me.mt5s8.Name = "mt5s8"
        Me.mt5s8.Size = New System.Drawing.Size(50, 26)
        Me.mt5s8.TabIndex = 40
        Me.mt5s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt5s8.ValidatingType = GetType(Date)
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(26, 178)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(104, 20)
        Me.Label13.TabIndex = 39
        Me.Label13.Text = "5η Περίοδος:"
        '
        'mt4e8
        '
        Me.mt4e8.Location = New System.Drawing.Point(233, 145)
        Me.mt4e8.Mask = "00:00"
        Me.mt4e8.Name = "mt4e8"
        Me.mt4e8.Size = New System.Drawing.Size(50, 26)
        Me.mt4e8.TabIndex = 38
        Me.mt4e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt4e8.ValidatingType = GetType(Date)
        '
        'mt4s8
        '
        Me.mt4s8.Location = New System.Drawing.Point(165, 145)
        Me.mt4s8.Mask = "00:00"
        Me.mt4s8.Name = "mt4s8"
        Me.mt4s8.Size = New System.Drawing.Size(50, 26)
        Me.mt4s8.TabIndex = 37
        Me.mt4s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt4s8.ValidatingType = GetType(Date)
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(26, 148)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 20)
        Me.Label14.TabIndex = 36
        Me.Label14.Text = "4η Περίοδος:"
        '
        'mt3e8
        '
        Me.mt3e8.Location = New System.Drawing.Point(233, 113)
        Me.mt3e8.Mask = "00:00"
        Me.mt3e8.Name = "mt3e8"
        Me.mt3e8.Size = New System.Drawing.Size(50, 26)
        Me.mt3e8.TabIndex = 35
        Me.mt3e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt3e8.ValidatingType = GetType(Date)
        '
        'mt3s8
        '
        Me.mt3s8.Location = New System.Drawing.Point(165, 113)
        Me.mt3s8.Mask = "00:00"
        Me.mt3s8.Name = "mt3s8"
        Me.mt3s8.Size = New System.Drawing.Size(50, 26)
        Me.mt3s8.TabIndex = 34
        Me.mt3s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt3s8.ValidatingType = GetType(Date)
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(26, 116)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(104, 20)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "3η Περίοδος:"
        '
        'mt2e8
        '
        Me.mt2e8.Location = New System.Drawing.Point(233, 81)
        Me.mt2e8.Mask = "00:00"
        Me.mt2e8.Name = "mt2e8"
        Me.mt2e8.Size = New System.Drawing.Size(50, 26)
        Me.mt2e8.TabIndex = 32
        Me.mt2e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt2e8.ValidatingType = GetType(Date)
        '
        'mt2s8
        '
        Me.mt2s8.Location = New System.Drawing.Point(165, 81)
        Me.mt2s8.Mask = "00:00"
        Me.mt2s8.Name = "mt2s8"
        Me.mt2s8.Size = New System.Drawing.Size(50, 26)
        Me.mt2s8.TabIndex = 31
        Me.mt2s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt2s8.ValidatingType = GetType(Date)
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(26, 84)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(104, 20)
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "2η Περίοδος:"
        '
        'mt1e8
        '
        Me.mt1e8.Location = New System.Drawing.Point(233, 49)
        Me.mt1e8.Mask = "00:00"
        Me.mt1e8.Name = "mt1e8"
        Me.mt1e8.Size = New System.Drawing.Size(50, 26)
        Me.mt1e8.TabIndex = 29
        Me.mt1e8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt1e8.ValidatingType = GetType(Date)
        '
        'mt1s8
        '
        Me.mt1s8.Location = New System.Drawing.Point(165, 49)
        Me.mt1s8.Mask = "00:00"
        Me.mt1s8.Name = "mt1s8"
        Me.mt1s8.Size = New System.Drawing.Size(50, 26)
        Me.mt1s8.TabIndex = 28
        Me.mt1s8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mt1s8.ValidatingType = GetType(Date)
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(229, 26)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(54, 20)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "Μέχρι:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(161, 26)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(42, 20)
        Me.Label18.TabIndex = 26
        Me.Label18.Text = "Από:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(26, 52)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(104, 20)
        Me.Label19.TabIndex = 25
        Me.Label19.Text = "1η Περίοδος:"
        '
        'cbMon
        '
        Me.cbMon.AutoSize = True
        Me.cbMon.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cbMon.Location = New System.Drawing.Point(72, 25)
        Me.cbMon.Name = "cbMon"
        Me.cbMon.Size = New System.Drawing.Size(91, 24)
        Me.cbMon.TabIndex = 5
        Me.cbMon.Text = "Δευτέρα"
        Me.cbMon.UseVisualStyleBackColor = True
        '
        'cbTue
        '
        Me.cbTue.AutoSize = True
        Me.cbTue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cbTue.Location = New System.Drawing.Point(185, 25)
        Me.cbTue.Name = "cbTue"
        Me.cbTue.Size = New System.Drawing.Size(68, 24)
        Me.cbTue.TabIndex = 6
        Me.cbTue.Text = "Τρίτη"
        Me.cbTue.UseVisualStyleBackColor = True
        '
        'cbWed
        '
        Me.cbWed.AutoSize = True
        Me.cbWed.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cbWed.Location = New System.Drawing.Point(287, 25)
        Me.cbWed.Name = "cbWed"
        Me.cbWed.Size = New System.Drawing.Size(90, 24)
        Me.cbWed.TabIndex = 7
        Me.cbWed.Text = "Τετάρτη"
        Me.cbWed.UseVisualStyleBackColor = True
        '
        'cbThu
        '
        Me.cbThu.AutoSize = True
        Me.cbThu.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cbThu.Location = New System.Drawing.Point(410, 25)
        Me.cbThu.Name = "cbThu"
        Me.cbThu.Size = New System.Drawing.Size(84, 24)
        Me.cbThu.TabIndex = 8
        Me.cbThu.Text = "Πέμπτη"
        Me.cbThu.UseVisualStyleBackColor = True
        '
        'cbFri
        '
        Me.cbFri.AutoSize = True
        Me.cbFri.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cbFri.Location = New System.Drawing.Point(516, 25)
        Me.cbFri.Name = "cbFri"
        Me.cbFri.Size = New System.Drawing.Size(110, 24)
        Me.cbFri.TabIndex = 9
        Me.cbFri.Text = "Παρασκευή"
        Me.cbFri.UseVisualStyleBackColor = True
        '
        'gbMeres
        '
        Me.gbMeres.Controls.Add(Me.cbTue)
        Me.gbMeres.Controls.Add(Me.cbFri)
        Me.gbMeres.Controls.Add(Me.cbMon)
        Me.gbMeres.Controls.Add(Me.cbThu)
        Me.gbMeres.Controls.Add(Me.cbWed)
        Me.gbMeres.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.gbMeres.Location = New System.Drawing.Point(16, 52)
        Me.gbMeres.Name = "gbMeres"
        Me.gbMeres.Size = New System.Drawing.Size(673, 65)
        Me.gbMeres.TabIndex = 10
        Me.gbMeres.TabStop = False
        Me.gbMeres.Text = "Μέρες που ισχύει το 8 Ωρο:"
        '
        'cmdSave
        '
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(559, 472)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(130, 33)
        Me.cmdSave.TabIndex = 11
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(16, 464)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 33)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "Άκυρο"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmPeriodTimes
        '
        Me.AcceptButton = Me.cmdSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(715, 517)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.gbMeres)
        Me.Controls.Add(Me.gbGymnasio)
        Me.Controls.Add(Me.gbLykeio)
        Me.Controls.Add(Me.cmbSchoolType)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmPeriodTimes"
        Me.Text = "Ωράριο"
        Me.gbLykeio.ResumeLayout(False)
        Me.gbLykeio.PerformLayout()
        Me.gbGymnasio.ResumeLayout(False)
        Me.gbGymnasio.PerformLayout()
        Me.gbMeres.ResumeLayout(False)
        Me.gbMeres.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolType As System.Windows.Forms.ComboBox
    Friend WithEvents gbLykeio As System.Windows.Forms.GroupBox
    Friend WithEvents gbGymnasio As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mt1s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt1e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt7e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt7s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents mt6e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt6s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents mt5e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt5s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mt4e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt4s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents mt3e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt3s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents mt2e7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt2s7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents mt8e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt8s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents mt7e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt7s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents mt6e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt6s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents mt5e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt5s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents mt4e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt4s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents mt3e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt3s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents mt2e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt2s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents mt1e8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents mt1s8 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cbMon As System.Windows.Forms.CheckBox
    Friend WithEvents cbTue As System.Windows.Forms.CheckBox
    Friend WithEvents cbWed As System.Windows.Forms.CheckBox
    Friend WithEvents cbThu As System.Windows.Forms.CheckBox
    Friend WithEvents cbFri As System.Windows.Forms.CheckBox
    Friend WithEvents gbMeres As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
