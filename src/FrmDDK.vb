' Lays out a browser with a grid of classes and a grid of students beside a read-only rich text
' pane and a label, plus a print button and a print-all-classes checkbox that both start disabled.
' A menu strip offers printing per student or per class, while its approval and search menus start
' hidden. The form also holds the counters, flags and index arrays used across print runs.
' InitializeComponent must run before any control is touched, and the BeginInit/EndInit and
' SuspendLayout/ResumeLayout pairs keep layout from recalculating in the middle of setup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These counters live on the form, so values left by one print run carry into the next unless
    ''' reset. Most start at 1, but ClassToPrintIndx and PageToPrint start at 0.
    ''' </summary>
    Dim AllClassActivityCount As Integer = 1
    ''' <summary>
    ''' Starts at 1, whereas the similarly named ClassToPrintIndx below starts at 0, so the two are
    ''' not interchangeable.
    ''' </summary>
    Dim ClassToBePrintedIndx As Integer = 1
    ''' <summary>
    ''' PrintingClass starts True and PrintingStudents starts False, so the two flags begin opposite
    ''' each other.
    ''' </summary>
    Dim PrintingClass As Boolean = True
    Dim PrintingStudents As Boolean = False
    Dim StudentToPrintIndx As Integer = 1
    ''' <summary>
    ''' Starts equal to StudentToPrintIndx, so the two compare equal until one of them changes.
    ''' </summary>
    Dim Prev_StudentToPrintIndx As Integer = 1

    Dim ActivityToPrintIndx As Integer = 1
    Dim Activity_MainNameIndx As Integer = 1
    Dim Activity_SecondaryNameIndx As Integer = 1
    Dim ActDetailIndx As Integer = 1
    Dim ForStudentToCheck As Boolean = False
    ''' <summary>
    ''' Both arrays are Nothing until assigned or ReDim'd, so reading them earlier throws.
    ''' </summary>
    Dim ListOfStudentsToPrint() As Integer

    Dim ClassToPrintIndx As Integer = 0
    Dim ListOfClassesToPrint() As String

    Dim PageToPrint As Integer = 0

    ''' <summary>
    ''' Has no initializer, so it starts at 0, the Integer default.
    ''' </summary>
    Dim PrintingDiplomaOrAnalytikh As Integer

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so added constructor code belongs after this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base Dispose run even if disposing components throws.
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.rtxtActivities = New System.Windows.Forms.RichTextBox()
        Me.lblStudentName = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.chkPrintAllClasses = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdPrint_Student = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdPrint_Student_Symmetoxi = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdPrint_Student_SymmetoxiToVerify = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdPrint_Student_Diploma = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdPrint_Student_Diploma_with_analytikh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_Class = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrint_Class_Grades = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuApprove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuApprove_Disapprove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSearch_Search = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkShowAll
        '
        Me.chkShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(15, 613)
        Me.chkShowAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(236, 24)
        Me.chkShowAll.TabIndex = 35
        Me.chkShowAll.Text = "Εμφάνιση όλων των τμημάτων"
        Me.chkShowAll.UseVisualStyleBackColor = True
        Me.chkShowAll.Visible = False
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvStudents.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(108, 33)
        Me.dgvStudents.Margin = New System.Windows.Forms.Padding(6, 9, 6, 9)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvStudents.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvStudents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStudents.Size = New System.Drawing.Size(354, 566)
        Me.dgvStudents.TabIndex = 34
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Beige
        Me.dgvClasses.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvClasses.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Location = New System.Drawing.Point(15, 33)
        Me.dgvClasses.Margin = New System.Windows.Forms.Padding(6, 9, 6, 9)
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Bisque
        Me.dgvClasses.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClasses.Size = New System.Drawing.Size(81, 566)
        Me.dgvClasses.TabIndex = 33
        '
        'rtxtActivities
        '
        Me.rtxtActivities.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxtActivities.Location = New System.Drawing.Point(471, 56)
        Me.rtxtActivities.Name = "rtxtActivities"
        Me.rtxtActivities.ReadOnly = True
        Me.rtxtActivities.Size = New System.Drawing.Size(758, 543)
        Me.rtxtActivities.TabIndex = 37
        Me.rtxtActivities.Text = ""
        '
        'lblStudentName
        '
        Me.lblStudentName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStudentName.AutoSize = True
        Me.lblStudentName.Location = New System.Drawing.Point(471, 33)
        Me.lblStudentName.Name = "lblStudentName"
        Me.lblStudentName.Size = New System.Drawing.Size(13, 20)
        Me.lblStudentName.TabIndex = 38
        Me.lblStudentName.Text = "."
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Enabled = False
        Me.cmdPrint.Location = New System.Drawing.Point(1106, 605)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(123, 34)
        Me.cmdPrint.TabIndex = 39
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'chkPrintAllClasses
        '
        Me.chkPrintAllClasses.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPrintAllClasses.AutoSize = True
        Me.chkPrintAllClasses.Enabled = False
        Me.chkPrintAllClasses.Location = New System.Drawing.Point(839, 611)
        Me.chkPrintAllClasses.Name = "chkPrintAllClasses"
        Me.chkPrintAllClasses.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkPrintAllClasses.Size = New System.Drawing.Size(261, 24)
        Me.chkPrintAllClasses.TabIndex = 40
        Me.chkPrintAllClasses.Text = "Να Εκτυπωθούν όλα τα τμήματα"
        Me.chkPrintAllClasses.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint, Me.mnuApprove, Me.mnuSearch})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1241, 24)
        Me.MenuStrip1.TabIndex = 42
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuPrint
        '
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdPrint_Student, Me.mnuPrint_Class})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(77, 20)
        Me.mnuPrint.Text = "Εκτύπωση"
        '
        'cmdPrint_Student
        '
        Me.cmdPrint_Student.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdPrint_Student_Symmetoxi, Me.cmdPrint_Student_SymmetoxiToVerify, Me.cmdPrint_Student_Diploma, Me.cmdPrint_Student_Diploma_with_analytikh})
        Me.cmdPrint_Student.Name = "cmdPrint_Student"
        Me.cmdPrint_Student.Size = New System.Drawing.Size(118, 22)
        Me.cmdPrint_Student.Text = "Ατομικά"
        '
        'cmdPrint_Student_Symmetoxi
        '
        Me.cmdPrint_Student_Symmetoxi.Name = "cmdPrint_Student_Symmetoxi"
        Me.cmdPrint_Student_Symmetoxi.Size = New System.Drawing.Size(505, 22)
        Me.cmdPrint_Student_Symmetoxi.Text = "Αναλυτική Κατάσταση Συμμετοχής Έτους"
        '
        'cmdPrint_Student_SymmetoxiToVerify
        '
        Me.cmdPrint_Student_SymmetoxiToVerify.Name = "cmdPrint_Student_SymmetoxiToVerify"
        Me.cmdPrint_Student_SymmetoxiToVerify.Size = New System.Drawing.Size(505, 22)
        Me.cmdPrint_Student_SymmetoxiToVerify.Text = "Αναλυτική Κατάσταση Συμμετοχής Έτους - Για σκοπούς ελέγχου από το μαθητή"
        '
        'cmdPrint_Student_Diploma
        '
        Me.cmdPrint_Student_Diploma.Name = "cmdPrint_Student_Diploma"
        Me.cmdPrint_Student_Diploma.Size = New System.Drawing.Size(505, 22)
        Me.cmdPrint_Student_Diploma.Text = "Δίπλωμα ΔΔΚ"
        '
        'cmdPrint_Student_Diploma_with_analytikh
        '
        Me.cmdPrint_Student_Diploma_with_analytikh.Name = "cmdPrint_Student_Diploma_with_analytikh"
        Me.cmdPrint_Student_Diploma_with_analytikh.Size = New System.Drawing.Size(505, 22)
        Me.cmdPrint_Student_Diploma_with_analytikh.Text = "Δίπλωμα μαζί με Αναλυτική Κατάσταση Συμμετοχής Έτους"
        '
        'mnuPrint_Class
        '
        Me.mnuPrint_Class.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint_Class_Grades})
        Me.mnuPrint_Class.Name = "mnuPrint_Class"
        Me.mnuPrint_Class.Size = New System.Drawing.Size(118, 22)
        Me.mnuPrint_Class.Text = "Τμήμα"
        '
        'mnuPrint_Class_Grades
        '
        Me.mnuPrint_Class_Grades.Name = "mnuPrint_Class_Grades"
        Me.mnuPrint_Class_Grades.Size = New System.Drawing.Size(251, 22)
        Me.mnuPrint_Class_Grades.Text = "Αξιολόγηση Μαθητών Τμήματος"
        '
        'mnuApprove
        '
        Me.mnuApprove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuApprove_Disapprove})
        Me.mnuApprove.Name = "mnuApprove"
        Me.mnuApprove.Size = New System.Drawing.Size(123, 20)
        Me.mnuApprove.Text = "Έγκριση/Απόρριψη"
        Me.mnuApprove.Visible = False
        '
        'mnuApprove_Disapprove
        '
        Me.mnuApprove_Disapprove.Name = "mnuApprove_Disapprove"
        Me.mnuApprove_Disapprove.Size = New System.Drawing.Size(282, 22)
        Me.mnuApprove_Disapprove.Text = "Έγγκριση/Απόρριψη Δραστηριοτήτων"
        '
        'mnuSearch
        '
        Me.mnuSearch.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSearch_Search})
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.Size = New System.Drawing.Size(81, 20)
        Me.mnuSearch.Text = "Διερεύνηση"
        Me.mnuSearch.Visible = False
        '
        'mnuSearch_Search
        '
        Me.mnuSearch_Search.Name = "mnuSearch_Search"
        Me.mnuSearch_Search.Size = New System.Drawing.Size(180, 22)
        Me.mnuSearch_Search.Text = "Διερεύνηση"
        '
        'FrmDDK
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1241, 651)
        Me.Controls.Add(Me.chkPrintAllClasses)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.lblStudentName)
        Me.Controls.Add(Me.rtxtActivities)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.dgvClasses)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(750, 550)
        Me.Name = "FrmDDK"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ΔΔΚ"
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Handlers bound with a Handles clause need these WithEvents fields.
    ''' </summary>
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Both grids use EditProgrammatically and full-row selection, so cell values change only from
    ''' code and a click selects a whole row.
    ''' </summary>
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents dgvClasses As System.Windows.Forms.DataGridView
    Friend WithEvents rtxtActivities As System.Windows.Forms.RichTextBox
    Friend WithEvents lblStudentName As System.Windows.Forms.Label
    ''' <summary>
    ''' cmdPrint and chkPrintAllClasses are created with Enabled False, so neither reacts to the
    ''' user until code sets Enabled to True.
    ''' </summary>
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents chkPrintAllClasses As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPrint_Student As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPrint_Student_Symmetoxi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPrint_Student_SymmetoxiToVerify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPrint_Student_Diploma As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_Class As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_Class_Grades As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPrint_Student_Diploma_with_analytikh As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' mnuApprove and mnuSearch are created hidden, so their sub-items cannot be reached from the
    ''' menu until Visible is set.
    ''' </summary>
    Friend WithEvents mnuApprove As ToolStripMenuItem
    Friend WithEvents mnuApprove_Disapprove As ToolStripMenuItem
    Friend WithEvents mnuSearch As ToolStripMenuItem
    Friend WithEvents mnuSearch_Search As ToolStripMenuItem
End Class
