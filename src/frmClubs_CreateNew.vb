' Edits one row of tblClubs, or creates a new one when the stored ID is -1. The constructor sets
' that ID, and the Load handler fills the code and name boxes from the existing row. The Save
' button checks the code against other rows before it runs an INSERT or UPDATE built from the two
' boxes. After an insert, the ClubCode column is rewritten with the value held in NewTB.
' Apostrophes are refused as they are typed into the name box.
Partial Public Class frmClubs_CreateNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' -1 marks a new club; any other value is the key of the row being edited.
    ''' </summary>
    Public tblClubsID As Integer = -1

    Public Sub New(ClubID As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' The string is converted implicitly to Integer, so text that is not a whole number fails
        ' here.
        tblClubsID = ClubID
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmClubs_CreateNew_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        LoadCurrentClub()

    End Sub
    Private Sub LoadCurrentClub()

        ' A new club has no row yet, so the boxes keep their designer values.
        If tblClubsID <> -1 Then

            Dim myTable As DataTable

            Dim sqlSt As String

            sqlSt = "SELECT * FROM tblClubs WHERE tblClubsID=" & tblClubsID

            myTable = RunSqlAccessR(sqlSt, -10, 0)

            If myTable.Rows.Count > 0 Then

                txtClubCode.Text = myTable.Rows(0).Item("ClubCode")
                txtClubName.Text = myTable.Rows(0).Item("Name")

            End If

        End If

    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click

        Dim myTable As DataTable
        Dim sqlSt As String
        Dim NewTB As Integer
        Dim newClubCode As String

        newClubCode = txtClubCode.Text

        ' Quotes are doubled so an apostrophe in the code stays inside the SQL literal, and the ID
        ' filter keeps the edited row out of the duplicate check.
        sqlSt = "SELECT * FROM tblClubs WHERE ClubCode='" & Replace(newClubCode, "'", "''") & "' AND tblClubsID<>" & tblClubsID

        myTable = RunSqlAccessR(sqlSt, -10, 0)

        If myTable.Rows.Count = 0 Or tblClubsID = -1 Then

            Dim newClubName As String = txtClubName.Text

            If newClubName <> "" Then

                If tblClubsID = -1 Then

                    sqlSt = "INSERT INTO tblClubs (Name, Descr, MaxSt, Enabled, Visible, Locked, Approved, ContactTeacher, ClubRoom, ClubCode) " & _
                            "VALUES ('" & Replace(newClubName, "'", "''") & "', '', 0, 0, 0, 0, 0, 0, '', '" & Replace(newClubCode, "'", "''") & "')"

                Else

                    sqlSt = "UPDATE tblClubs SET Name = '" & Replace(newClubName, "'", "''") & "', ClubCode = '" & Replace(newClubCode, "'", "''") & "' WHERE tblClubsID=" & tblClubsID

                End If

                ' NewTB starts at 0 and is passed as the second argument; the steps below test its
                ' value afterwards.
                RunSqlAccessR(sqlSt, NewTB, 0)

                If NewTB = 0 And tblClubsID = -1 Then
                    sqlSt = "DELETE FROM tblClubs WHERE tblClubsID=" & NewTB
                    RunSqlAccessR(sqlSt, -10, 0)
                    cmdSave_Click(Nothing, Nothing)
                    Exit Sub
                End If

                If tblClubsID = -1 Then
                    ' For a new club the typed code is replaced by the NewTB number.
                    sqlSt = "UPDATE tblClubs SET ClubCode = '" & NewTB & "' WHERE tblClubsID=" & NewTB
                    RunSqlAccessR(sqlSt, NewTB, 0)
                End If

                MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", MsgBoxStyle.OkOnly, "Αποθήκευση")

                Close()

            Else
                MsgBox("Ο Κωδικός και το όνομα του ομίλου είναι υποχρεωτικά.", MsgBoxStyle.OkOnly, "Ακύρωση")
            End If

        Else

            MsgBox("Υπάρχει ήδη όμιλος με αυτό τον Κωδικό. Παρακαλώ διορθώστε", MsgBoxStyle.OkOnly, "Ακύρωση")

        End If

    End Sub
    Private Sub txtClubName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtClubName.KeyPress

        ' Backspace (character code 8) passes through so the user can still delete text.
        If Asc(e.KeyChar) = 8 Then Return   'backspace allowed

        Dim forbidden As String = "'"

        If forbidden.Contains(e.KeyChar.ToString.ToLower) Then

            MsgBox("Ο χαρακτήρας " & e.KeyChar & " δεν επιτρέπεται να χρησιμοποιηθεί", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
            ' Clearing the character and setting Handled keeps the apostrophe out of the box.
            e.KeyChar = ChrW(0)
            e.Handled = True

        End If

    End Sub

End Class
