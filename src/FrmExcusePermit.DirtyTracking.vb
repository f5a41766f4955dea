' Tracks unsaved edits on the form. AddDirtyEvent walks a control tree and wires each editable
' control's change event to SetIsDirty, which sets is_Dirty and appends an asterisk to the
' caption. ClearSetIsDirty resets the flag and strips that asterisk, so the caption marker and
' is_Dirty stay paired. Controls added after AddDirtyEvent runs are not tracked.
Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recurses depth-first, so controls nested inside panels or group boxes are wired too.
    ''' </summary>
    Private Sub AddDirtyEvent(ByVal ctrl As Control)
        For Each c As Control In ctrl.Controls
            If TypeOf c Is TextBox Then
                With CType(c, TextBox)
                    AddHandler .TextChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is RichTextBox Then
                With CType(c, RichTextBox)
                    AddHandler .TextChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is ComboBox Then
                With CType(c, ComboBox)
                    AddHandler .SelectedIndexChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is DataGridView Then
                With CType(c, DataGridView)
                    AddHandler .CellValueChanged, AddressOf SetIsDirty
                    ' Deleting a row does not raise CellValueChanged, so it needs its own handler.
                    AddHandler .UserDeletedRow, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is RadioButton Then
                With CType(c, RadioButton)
                    AddHandler .CheckedChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is CheckBox Then
                With CType(c, CheckBox)
                    AddHandler .CheckedChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is DateTimePicker Then
                With CType(c, DateTimePicker)
                    AddHandler .ValueChanged, AddressOf SetIsDirty
                End With
            End If

            If TypeOf c Is TreeView Then
                With CType(c, TreeView)
                    AddHandler .AfterCheck, AddressOf SetIsDirty
                End With
            End If

            If c.Controls.Count > 0 Then
                AddDirtyEvent(c)
            End If
        Next
    End Sub

    Private Sub SetIsDirty(sender As System.Object, e As System.EventArgs)
        is_Dirty = True
        Dim sText = Me.Text
        ' The trailing asterisk gates this block, so the caption gets one asterisk and the
        ' locked-editing notice appears at most once until ClearSetIsDirty removes it.
        If Not Microsoft.VisualBasic.Right(sText, 1) = "*" Then
            ' The form is still marked dirty even when saving is disabled.
            If SavePermitDisabled Then
                MessageBox.Show("Η επεξεργασία της Άδειας είναι κλειδωμένη. Επιλέξτε Άνοιγμα για να ανοίξετε την άδεια για επεξεργασία.", "Επεξεργασία", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
            Me.Text = Me.Text & "*"
        End If
    End Sub

    Private Sub ClearSetIsDirty()
        is_Dirty = False
        Dim sText = Me.Text
        If Microsoft.VisualBasic.Right(sText, 1) = "*" Then
            ' Removes only the last character, e.g. "Permit*" becomes "Permit".
            Me.Text = Microsoft.VisualBasic.Left(sText, sText.Length - 1)
        End If
    End Sub

End Class
