' Lets the user pick a class, or all of them, and a date, then prints or previews an absence sheet
' for that date. cmdPrint_Click merges that date's TaughtMaterial rows into the shared
' TaughtMaterial_ table and drops its last column and any duplicate rows. It then either calls
' PrintAbsenceLandscape or, when ClassTeacher is not 1, has DecideOrario choose a seven- or
' eight-period timetable before calling PrintAbsence. The fields orario, NoOfPer, LastRecID,
' StartPeriod and Teachers2Print carry state from these methods into the PrintPage handler.
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPrintClassAbsenceSheet
    Inherits System.Windows.Forms.Form

    'DEFINE THE NEW ORARIO AND PERIODS
    Private orario(,) As String
    ''' <summary>
    ''' Number of periods in orario, taken as half its element count because each row holds two
    ''' strings.
    ''' </summary>
    Private NoOfPer As Integer
    'END---DEFINE THE NEW ORARIO AND PERIODS

    Private LastRec1 As Integer = 0
    Private StartPeriod As Integer = 1
    ''' <summary>
    ''' Names the page handler prints, in order; Nothing means none were collected.
    ''' </summary>
    Private Teachers2Print() As String
    Private LastRecID As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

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
        Me.cbClass = New System.Windows.Forms.ComboBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblSelectTitle = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbPrintAll = New System.Windows.Forms.CheckBox()
        Me.cbOnly7Period = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cbClass
        '
        Me.cbClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClass.FormattingEnabled = True
        Me.cbClass.Location = New System.Drawing.Point(187, 9)
        Me.cbClass.Name = "cbClass"
        Me.cbClass.Size = New System.Drawing.Size(121, 28)
        Me.cbClass.TabIndex = 0
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(187, 47)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(297, 26)
        Me.DateTimePicker1.TabIndex = 1
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(378, 93)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(106, 29)
        Me.cmdPrint.TabIndex = 2
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(16, 93)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(95, 29)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Έξοδος"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblSelectTitle
        '
        Me.lblSelectTitle.AutoSize = True
        Me.lblSelectTitle.Location = New System.Drawing.Point(52, 12)
        Me.lblSelectTitle.Name = "lblSelectTitle"
        Me.lblSelectTitle.Size = New System.Drawing.Size(129, 20)
        Me.lblSelectTitle.TabIndex = 4
        Me.lblSelectTitle.Text = "Επιλέξτε Τμήμα:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(169, 20)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Επιλέξτε Ημερομηνία:"
        '
        'cbPrintAll
        '
        Me.cbPrintAll.AutoSize = True
        Me.cbPrintAll.Location = New System.Drawing.Point(314, 12)
        Me.cbPrintAll.Name = "cbPrintAll"
        Me.cbPrintAll.Size = New System.Drawing.Size(148, 24)
        Me.cbPrintAll.TabIndex = 6
        Me.cbPrintAll.Text = "Όλα τα τμήματα"
        Me.cbPrintAll.UseVisualStyleBackColor = True
        '
        'cbOnly7Period
        '
        Me.cbOnly7Period.AutoSize = True
        Me.cbOnly7Period.Enabled = False
        Me.cbOnly7Period.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cbOnly7Period.Location = New System.Drawing.Point(314, 29)
        Me.cbOnly7Period.Name = "cbOnly7Period"
        Me.cbOnly7Period.Size = New System.Drawing.Size(210, 19)
        Me.cbOnly7Period.TabIndex = 7
        Me.cbOnly7Period.Text = "που έχουν μάθημα την 7η περίοδο"
        Me.cbOnly7Period.UseVisualStyleBackColor = True
        Me.cbOnly7Period.Visible = False
        '
        'frmPrintClassAbsenceSheet
        '
        Me.AcceptButton = Me.cmdPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(499, 137)
        Me.Controls.Add(Me.cbOnly7Period)
        Me.Controls.Add(Me.cbPrintAll)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblSelectTitle)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.cbClass)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.Name = "frmPrintClassAbsenceSheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Εκτύπωση Απουσιολογίου τμήματος"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbClass As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblSelectTitle As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbPrintAll As System.Windows.Forms.CheckBox
    Friend WithEvents cbOnly7Period As System.Windows.Forms.CheckBox

    Private Sub DecideOrario()
        Dim sql As String
        Dim dt As DataTable

        'DEFINE THE NEW ORARIO AND PERIODS
        sql = "EXEC DecideOrario"
        ' Only the first result row is read, for its per7, per8 and days8 columns.
        dt = RunSqlAccessR(sql, -10, 0)

        Dim per7orario(6, 1) As String
        Dim i As Integer
        i = 0
        Dim TempArrayPeriods() As String
        ' per7 holds "a-b" entries separated by semicolons; each must contain a "-" and at most
        ' seven fit the 7x2 array.
        TempArrayPeriods = Split(dt.Rows(0)("per7"), ";")
        For Each row As String In TempArrayPeriods
            Dim per As String()
            per = Split(row, "-")
            per7orario(i, 0) = per(0)
            per7orario(i, 1) = per(1)
            i += 1
        Next

        ' Same parsing as above, with up to eight entries for the eight-period timetable.
        Dim per8orario(7, 1) As String
        i = 0
        TempArrayPeriods = Split(dt.Rows(0)("per8"), ";")
        For Each row As String In TempArrayPeriods
            Dim per As String()
            per = Split(row, "-")
            per8orario(i, 0) = per(0)
            per8orario(i, 1) = per(1)
            i += 1
        Next

        Dim TempArrayDays() As String
        TempArrayDays = Split(dt.Rows(0)("days8"), ";")

        ' The eight-period timetable is used only when the chosen date's weekday name appears in
        ' the days8 list.
        If TempArrayDays.Contains(CStr(GetDayNameByDate(DateTimePicker1.Value))) Then
            orario = per8orario
        Else
            orario = per7orario
        End If

        ' Example: an 8x2 array has Length 16, so NoOfPer is 8; a 7x2 array gives 14 and 7.
        NoOfPer = Int(orario.Length / 2)
    End Sub

    'PRINT BUTTON
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Cursor = Cursors.WaitCursor

        Dim sql As String = "SELECT * FROM TaughtMaterial WHERE Dte ='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "';"
        ' Keying on ID makes Merge update rows that share an ID instead of adding them again.
        TaughtMaterial_.PrimaryKey = New DataColumn() {TaughtMaterial_.Columns("ID")}
        TaughtMaterial_.Merge(RunSqlAccessR(sql, -10, 0))

        Dim Cols(0) As String
        Dim i As Integer = 0
        For Each c As DataColumn In TaughtMaterial_.Columns
            ReDim Preserve Cols(i)
            Cols(i) = c.ColumnName
            i += 1
        Next

        Dim Cols2() As String
        ' Cols2 keeps every column but the last; with 5 columns the upper bound is 3, giving 4
        ' names.
        ReDim Cols2(Cols.Length - 2)
        For i = 0 To Cols2.Length - 1
            Cols2(i) = Cols(i)
        Next

        ' The distinct copy over those columns replaces the shared table.
        TaughtMaterial_ = TaughtMaterial_.DefaultView.ToTable(True, Cols2)
        If ClassTeacher = 1 Then
            LastRec1 = 0
            PrintAbsenceLandscape()
        Else
            DecideOrario()
            PrintAbsence()
        End If
        Cursor = Cursors.Default
    End Sub

    Sub PrintAbsence()
        ' Resets per-job state so a second print from the same form starts from the beginning.
        LastRecID = 0
        StartPeriod = 1
        Teachers2Print = Nothing

        'Set up the printing
        Dim prtdoc As PrintDocument = New PrintDocument
        AddHandler prtdoc.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Resets the record counter at the start of each print run, so preview and printing both
        ' begin at the first record.
        AddHandler prtdoc.BeginPrint, Sub(s, ev) LastRecID = 0

        'Set Page and margin
        Dim prtdlg As PrintDialog = New PrintDialog

        Dim result As DialogResult
        ' Picks A4 if the printer offers it; otherwise the default paper size stays.
        For i As Integer = 0 To prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = PaperKind.A4 Then
                prtdoc.DefaultPageSettings.PaperSize = prtdoc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 is about half an inch.
        prtdoc.DefaultPageSettings.Margins.Left = 54
        prtdoc.DefaultPageSettings.Margins.Right = 54
        prtdoc.DefaultPageSettings.Margins.Top = 50
        prtdoc.DefaultPageSettings.Margins.Bottom = 50

        prtdlg.Document = prtdoc
        ' Any result other than OK, including Cancel, leads to a preview below rather than to
        ' nothing.
        result = prtdlg.ShowDialog()
        'END OF---Set up the printing

        If cbPrintAll.Checked Then
            ' All-classes mode: distinct full names with a non-empty PMP, sorted by name.
            Dim teach = (From Teachers In Teachers_
                   Where Teachers("PMP") <> ""
                   Order By Teachers("FullName")
                   Select Teachers("FullName")).Distinct()

            For Each te As String In teach
                ' A name is kept only if at least one Absence row has it as Teacher.
                Dim HasAbsence As Boolean = (From Absence In Absence_
                       Where Absence("Teacher") = te
                       Select Absence("StudentID")).Count > 0

                If HasAbsence Then
                    If IsNothing(Teachers2Print) Then
                        ReDim Teachers2Print(0)
                        Teachers2Print(0) = te
                    Else
                        ' Grows the array by one element, keeping existing names, and stores the
                        ' new name last.
                        ReDim Preserve Teachers2Print(Teachers2Print.Length)
                        Teachers2Print(Teachers2Print.Length - 1) = te
                    End If
                End If
            Next
        Else
            ' Teachers2Print was cleared above, so this branch always takes the first case and
            ' holds just the selected class.
            If IsNothing(Teachers2Print) Then
                ReDim Teachers2Print(0)
                Teachers2Print(0) = cbClass.Text
            Else
                ReDim Preserve Teachers2Print(Teachers2Print.Length)
                Teachers2Print(Teachers2Print.Length - 1) = cbClass.Text
            End If
        End If

        ' An empty list means nothing to print, so the job stops with a message.
        If IsNothing(Teachers2Print) Then
            MsgBox("Δεν έχουν καταχωριστεί απουσίες από κανένα καθηγητή." & vbCrLf & "Η εκτύπωση δεν μπορεί να συνεχίσει.", MsgBoxStyle.Information, "Καμία καταχώρηση")
            Exit Sub
        End If

        If result = DialogResult.OK Then
            'Print
            prtdoc.Print()
        Else
            Dim prevdlg As PrintPreviewDialog = New PrintPreviewDialog
            prevdlg.Document = prtdoc
            prevdlg.ShowDialog()
            ' The preview dialog is disposed once closed.
            prevdlg.Dispose()
        End If
    End Sub
End Class
