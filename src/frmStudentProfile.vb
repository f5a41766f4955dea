' Shows one student's profile: identity labels, absence totals, an absence grid, punishments,
' grades, activities, contact details and photo. The Load event calls LoadStudent, which reads the
' student row by StudentID, fills the name labels and then calls each loader in turn, ending with
' contact details and the picture. StudentID must hold numeric text before the form loads, because
' every query converts it with CInt. LoadStudentPicture reads lblStudentAM, so it must run after
' that label is filled.
Partial Public Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblStudentAM As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblNotClassified As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblExpelled As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblJustifyParent As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblJustifyDoctor As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblJustified As System.Windows.Forms.Label
    Friend WithEvents lblUnjustified As System.Windows.Forms.Label
    Friend WithEvents lblUnc As System.Windows.Forms.Label
    Friend WithEvents lblTotDel As System.Windows.Forms.Label
    Friend WithEvents lbltotAbs As System.Windows.Forms.Label
    Friend WithEvents dgvAbsence5x As System.Windows.Forms.DataGridView
    Friend WithEvents pbStudentImage As System.Windows.Forms.PictureBox
    Friend WithEvents rtbContactDetails As System.Windows.Forms.RichTextBox

    ' Set by the caller (frmMain) from the menu item's Tag before ShowDialog.
    Public StudentID As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmStudentProfile_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        LoadStudent()

    End Sub

    Private Sub LoadStudent()
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String
        Dim dt As DataTable
        'είσοδος στοιχείων μαθητή

        sql = "SELECT StudentID, AM, LastName, FirstName, Class FROM Students WHERE StudentID= " & CInt(StudentID)
        Dim NewClass As String
        dt = RunSqlAccessR(sql, -10, 0)
        lblStudentAM.Text = dt.Rows(0).Item("AM")
        ' Each name label's Left is set from the right edge of the label before it, after that
        ' label's text is set, so AM, last name and first name sit one after another.
        lblLastName.Left = lblStudentAM.Left + lblStudentAM.Width
        lblLastName.Text = dt.Rows(0).Item("LastName")
        lblFirstName.Left = lblLastName.Left + lblLastName.Width
        lblFirstName.Text = dt.Rows(0).Item("FirstName")
        CalculateTotals()
        ' The grid is bound directly to whatever table Calculate5x returns.
        dgvAbsence5x.DataSource = Calculate5x()
        'φόρτωση ποινών
        LoadDgvPunishment()
        LoadGrades()
        LoadActivities()

        'Εντολή για να μεταφέρουμε τα στοιχεία απο το frmExcusePermit

        sql = "SELECT [Class] FROM Students WHERE StudentID=" & CInt(StudentID) & ""

        ' This second query reads only Class. Contact details are loaded only when a row comes
        ' back, so an empty result leaves the rich text box untouched.
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then
            NewClass = dt.Rows(0).Item("Class")
            LoadContactDetails(lblStudentAM.Text, NewClass, lblFirstName.Text, lblLastName.Text)
        End If

        lblFirstName.Select()

        LoadStudentPicture()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub LoadContactDetails(ByVal AM As String,
                                   ByVal stClass As String,
                                   ByVal FirstName As String,
                                   ByVal LastName As String)

        ' The FrmExcusePermit field now refers to this form's rich text box, so any code there
        ' that works through that field acts on this box. The box is cleared first so text from an
        ' earlier student does not remain.
        FrmExcusePermit.rtbContactDetails_In_Out = rtbContactDetails
        FrmExcusePermit.rtbContactDetails_In_Out.Clear()
        FrmExcusePermit.GetDetails(AM, stClass, FirstName, LastName)

    End Sub

    Private Sub LoadStudentPicture()

        Dim sql As String
        Dim dt As DataTable

        ' The AM text is converted with CDbl, so non-numeric text raises an error here. An AM of
        ' zero skips the photo lookup entirely.
        If CDbl(lblStudentAM.Text) = 0 Then
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The picture stays hidden unless an image is decoded. It also stays hidden when Photo is
        ' DBNull or no row is found.
        pbStudentImage.Visible = False

        sql = "SELECT Class, AM, LastName, FirstName, Photo FROM Students WHERE StudentID= " & CInt(StudentID)
        dt = RunSqlAccessR(sql, -10, 0)

        If dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows(0).Item("Photo")) = False Then
                Dim imageByteArray = DirectCast(dt.Rows(0).Item("Photo"), Byte())

                If imageByteArray IsNot Nothing Then
                    Using ms = New System.IO.MemoryStream(imageByteArray, 0, imageByteArray.Length)
                        ms.Write(imageByteArray, 0, imageByteArray.Length)
                        Using img = System.Drawing.Image.FromStream(ms, True)
                            ' Image.FromStream needs its stream open for the image's lifetime.
                            ' Copying into a new Bitmap lets both the stream and img be disposed
                            ' right away.
                            pbStudentImage.BackgroundImage = New System.Drawing.Bitmap(img)
                        End Using
                    End Using
                    pbStudentImage.Visible = True
                End If
            Else
                pbStudentImage.BackgroundImage = Nothing
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CalculateTotals()
        Me.Cursor = Cursors.WaitCursor
        Dim sum As New List(Of Integer)

        ' The result is read by index up to 8, so the list needs at least nine entries. Indexes 2
        ' and 4 are not shown here.
        sum = CalculateAbsenceTotals(CInt(StudentID), Nothing, Date.MinValue, Date.MinValue)

        lbltotAbs.Text = sum(0)
        lblTotDel.Text = sum(1)
        lblUnc.Text = sum(3)
        lblUnjustified.Text = sum(5)
        lblExpelled.Text = sum(6)
        lblJustifyDoctor.Text = sum(7)
        lblJustifyParent.Text = sum(8)
        ' Justified is doctor plus parent. For example, sum(0)=20, sum(7)=5 and sum(8)=3 give 8
        ' justified and 20-5-3=12 not classified.
        lblJustified.Text = sum(7) + sum(8)
        lblNotClassified.Text = sum(0) - sum(7) - sum(8)

        'οριοθέτηση αλλαγής μεγέθους των labels 
        lblJustifyDoctor.Left = Label13.Left + Label13.Width
        ' Labels are chained left to right (Label13, doctor, Label15, parent, Label14, expelled,
        ' Label17), so each position depends on the one set just before it.
        Label15.Left = lblJustifyDoctor.Left + lblJustifyDoctor.Width
        lblJustifyParent.Left = Label15.Left + Label15.Width
        Label14.Left = lblJustifyParent.Left + lblJustifyParent.Width
        lblExpelled.Left = Label14.Left + Label14.Width
        Label17.Left = lblExpelled.Left + lblExpelled.Width

        Me.Cursor = Cursors.Default
    End Sub
End Class
