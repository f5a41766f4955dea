Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exposes the Integer ID as a String, so assigning text that is not a whole number throws a
    ''' cast error rather than storing it.
    ''' </summary>
    Property StudentID As String
        Get
            Return _StudentID
        End Get
        Set(ByVal value As String)
            _StudentID = value
        End Set
    End Property
    ' dirty state of form
    ''' <summary>
    ''' Attaches the dirty handler to every input control nested anywhere under ctrl. Controls added
    ''' after this call are not tracked, and calling it twice attaches the handler twice.
    ''' </summary>
    Private Sub AddDirtyEvent(ByVal ctrl As Control)
        For Each c As Control In ctrl.Controls
            If TypeOf c Is TextBox Then
                Dim txt As TextBox = c
                AddHandler txt.TextChanged, AddressOf SetIsDirty
            End If
            If TypeOf c Is ComboBox Then
                Dim cbo As ComboBox = c
                AddHandler cbo.SelectedIndexChanged, AddressOf SetIsDirty
            End If
            If TypeOf c Is DataGridView Then
                Dim dgv As DataGridView = c
                AddHandler dgv.CellValueChanged, AddressOf SetIsDirty
                AddHandler dgv.UserDeletedRow, AddressOf SetIsDirty
            End If
            If TypeOf c Is RadioButton Then
                Dim rdo As RadioButton = c
                AddHandler rdo.CheckedChanged, AddressOf SetIsDirty
            End If
            If TypeOf c Is CheckBox Then
                Dim chk As CheckBox = c
                AddHandler chk.CheckedChanged, AddressOf SetIsDirty
            End If
            If TypeOf c Is DateTimePicker Then
                Dim dtp As DateTimePicker = c
                AddHandler dtp.ValueChanged, AddressOf SetIsDirty
            End If
            ' recursive
            If c.Controls.Count > 0 Then
                ' Recurse so that controls inside panels, group boxes and tabs are also covered.
                AddDirtyEvent(c)
            End If
        Next
    End Sub
    Private Sub SetIsDirty(ByVal sender As Object, ByVal e As EventArgs)
        is_Dirty = True
        ' show * in form's caption
        Dim strText As String = Me.Text
        ' Only one asterisk is ever added, however many change events fire.
        If Not Strings.Right(strText, 1) = "*" Then
            Me.Text = Me.Text & "*"
        End If
    End Sub
    Private Sub ClearSetIsDirty()
        is_Dirty = False
        ' remove * from form's caption
        Dim strText As String = Me.Text
        ' Removes any trailing asterisk, e.g. "Register*" becomes "Register", even if the title
        ' already ended with "*" before any edit.
        If Strings.Right(strText, 1) = "*" Then
            Me.Text = Strings.Left(strText, strText.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' Run this before storing data. Its rewrites can raise the change events above, so clear the
    ''' dirty mark only after saving.
    ''' </summary>
    Private Sub RemoveInvalidCharacters(ByVal ctrl As Control)
        For Each c As Control In ctrl.Controls
            ' --> TEXTBOX
            If TypeOf c Is TextBox Then
                Dim txt As TextBox = c
                ' This removes the apostrophes outright; the user sees the changed text in the
                ' box. String.Replace keeps an empty box "" (VB's Replace gives Nothing, which Mono's
                ' TextBox reports as a change every time, so the e-mail handlers would recurse).
                txt.Text = txt.Text.Replace("'", "")
            End If
            ' --> COMBOBOX
            If TypeOf c Is ComboBox Then
                Dim cbo As ComboBox = c
                cbo.Text = Replace(cbo.Text, "'", "")
            End If
            ' --> DATAGRID
            If TypeOf c Is DataGridView Then
                Dim dgv As DataGridView = c
                For Each row As DataGridViewRow In dgv.Rows ' read each row in grid
                    For Each col As DataGridViewColumn In dgv.Columns ' read each cell in grid
                        ' Every cell that is not a database null is rewritten with a String result,
                        ' including cells that held numbers.
                        If Not IsDBNull(dgv(col.Index, row.Index).Value) Then dgv(col.Index, row.Index).Value = Replace(dgv(col.Index, row.Index).Value, "'", "") ' check for invalid character
                    Next
                Next
            End If
            ' recursive
            If c.Controls.Count > 0 Then
                ' Recurse so that text in nested containers is also stripped.
                RemoveInvalidCharacters(c)
            End If
        Next
    End Sub
End Class
