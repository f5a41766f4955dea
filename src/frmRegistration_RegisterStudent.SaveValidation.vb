' Validates the student registration form before a save, asks about unsaved changes when the form
' closes, colours the form in testing mode and tidies blank student records.
' ValidateDataBeforeSaving runs its checks in a fixed order and returns False at the first one
' that fails, usually after a warning box. It returns True only when every check passes. It reads
' the three registration tabs and queries the database through RunSqlAccessR. The closing handler
' depends on is_Dirty and SaveChanges from elsewhere in the class, and DeleteEmptyRows removes
' all-blank student rows and turns NULL phone numbers into empty strings.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    Private Function ValidateDataBeforeSaving()

        ' RemoveInvalidCharacters runs before any check, so every check below reads the control
        ' text as that routine leaves it.
        RemoveInvalidCharacters(Me)

        Dim ValidationCheck As Boolean = True
        'CHECK REGISTRATION NUMBER
        Dim dtStudentTable As DataTable
        Dim strSQL As String
        ' The AM is the first non-empty of the three registration-number boxes; for example, boxes
        ' "", "1234", "" give MyAM = "1234". If all three are empty, MyAM is "" and the next check
        ' stops the save.
        Dim MyAM As String = If(txtRegistrationNumber.Text <> "", txtRegistrationNumber.Text, If(txtRegistrationNumber2.Text <> "", txtRegistrationNumber2.Text, txtRegistrationNumber3.Text))

        If MyAM = "" Then
            MessageBox.Show("Δεν έχετε συμπληρώσει τον ΑΜ." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If
        ' The numeric check comes before MyAM is put unquoted into the duplicate-AM query below.
        If IsNumeric(MyAM) = False Then
            MessageBox.Show("Ο ΑΜ πρέπει να είναι αριθμός." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If
        ' VB's And binds tighter than Or, so each line tests one box. A box fails only if it is
        ' non-empty and differs from MyAM; for example, "1234", "1235", "" fails on the second
        ' box, while empty boxes are ignored.
        If txtRegistrationNumber.Text <> "" And MyAM <> txtRegistrationNumber.Text Or
            txtRegistrationNumber2.Text <> "" And MyAM <> txtRegistrationNumber2.Text Or
            txtRegistrationNumber3.Text <> "" And MyAM <> txtRegistrationNumber3.Text Then
            MessageBox.Show("Έχετε καταχωρήσει διαφορετικό ΑΜ σε κάποια από τις τρεις εγγραφές. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If
        ' IsAMValid is called only after the format checks pass; when it returns False, no message
        ' is shown here.
        If IsAMValid() = False Then Return False

        strSQL = "SELECT tblRegistration_StudentsID FROM tblRegistration_Students WHERE AM=" & MyAM
        dtStudentTable = RunSqlAccessR(strSQL, -10, 0)

        ' An AM counts as taken only when its first matching row belongs to a different student
        ' ID. Re-saving a student whose own row holds that AM passes this check.
        If dtStudentTable.Rows.Count > 0 AndAlso dtStudentTable.Rows(0).Item("tblRegistration_StudentsID") <> _StudentID Then
            MessageBox.Show("Ο αριθμός μητρώου που έχετε πληκτρολογήσει χρησιμοποιείται ήδη. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'CHECK SEX
        If cmbSex.Text = "" Then
            MessageBox.Show("Δεν έχετε επιλέξει φύλο. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'CHECK DISPLACED REFFERAL
        If rbRefYes.Checked And txtRefFrom.Text = "" Then
            MessageBox.Show("Έχετε δηλώσε ότι ο μαθητής είναι εκτοπισμένος αλλά δεν έχετε δηλώσε από που. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'CHECK ADDRESS
        If txtHomeAddress.Text = "" Or txtPostCode.Text = "" Or txtTownVillage.Text = "" Then
            MessageBox.Show("Δεν έχετε συμπληρώσει σωστά τη διεύθυνση. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'CHECK SMS CHECKBOXES
        If cbFather.Checked = False And cbMother.Checked = False And cbNoSMS.Checked = False Then
            MessageBox.Show("Δεν έχετε επιλέξει τηλέφωνο για αποστολή SMS. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'CHECK GRADES
        If (txtFinalGrade.Text <> "" And IsNumeric(txtFinalGrade.Text) = False) Or
            (txtFinalGrade2.Text <> "" And IsNumeric(txtFinalGrade2.Text) = False) Or
            (txtFinalGrade3.Text <> "" And IsNumeric(txtFinalGrade3.Text) = False) Then
            MessageBox.Show("Ο βαθμός έτους πρέπει να είναι ακαίρεος ή δεκαδικός αριθμός (π.χ. 19 ή 19,3 ή 19.3. ΟΧΙ 19 3/12). Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End If

        'CHECK CLASS and GROUP
        Dim Greek() As String = New String() {"Α", "Β", "Γ"}
        Dim English() As String = New String() {"A", "B", "Γ"}
        Dim Numbers() As String = New String() {"1", "2", "3"}

        ' The class is the first character of the combo text and the group is the last; for
        ' example, "Β2" gives class "Β" and group "2".
        Dim [CLass] As String = Microsoft.VisualBasic.Left(cmbClass.Text, 1)
        Dim Group As String = Microsoft.VisualBasic.Right(cmbClass.Text, 1)
        Dim Class2 As String = Microsoft.VisualBasic.Left(cmbClass2.Text, 1)
        Dim Group2 As String = Microsoft.VisualBasic.Right(cmbClass2.Text, 1)
        Dim Class3 As String = Microsoft.VisualBasic.Left(cmbClass3.Text, 1)
        Dim Group3 As String = Microsoft.VisualBasic.Right(cmbClass3.Text, 1)

        ' For each combo, the condition holds only when the first character is in neither letter
        ' list and the last character is not "1", "2" or "3". "Β2" does not trigger it. An empty
        ' combo gives "" for both parts, matches no list, and so does trigger it.
        If ((Greek.Contains([CLass]) = False And English.Contains([CLass]) = False And Numbers.Contains(Group) = False) Or
            ((Greek.Contains(Class2) = False And English.Contains(Class2) = False And Numbers.Contains(Group2) = False)) Or
            ((Greek.Contains(Class3) = False And English.Contains(Class3) = False And Numbers.Contains(Group3) = False))) Then

            'ΤΟΤΕ ΕΙΤΕ ΜΠΑΜΕ ΣΤΟ ΓΥΜΝΑΣΙΟ 
            Dim HigschoolNextYear As Boolean = False

            ' Each combo text is looked up as an exact Class value, with single quotes doubled for
            ' the SQL literal. Any text with no matching row sets HigschoolNextYear.
            Dim strSQL0 As String = "SELECT Class FROM tblRegistration_Registration WHERE Class='" & Replace(cmbClass.Text, "'", "''") & "'"
            Dim dtClass As DataTable = RunSqlAccessR(strSQL0, -10, 0)
            If dtClass.Rows.Count = 0 Then
                HigschoolNextYear = True
            End If

            strSQL0 = "SELECT Class FROM tblRegistration_Registration WHERE Class ='" & Replace(cmbClass2.Text, "'", "''") & "'"
            dtClass = RunSqlAccessR(strSQL0, -10, 0)
            If dtClass.Rows.Count = 0 Then
                HigschoolNextYear = True
            End If

            strSQL0 = "SELECT Class FROM tblRegistration_Registration WHERE Class ='" & Replace(cmbClass3.Text, "'", "''") & "'"
            dtClass = RunSqlAccessR(strSQL0, -10, 0)
            If dtClass.Rows.Count = 0 Then
                HigschoolNextYear = True
            End If
        End If

        Dim MyAMStr As String
        ' This reads the AM already stored for this student ID, which may differ from the AM typed
        ' on the form.
        strSQL = "SELECT AM FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        dtStudentTable = RunSqlAccessR(strSQL, -10, 0)

        ' The default is "0", so a student with no stored row, such as a new one, matches no
        ' previous-year registration below.
        MyAMStr = 0

        If dtStudentTable.Rows.Count > 0 Then
            MyAMStr = dtStudentTable.Rows(0).Item("AM")
        End If

        ' The year comes from the database server's date, not the local clock. If that year is Y,
        ' SchoolYear1 is "Y-(Y+1)" for the current year and SchoolYear2 is "(Y-1)-Y" for the
        ' previous one.
        Dim SchoolYear As Integer = GetDateTimeFromSQLServer.Year
        Dim SchoolYear1 As String = SchoolYear & "-" & SchoolYear + 1
        Dim SchoolYear2 As String = SchoolYear - 1 & "-" & SchoolYear

        ' This finds the stored AM's registration in the previous school year, whether that year
        ' is recorded in SchoolYear or in reSchoolYear.
        strSQL = "SELECT OMP, reOMP FROM tblRegistration_Registration WHERE AM='" & MyAMStr & "' AND (SchoolYear='" & SchoolYear2 & "' OR reSchoolYear='" & SchoolYear2 & "')"

        Dim tblNameStYear As String = ""
        Dim tblNameRegist As String = ""
        Dim TPage As TabPage = Nothing
        Dim MyIsIt As Boolean = False
        Dim dt1 As DataTable = RunSqlAccessR(strSQL, -10, 0)

        Dim myOMP As String = txtOMP.Text

        If dt1.Rows.Count > 0 Then
            ' Tabs are visited from 3 down to 1. Each case picks that tab's page and group boxes.
            ' Tab 1's controls carry no numeric suffix, which is why i2 is "" there.
            For i As Integer = 3 To 1 Step -1
                Dim i2 As String = i
                Select Case i
                    Case 1
                        i2 = ""
                        tblNameStYear = "GroupBox12"
                        tblNameRegist = "GroupBox13"
                        TPage = TabControl1.TabPages("TabPage4")
                    Case 2
                        i2 = i
                        tblNameStYear = "GroupBox16"
                        tblNameRegist = "GroupBox15"
                        TPage = TabControl1.TabPages("TabPage5")
                    Case 3
                        i2 = i
                        tblNameStYear = "GroupBox18"
                        tblNameRegist = "GroupBox17"
                        TPage = TabControl1.TabPages("TabPage6")
                End Select

                Dim txtStYear As TextBox = TPage.Controls(tblNameStYear).Controls("txtSchoolYear" & i2)
                Dim txtRecNo As TextBox = TPage.Controls(tblNameStYear).Controls("txtReceiptNo" & i2)

                Dim TxtreSchoolYear As TextBox = TPage.Controls(tblNameRegist).Controls("txtreSchoolYear" & i2)
                Dim TxtreReceiptNo As TextBox = TPage.Controls(tblNameRegist).Controls("txtreReceiptNo" & i2)

                ' A tab counts only if it has a receipt number and its school year equals the
                ' current SchoolYear1. Only the first previous-year row's OMP is compared with the
                ' form's OMP.
                If txtRecNo.Text <> "" And txtStYear.Text = SchoolYear1 Then
                    If Not IsDBNull(dt1.Rows(0).Item("OMP")) AndAlso dt1.Rows(0).Item("OMP") <> "" Then
                        If myOMP = dt1.Rows(0).Item("OMP") Then
                            Dim d As String = "SELECT CardToPrint FROM Settings"
                            Dim dtCardToPrint As DataTable = RunSqlAccessR(d, -10, 0)
                            ' When Settings has no row, rc stays 3 and the same-OMP rule applies.
                            ' Only rc values 5, 6 and 7 skip the rule.
                            Dim rc As Integer = 3

                            If dtCardToPrint.Rows.Count > 0 Then
                                rc = dtCardToPrint.Rows(0).Item("CardToPrint")
                            End If

                            If rc <> 5 And rc <> 6 And rc <> 7 Then
                                MessageBox.Show("Η ΌΜΠ/Κατεύθυνση/Ειδικότητα είναι ίδια με την προηγούμενη τάξη. Παρακαλώ διορθώστε." & vbCrLf & "Η Αποθήκευση δεν μπορεί να προχωρήσει.", "Αδύνατη Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Return ValidationCheck

    End Function

    ''' <summary>
    ''' Yes saves and then lets the form close, No closes and discards the changes, and Cancel keeps
    ''' the form open. This handler does not look at SaveChanges' outcome before the close goes
    ''' ahead.
    ''' </summary>
    Private Sub FrmRegistration_RegisterStudent_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If is_Dirty Then
            Dim res As DialogResult
            res = MessageBox.Show("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf & "Θέλετε να αποθηκεύσετε τις αλλαγές;", "Αποθήκευση αλλαγών", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If res = Windows.Forms.DialogResult.Yes Then
                SaveChanges()
            ElseIf res = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SetColour()
        ' In testing mode the user is warned and the background turns red. Otherwise the default
        ' control colour is restored, so calling this again after testing mode changes updates the
        ' look.
        If TestingEnabled() Then
            MessageBox.Show("Το πρόγραμμα εγγραφών βρίσκεται σε κατάσταση δοκιμών. Με την αναίρεση της δοκιμαστικής λειτουργίας οι αλλαγές που κάνετε θα διαγραφούν", "Δοκιμαστική Περίοδος", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.BackColor = System.Drawing.Color.Red
        Else
            Me.BackColor = System.Windows.Forms.Control.DefaultBackColor
        End If
    End Sub

    Private Sub DeleteEmptyRows()

        Dim strSQL As String
        ' Only rows whose listed fields all equal the empty string are deleted. A row holding NULL
        ' in any of those fields does not match '=' and is kept.
        strSQL = "DELETE FROM tblRegistration_Students WHERE ID='' AND Sex='' AND LastName='' AND FirstName='' AND FatherName='' AND MotherName='' AND StMobNo='' AND F_MobPhone='' AND M_MobPhone=''"
        RunSqlAccessR(strSQL, -10, 0)

        ' These updates run after the delete, so rows whose phone fields were NULL become
        ' matchable by the delete only on a later call.
        strSQL = "UPDATE tblRegistration_Students SET StMobNo = '' WHERE StMobNo IS NULL;"
        RunSqlAccessR(strSQL, -10, 0)

        strSQL = "UPDATE tblRegistration_Students SET F_MobPhone = '' WHERE F_MobPhone IS NULL;"
        RunSqlAccessR(strSQL, -10, 0)

        strSQL = "UPDATE tblRegistration_Students SET M_MobPhone = '' WHERE M_MobPhone IS NULL;"
        RunSqlAccessR(strSQL, -10, 0)

    End Sub

End Class
