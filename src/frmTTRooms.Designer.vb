<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTTRooms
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.rbFreePeriod = New System.Windows.Forms.RadioButton()
        Me.cmbRoom = New System.Windows.Forms.ComboBox()
        Me.rbFreeRoom = New System.Windows.Forms.RadioButton()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.cmbPeriod = New System.Windows.Forms.ComboBox()
        Me.tmrIncSize = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDecSize = New System.Windows.Forms.Timer(Me.components)
        Me.dgvFreeRoom = New System.Windows.Forms.DataGridView()
        Me.lblRooms = New System.Windows.Forms.Label()
        Me.dgvFreePeriod = New System.Windows.Forms.DataGridView()
        Me.lblPeriodoi = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.rbRoomProgram = New System.Windows.Forms.RadioButton()
        Me.cmdReserve = New System.Windows.Forms.Button()
        CType(Me.dgvFreeRoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFreePeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbFreePeriod
        '
        Me.rbFreePeriod.AutoSize = True
        Me.rbFreePeriod.Location = New System.Drawing.Point(648, 20)
        Me.rbFreePeriod.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbFreePeriod.Name = "rbFreePeriod"
        Me.rbFreePeriod.Size = New System.Drawing.Size(313, 24)
        Me.rbFreePeriod.TabIndex = 1
        Me.rbFreePeriod.TabStop = True
        Me.rbFreePeriod.Text = "Αναζήτηση ελεύθερης ώρας σε αίθουσα"
        Me.rbFreePeriod.UseVisualStyleBackColor = True
        '
        'cmbRoom
        '
        Me.cmbRoom.FormattingEnabled = True
        Me.cmbRoom.Location = New System.Drawing.Point(648, 98)
        Me.cmbRoom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbRoom.Name = "cmbRoom"
        Me.cmbRoom.Size = New System.Drawing.Size(340, 28)
        Me.cmbRoom.TabIndex = 4
        '
        'rbFreeRoom
        '
        Me.rbFreeRoom.AutoSize = True
        Me.rbFreeRoom.Location = New System.Drawing.Point(20, 20)
        Me.rbFreeRoom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbFreeRoom.Name = "rbFreeRoom"
        Me.rbFreeRoom.Size = New System.Drawing.Size(261, 24)
        Me.rbFreeRoom.TabIndex = 0
        Me.rbFreeRoom.TabStop = True
        Me.rbFreeRoom.Text = "Αναζήτηση ελεύθερης αίθουσας"
        Me.rbFreeRoom.UseVisualStyleBackColor = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(20, 57)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker1.TabIndex = 2
        '
        'cmbPeriod
        '
        Me.cmbPeriod.FormattingEnabled = True
        Me.cmbPeriod.Location = New System.Drawing.Point(328, 55)
        Me.cmbPeriod.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(180, 28)
        Me.cmbPeriod.TabIndex = 3
        '
        'tmrIncSize
        '
        Me.tmrIncSize.Interval = 1
        '
        'tmrDecSize
        '
        Me.tmrDecSize.Interval = 1
        '
        'dgvFreeRoom
        '
        Me.dgvFreeRoom.AllowUserToAddRows = False
        Me.dgvFreeRoom.AllowUserToDeleteRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvFreeRoom.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvFreeRoom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFreeRoom.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFreeRoom.Location = New System.Drawing.Point(20, 98)
        Me.dgvFreeRoom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvFreeRoom.Name = "dgvFreeRoom"
        Me.dgvFreeRoom.Size = New System.Drawing.Size(300, 400)
        Me.dgvFreeRoom.TabIndex = 7
        Me.dgvFreeRoom.Visible = False
        '
        'lblRooms
        '
        Me.lblRooms.AutoSize = True
        Me.lblRooms.Location = New System.Drawing.Point(16, 503)
        Me.lblRooms.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRooms.Name = "lblRooms"
        Me.lblRooms.Size = New System.Drawing.Size(0, 20)
        Me.lblRooms.TabIndex = 8
        Me.lblRooms.Visible = False
        '
        'dgvFreePeriod
        '
        Me.dgvFreePeriod.AllowUserToAddRows = False
        Me.dgvFreePeriod.AllowUserToDeleteRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvFreePeriod.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvFreePeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFreePeriod.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFreePeriod.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFreePeriod.Location = New System.Drawing.Point(648, 135)
        Me.dgvFreePeriod.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvFreePeriod.Name = "dgvFreePeriod"
        Me.dgvFreePeriod.Size = New System.Drawing.Size(189, 363)
        Me.dgvFreePeriod.TabIndex = 9
        Me.dgvFreePeriod.Visible = False
        '
        'lblPeriodoi
        '
        Me.lblPeriodoi.AutoSize = True
        Me.lblPeriodoi.Location = New System.Drawing.Point(644, 503)
        Me.lblPeriodoi.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPeriodoi.Name = "lblPeriodoi"
        Me.lblPeriodoi.Size = New System.Drawing.Size(0, 20)
        Me.lblPeriodoi.TabIndex = 10
        Me.lblPeriodoi.Visible = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(328, 11)
        Me.cmdPrint.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(310, 35)
        Me.cmdPrint.TabIndex = 11
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'rbRoomProgram
        '
        Me.rbRoomProgram.AutoSize = True
        Me.rbRoomProgram.Location = New System.Drawing.Point(648, 57)
        Me.rbRoomProgram.Name = "rbRoomProgram"
        Me.rbRoomProgram.Size = New System.Drawing.Size(182, 24)
        Me.rbRoomProgram.TabIndex = 12
        Me.rbRoomProgram.TabStop = True
        Me.rbRoomProgram.Text = "Πρόγραμμα Αίθουσας"
        Me.rbRoomProgram.UseVisualStyleBackColor = True
        '
        'cmdReserve
        '
        Me.cmdReserve.Location = New System.Drawing.Point(20, 527)
        Me.cmdReserve.Name = "cmdReserve"
        Me.cmdReserve.Size = New System.Drawing.Size(166, 31)
        Me.cmdReserve.TabIndex = 13
        Me.cmdReserve.Text = "Κράτηση Αίθουσας"
        Me.cmdReserve.UseVisualStyleBackColor = True
        '
        'frmTTRooms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1043, 568)
        Me.Controls.Add(Me.cmdReserve)
        Me.Controls.Add(Me.rbRoomProgram)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.lblPeriodoi)
        Me.Controls.Add(Me.dgvFreePeriod)
        Me.Controls.Add(Me.lblRooms)
        Me.Controls.Add(Me.dgvFreeRoom)
        Me.Controls.Add(Me.cmbRoom)
        Me.Controls.Add(Me.cmbPeriod)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.rbFreePeriod)
        Me.Controls.Add(Me.rbFreeRoom)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmTTRooms"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αίθουσες"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvFreeRoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFreePeriod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbFreePeriod As System.Windows.Forms.RadioButton
    Friend WithEvents cmbRoom As System.Windows.Forms.ComboBox
    Friend WithEvents rbFreeRoom As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents tmrIncSize As System.Windows.Forms.Timer
    Friend WithEvents tmrDecSize As System.Windows.Forms.Timer
    Friend WithEvents dgvFreeRoom As System.Windows.Forms.DataGridView
    Friend WithEvents lblRooms As System.Windows.Forms.Label
    Friend WithEvents dgvFreePeriod As System.Windows.Forms.DataGridView
    Friend WithEvents lblPeriodoi As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents rbRoomProgram As System.Windows.Forms.RadioButton
    Friend WithEvents cmdReserve As System.Windows.Forms.Button
End Class
