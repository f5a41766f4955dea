''' <summary>
''' Edits the start and end time of each school period for two timetables (per7 with seven periods,
''' per8 with eight), the school type and the days for the eight-period timetable, all held in the
''' first row of Settings_. Load splits the stored "start-end;start-end;..." strings into two-column
''' arrays and puts each cell into a masked box picked by its name: the third character gives the
''' period and an "e" in the name selects column 1, otherwise column 0. Save checks for blank boxes,
''' rebuilds the same strings, runs one UPDATE per setting, calls CopyTableSettings_ and closes.
''' </summary>
Public Class frmPeriodTimes

    ''' <summary>
    ''' Set True by SetIsDirty on any hooked edit and cleared by Cancel; nothing in this form reads
    ''' it back.
    ''' </summary>
    Public is_Dirty As Boolean = False

    Private Sub frmPeriodTimes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dt As New DataTable
        ' The display text goes in the string column and the integer key in the value column, so
        ' SelectedValue later gives the key that Save writes as SchoolType.
        dt.Columns.Add("Τύπος", System.Type.GetType("System.String"))
        dt.Columns.Add("Κωδικός", System.Type.GetType("System.Int32"))
        Dim row As DataRow
        For Each item In SchoolTypes
            row = dt.NewRow()
            row.Item("Τύπος") = item.Value
            row.Item("Κωδικός") = item.Key
            dt.Rows.Add(row)
        Next

        RemoveHandler cmbSchoolType.SelectedIndexChanged, AddressOf cmbSchoolType_SelectedIndexChanged  'disable the event while filling cmb

        cmbSchoolType.DataSource = dt
        cmbSchoolType.DisplayMember = "Τύπος"
        cmbSchoolType.ValueMember = "Κωδικός"

        ' Only row 0 is read; an empty Settings_ makes vals(0) throw.
        Dim vals = From Settings In Settings_ Select Settings!SchoolType
        cmbSchoolType.SelectedValue = vals(0) 'SchoolType
        AddHandler cmbSchoolType.SelectedIndexChanged, AddressOf cmbSchoolType_SelectedIndexChanged

        Dim vals7 = From Settings In Settings_ Select Settings!per7
        Dim tper7(6, 1) As String
        Dim counter7 As Integer = 0
        ' For example "08:00-08:45;08:50-09:35" gives tper7(0,0)="08:00", tper7(0,1)="08:45",
        ' tper7(1,0)="08:50". Every segment needs a "-" or s7s(1) throws, and more than seven
        ' segments would run past the array.
        Dim s7() As String = Split(vals7(0), ";")
        For Each ss7 As String In s7
            Dim s7s() As String = Split(ss7, "-")
            tper7(counter7, 0) = s7s(0)
            tper7(counter7, 1) = s7s(1)
            counter7 = counter7 + 1
        Next
        Dim x7 As Integer 'δρς εαν να συμπεριλαβουμε το ε ή το ς
        Dim pos7 As Integer
        For Each ctrl As Control In gbLykeio.Controls
            If TypeOf ctrl Is MaskedTextBox Then
                With CType(ctrl, MaskedTextBox)
                    ' InStr returns a position, so any nonzero value counts as True; Save's
                    ' message calls this column the "λήξης" time and column 0 the "έναρξης" time.
                    If InStr(.Name, "e") Then
                        x7 = 1
                    Else
                        x7 = 0
                    End If
                    ' For "mt3e7" Mid gives "3", so pos7 is 2; only single-digit period numbers
                    ' fit this scheme.
                    pos7 = CInt(Mid(.Name, 3, 1)) - 1
                    .Text = tper7(pos7, x7)

                End With
            End If
        Next

        Dim vals8 = From Settings In Settings_ Select Settings!per8

        ' Same parsing as per7 but with eight rows, filling the boxes in gbGymnasio.
        Dim tper8(7, 1) As String
        Dim counter8 As Integer = 0
        Dim s8() As String = Split(vals8(0), ";")
        For Each ss8 As String In s8
            Dim s8s() As String = Split(ss8, "-")
            tper8(counter8, 0) = s8s(0)
            tper8(counter8, 1) = s8s(1)
            counter8 = counter8 + 1
        Next

        Dim x8 As Integer 'δρς εαν να συμπεριλαβουμε το ε ή το ς
        Dim pos8 As Integer
        For Each ctrl As Control In gbGymnasio.Controls
            If TypeOf ctrl Is MaskedTextBox Then
                With CType(ctrl, MaskedTextBox)
                    If InStr(.Name, "e") Then
                        x8 = 1
                    Else
                        x8 = 0
                    End If
                    pos8 = CInt(Mid(.Name, 3, 1)) - 1
                    .Text = tper8(pos8, x8)
                End With
            End If
        Next

        Dim vals_days8 = From Settings In Settings_ Select Settings!days8
        Dim s_days8() As String = Split(vals_days8(0), ";")

        For Each ctrl2 As Control In gbMeres.Controls
            If TypeOf ctrl2 Is CheckBox Then
                Dim chkBox As CheckBox = CType(ctrl2, CheckBox)
                ' A box is ticked only when its caption exactly matches one stored entry; boxes
                ' that match none keep their designer state.
                If s_days8.Contains(chkBox.Text) Then
                    chkBox.Checked = True
                End If
            End If
        Next

        'AddHandler
        AddDirtyEvent(Me)
    End Sub


    ''' <summary>
    ''' Walks the whole control tree, recursing into containers such as the group boxes, and hooks
    ''' text and selection changes to SetIsDirty. It runs at the end of Load, so the values Load
    ''' fills in do not mark the form dirty. CheckBoxes are not hooked.
    ''' </summary>
    Private Sub AddDirtyEvent(ByVal ctrl As Control)
        For Each ctrl_ As Control In ctrl.Controls
            If TypeOf ctrl_ Is TextBox Then
                With CType(ctrl_, TextBox)
                    AddHandler .TextChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf ctrl_ Is ComboBox Then
                With CType(ctrl_, ComboBox)
                    AddHandler .SelectedIndexChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf ctrl_ Is MaskedTextBox Then
                With CType(ctrl_, MaskedTextBox)
                    AddHandler .TextChanged, AddressOf SetIsDirty
                End With
            End If

            If ctrl_.Controls.Count > 0 Then
                AddDirtyEvent(ctrl_)
            End If
        Next
    End Sub


    Private Sub SetIsDirty(ByVal sender As Object, ByVal e As System.EventArgs)
        is_Dirty = True
        ' The suffix is added only once, however many edits follow.
        If Not Strings.Right(Me.Text, 3) = "(*)" Then
            Me.Text = Me.Text & "(*)"
        End If
    End Sub


    ''' <summary>
    ''' Empty body; school-type changes reach is_Dirty only through the SetIsDirty handler that
    ''' AddDirtyEvent attaches.
    ''' </summary>
    Private Sub cmbSchoolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSchoolType.SelectedIndexChanged
    End Sub

    Private Sub MaskedTextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mt1e7.LostFocus, mt2e7.LostFocus, mt3e7.LostFocus, mt4e7.LostFocus, mt5e7.LostFocus, mt6e7.LostFocus, mt7e7.LostFocus, mt1s7.LostFocus, mt2s7.LostFocus, mt3s7.LostFocus, mt4s7.LostFocus, mt5s7.LostFocus, mt6s7.LostFocus, mt7s7.LostFocus, mt1e8.LostFocus, mt2e8.LostFocus, mt3e8.LostFocus, mt4e8.LostFocus, mt5e8.LostFocus, mt6e8.LostFocus, mt7e8.LostFocus, mt8e8.LostFocus, mt1s8.LostFocus, mt2s8.LostFocus, mt3s8.LostFocus, mt4s8.LostFocus, mt5s8.LostFocus, mt6s8.LostFocus, mt7s8.LostFocus, mt8s8.LostFocus
        Dim dt As Date
        Dim mt As MaskedTextBox = CType(sender, MaskedTextBox)
        ' "  :" is the text the code treats as an empty box, which is left alone here and rejected
        ' later by Save.
        If mt.Text = "  :" Then
            Exit Sub
        Else
            Try
                ' CDate parses the typed time and the box is rewritten as two-digit 24-hour
                ' "HH:mm", so Save can rebuild the strings in one format.
                dt = CDate(mt.Text)
                mt.Text = dt.ToString("HH:mm")
            Catch ex As Exception
                ' Detached while the message box and Focus run so that the focus moving does not
                ' call this handler again; it is reattached afterwards.
                RemoveHandler mt.LostFocus, AddressOf MaskedTextBox_LostFocus
                MsgBox("Η τιμή που καταχωρήσατε δεν μπορεί να αναγνωριστεί ως αποδεκτή ώρα. Σημειώστε την ώρα στη μορφή ΩΩ:ΛΛ.", MsgBoxStyle.Information, "Σφάλμα")
                mt.Text = ""
                mt.Focus()
                AddHandler mt.LostFocus, AddressOf MaskedTextBox_LostFocus
            End Try
        End If
    End Sub

    Private Sub EnablePer8()
        gbGymnasio.Enabled = True
        gbMeres.Enabled = True
    End Sub

    Private Sub DisablePer8()
        gbGymnasio.Enabled = False
        gbMeres.Enabled = False
    End Sub
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' SelectedValue is Nothing when no list item is chosen, and Save stops before writing
        ' anything.
        If IsNothing(cmbSchoolType.SelectedValue) Then
            MsgBox("Η τιμή για τον τύπο σχολείου δεν είναι αποδεκτή. Παρακαλώ επιλέξτε μια τιμή από τη λίστα.", MsgBoxStyle.Information, "Σφάλμα")
            Exit Sub
        End If

        'ελεγχοι για κενα πεδια


        For Each Ctrl As Control In gbLykeio.Controls
            ' The first blank box ends Save before any UPDATE runs. The message builds the period
            ' number and the start or end wording from the box name, as Load does.
            If TypeOf Ctrl Is MaskedTextBox Then
                With CType(Ctrl, MaskedTextBox)
                    If .Text = "  :" Then
                        Dim st As String
                        Dim sh As Integer
                        If InStr(.Name, "e") Then
                            st = "λήξης"
                        Else
                            st = "έναρξης"
                        End If
                        sh = CInt(Mid(.Name, 3, 1))
                        MsgBox("Δεν έχετε συμπληρώσει τιμή για τουλάχιστον ένα πεδίο." & vbNewLine & _
                               "Η ώρα " & st & " για την " & sh & "η περίοδο δεν είναι συμπληρωμένη." _
                               & vbNewLine & "Παρακαλώ συμπληρώστε και δοκιμάστε ξανά.", MsgBoxStyle.Information, "Σφάλμα")
                        Exit Sub
                    End If
                End With
            End If
        Next

        For Each Ctrl As Control In gbGymnasio.Controls
            If TypeOf Ctrl Is MaskedTextBox Then
                With CType(Ctrl, MaskedTextBox)
                    If .Text = "  :" Then
                        Dim st As String
                        Dim sh As Integer
                        If InStr(.Name, "e") Then
                            st = "λήξης"
                        Else
                            st = "έναρξης"
                        End If
                        sh = CInt(Mid(.Name, 3, 1))
                        MsgBox("Δεν έχετε συμπληρώσει τιμή για τουλάχιστον ένα πεδίο." & vbNewLine & _
                               "Η ώρα " & st & " για την " & sh & "η περίοδο δεν είναι συμπληρωμένη." _
                               & vbNewLine & "Παρακαλώ συμπληρώστε και δοκιμάστε ξανά.", MsgBoxStyle.Information, "Σφάλμα")
                        Exit Sub
                    End If
                End With
            End If
        Next

        Dim cmd As String
        ' The UPDATE statements have no WHERE clause, so each one sets the column on every
        ' Settings row. SchoolType is written first; if a later CDate on a box's text throws, this
        ' update has already run.
        Dim sType As Integer = CInt(cmbSchoolType.SelectedValue)
        cmd = "UPDATE Settings SET SchoolType = " & sType & ";"
        RunSqlAccessR(cmd, -10, 0)


        'per7
        Dim asT7(6, 1) As String
        For Each Ctrl As Control In gbLykeio.Controls
            If TypeOf Ctrl Is MaskedTextBox Then
                With CType(Ctrl, MaskedTextBox)
                    Dim xa As Integer
                    Dim pos As Integer
                    If InStr(.Name, "e") Then
                        xa = 1
                    Else
                        xa = 0
                    End If
                    pos = CInt(Mid(.Name, 3, 1)) - 1
                    ' Relies on the LostFocus handler having left a parseable time; the text is
                    ' formatted again to "HH:mm".
                    asT7(pos, xa) = CDate(.Text).ToString("HH:mm")
                End With
            End If
        Next

        ' The inner loop adds "-" after both times, Left drops the last "-", then ";" is added.
        ' For ("08:00","08:45") and ("08:50","09:35") this gives "08:00-08:45;08:50-09:35;", and
        ' the final ";" is removed after the loop, which matches what Load splits.
        Dim inPer7 As String = Nothing
        Dim a7, b7 As Integer
        For a7 = 0 To 6
            For b7 = 0 To 1
                inPer7 &= asT7(a7, b7) & "-"
            Next b7
            inPer7 = Strings.Left(inPer7, inPer7.Length - 1)
            inPer7 &= ";"
        Next

        inPer7 = Strings.Left(inPer7, inPer7.Length - 1)

        ' Quoted as a text value; the content comes only from "HH:mm" formatting.
        cmd = "UPDATE Settings SET per7 = '" & inPer7 & "';"
        RunSqlAccessR(cmd, -10, 0)

        'per8
        Dim asT8(7, 1) As String
        ' Builds per8 the same way from gbGymnasio, writing eight rows.
        For Each Ctrl As Control In gbGymnasio.Controls
            If TypeOf Ctrl Is MaskedTextBox Then
                With CType(Ctrl, MaskedTextBox)
                    Dim xa As Integer
                    Dim pos As Integer
                    If InStr(.Name, "e") Then
                        xa = 1
                    Else
                        xa = 0
                    End If
                    pos = CInt(Mid(.Name, 3, 1)) - 1
                    asT8(pos, xa) = CDate(.Text).ToString("HH:mm")
                End With
            End If
        Next

        Dim inPer8 As String = Nothing
        Dim a, b As Integer
        For a = 0 To 7
            For b = 0 To 1
                inPer8 &= asT8(a, b) & "-"
            Next b
            inPer8 = Strings.Left(inPer8, inPer8.Length - 1)
            inPer8 &= ";"
        Next

        inPer8 = Strings.Left(inPer8, inPer8.Length - 1)

        cmd = "UPDATE Settings SET per8 = '" & inPer8 & "';"
        RunSqlAccessR(cmd, -10, 0)

        ' Collects the captions of ticked boxes as "A;B;". The same captions are what Load matches
        ' against days8.
        Dim ischk As String = Nothing

        For Each Ctrl As Control In gbMeres.Controls
            If TypeOf Ctrl Is CheckBox Then
                With CType(Ctrl, CheckBox)
                    If .Checked Then
                        ischk = ischk & .Text & ";"
                    End If
                End With
            End If
        Next

        ' With nothing ticked ischk stays Nothing and an empty string is stored; otherwise the
        ' trailing ";" is cut.
        If IsNothing(ischk) Then
            ischk = ""
        Else
            ischk = Strings.Left(ischk, ischk.Length - 1)
        End If

        cmd = "UPDATE Settings SET days8 = '" & ischk & "';"
        RunSqlAccessR(cmd, -10, 0)

        ' Called only after all four updates have run, just before the form closes.
        CopyTableSettings_()

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Only clears the flag; no setting is written.
        is_Dirty = False
    End Sub
End Class
