''' <summary>
''' Lets the user edit a recurrence rule and keeps it as one semicolon-separated string in the
''' public strRecurrence field. A caller can set the field before showing the form to prefill it,
''' and can read it after the form closes. On load the string is split, and its fields set the radio
''' buttons, text boxes and combo boxes. On OK the same controls are read back into a new string in
''' the same field order. The parser reads fields by position: start date at 0, pattern at 1,
''' sub-type at 2, pattern values at 3, end type at 4 and end value at 5. What the OK handler writes
''' must stay aligned with these positions.
''' </summary>
Public Class frmActivityRecurrence
    Public strRecurrence As String
    ''' <summary>
    ''' Each pattern radio button shows or hides only its own group box, so the visible panel
    ''' follows the checked option.
    ''' </summary>
    Private Sub RbDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDaily.CheckedChanged
        If rbDaily.Checked Then
            gbDaily.Visible = True
        Else
            gbDaily.Visible = False
        End If
    End Sub

    Private Sub RbWeekly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbWeekly.CheckedChanged
        If rbWeekly.Checked = True Then
            gbWeekly.Visible = True
            ' The weekly panel is moved onto the daily panel's position, so the pattern panels
            ' share one spot and only the visible one shows.
            gbWeekly.Left = gbDaily.Left
            gbWeekly.Top = gbDaily.Top
        Else
            gbWeekly.Visible = False
        End If
    End Sub

    Private Sub RbMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMonthly.CheckedChanged
        If rbMonthly.Checked = True Then
            gbMonthly.Visible = True

            ' Index 1 is set as a default each time Monthly is checked. The load handler checks
            ' rbMonthly before it assigns the cbMtItemNo and cbMtItem text, so the stored values
            ' override these defaults.
            cbMtItem.SelectedIndex = 1
            cbMtItemNo.SelectedIndex = 1

            gbMonthly.Left = gbDaily.Left
            gbMonthly.Top = gbDaily.Top
        Else
            gbMonthly.Visible = False
        End If
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Fields are appended in the order date, pattern, sub-type, values, end type, end value,
        ' which is the order the load handler reads by index.
        Dim strTmp As String = Nothing
        '2014/10/09;Daily;Every;1
        '2014/10/09;Daily;WeekDays;
        '2014/10/09;Monthly;Day;15,1;
        '2014/10/09;Monthly;Every;πρώτη,μέρα,1;
        strTmp = strTmp & dtpStartDate.Value.ToString("yyyy/MM/dd") & ";"
        If rbDaily.Checked Then
            strTmp = strTmp & "Daily;"
            If rbDlEvery.Checked Then
                strTmp = strTmp & "Every;"
                strTmp = strTmp & txtDlEvery.Text & ";"
            End If
            If rbDlWeekDays.Checked Then
                ' The extra empty field keeps the end type at index 4, as in the Every branch,
                ' e.g. "2014/10/09;Daily;WeekDays;;Times;5;".
                strTmp = strTmp & "WeekDays;" & ";"
            End If
        End If


        If rbWeekly.Checked Then
            strTmp = strTmp & "Weekly;"
            strTmp = strTmp & "Every;"
            If rbWklEvery.Checked Then
                ' Field 3 holds the interval followed by the text of each checked weekday box, all
                ' comma-separated. A trailing comma is left until it is trimmed below.
                strTmp = strTmp & txtWklEvery.Text & ","

                For Each myweekdaycheckbox As Control In gbWeekly.Controls
                    If TypeOf myweekdaycheckbox Is CheckBox Then
                        With CType(myweekdaycheckbox, CheckBox)
                            If .Checked = True Then
                                strTmp = strTmp & .Text & ","
                            End If
                        End With
                    End If
                Next

                ' Drops the trailing comma left by the loop. With no box checked, this drops the
                ' comma after the interval, leaving just the number.
                strTmp = Strings.Left(strTmp, strTmp.Length - 1)
                strTmp = strTmp & ";"
            End If
        End If

        If rbMonthly.Checked Then
            strTmp = strTmp & "Monthly;"

            If rbMtDay.Checked Then
                strTmp = strTmp & "Day;"
                strTmp = strTmp & txtMtDay.Text & "," & txtMtMonth.Text & ";"
            End If

            If rbMtEvery.Checked Then
                strTmp = strTmp & "Every;"
                ' Field 3 holds the item-number text, the item text and the month interval, in the
                ' order the load handler splits them back at 0, 1 and 2.
                strTmp = strTmp & cbMtItemNo.Text & "," & cbMtItem.Text & "," & txtMtMonthEvery.Text & ";"
            End If
        End If

        ' Only the checked end option is appended, as fields 4 and 5. With neither option checked,
        ' the string ends after the pattern values.
        If rbEndAfter.Checked Then
            strTmp = strTmp & "Times" & ";"
            strTmp = strTmp & txtEndAfter.Text & ";"
        End If
        If rbEndOn.Checked Then
            strTmp = strTmp & "Date" & ";"
            strTmp = strTmp & dtpEndDate.Value.ToString("yyyy/MM/dd") & ";"
        End If
        strRecurrence = strTmp
        Me.Close()
    End Sub

    Private Sub FrmActivityRecurrence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strArr() As String
        ' Only the date part is compared, so the picker is reset to the GetDateTimeFromSQLServer
        ' value only when its day differs.
        If dtpStartDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            dtpStartDate.Value = GetDateTimeFromSQLServer()
        End If

        If dtpEndDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            ' The handler is detached during this assignment so that setting the default does not
            ' check rbEndOn through DtpEndDate_ValueChanged.
            RemoveHandler dtpEndDate.ValueChanged, AddressOf DtpEndDate_ValueChanged
            dtpEndDate.Value = GetDateTimeFromSQLServer()
            AddHandler dtpEndDate.ValueChanged, AddressOf DtpEndDate_ValueChanged
        End If

        ' An empty strRecurrence skips parsing and keeps the defaults set above.
        If strRecurrence <> "" Then
            strArr = Split(strRecurrence, ";")

            '2014/10/09;Monthly;Day;15,1;
            '2014/10/09;Monthly;Every;πρώτη,μέρα,1

            Select Case strArr(1)
                Case "Daily"
                    rbDaily.Checked = True
                    If strArr(2) = "Every" Then
                        rbDlEvery.Checked = True
                        txtDlEvery.Text = strArr(3)
                    ElseIf strArr(2) = "WeekDays" Then
                        rbDlWeekDays.Checked = True
                    End If
                Case "Weekly"
                    rbWeekly.Checked = True
                    ' The first item of field 3 is the interval. The loop below checks each
                    ' weekday box whose text equals any item of that same list.
                    txtWklEvery.Text = Split(strArr(3), ",")(0)

                    For Each tmpString As String In Split(strArr(3), ",")
                        For Each myweekdaycheckbox As Control In gbWeekly.Controls
                            If TypeOf myweekdaycheckbox Is CheckBox Then
                                With CType(myweekdaycheckbox, CheckBox)
                                    If .Text = tmpString Then
                                        .Checked = True
                                    End If
                                End With
                            End If
                        Next
                    Next

                Case "Monthly"
                    rbMonthly.Checked = True
                    If strArr(2) = "Day" Then
                        rbMtDay.Checked = True
                        txtMtDay.Text = Split(strArr(3), ",")(0)
                        ' Field 3 is "day,month", so "15,1" puts 15 in txtMtDay and 1 in
                        ' txtMtMonth.
                        txtMtMonth.Text = Split(strArr(3), ",")(1)
                    ElseIf strArr(2) = "Every" Then
                        rbMtEvery.Checked = True
                        cbMtItemNo.Text = Split(strArr(3), ",")(0)
                        cbMtItem.Text = Split(strArr(3), ",")(1)
                        txtMtMonthEvery.Text = Split(strArr(3), ",")(2)
                    End If
            End Select

            ' The stored start date is applied after the pattern controls, replacing the default
            ' assigned above.
            dtpStartDate.Value = CDate(strArr(0))

            ' Assigning txtEndAfter or dtpEndDate here also fires their change handlers, which
            ' check the same radio button again.
            If strArr(4) = "Times" Then
                rbEndAfter.Checked = True
                txtEndAfter.Text = strArr(5)
            ElseIf strArr(4) = "Date" Then
                rbEndOn.Checked = True
                dtpEndDate.Value = CDate(strArr(5))
            End If
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Clearing the field tells the caller the dialog was cancelled, because OK always writes
        ' at least the start date.
        strRecurrence = ""
        Me.Close()
    End Sub

    Private Sub DtpEndDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEndDate.ValueChanged
        ' Changing the end date selects the end-on-date option. Typing a count in txtEndAfter
        ' likewise selects end-after.
        rbEndOn.Checked = True
    End Sub

    Private Sub TxtEndAfter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEndAfter.TextChanged
        rbEndAfter.Checked = True
    End Sub
End Class
