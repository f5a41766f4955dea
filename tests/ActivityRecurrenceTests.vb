' Drives FrmAddActivity through a monthly recurrence dialog. It checks the rule string and label
' text, reopens the dialog from the label to confirm the rule loads back, then saves and verifies
' the stored Activities row. Each dialog handler is registered with FormDriver.OnDialog before the
' action that opens that dialog.
Imports System.Windows.Forms
Imports Xunit

''' <summary>frmActivityRecurrence: the monthly rule ending on a date (the daily and weekly rules are in ActivityTests).</summary>
Public Class ActivityRecurrenceTests

    ''' <summary>
    ''' The 15th of every month from 1 December until 20 March: the rule ends on a date, FrmAddActivity
    ''' expands it into four dates, and the dialog opened again from the label loads the rule back.
    ''' </summary>
    <Fact>
    Public Sub Recurrence_MonthlyOnADay_EndingOnADate()
        ActivityFixture.Seed()
        Dim description = "Συνάντηση λέσχης ανάγνωσης"
        Dim f = Global.Melvirel.My.MyProject.Forms.FrmAddActivity
        Dim rule As String = Nothing
        Dim reloaded As String = Nothing
        Try
            f.Show()
            Pump()
            ActivityFixture.Fill(f, description)
            f.chkNonSchoolTime.Checked = True
            f.cbDDKGrade.SelectedItem = "2"
            ' The handler is registered before cbRpt is checked, because checking it opens the
            ' dialog; the handler fills the monthly fields, clicks OK and captures strRecurrence.
            FormDriver.OnDialog(Of Global.Melvirel.frmActivityRecurrence)(
                Sub(r)
                    r.rbMonthly.Checked = True
                    r.rbMtDay.Checked = True
                    r.txtMtDay.Text = "15"
                    r.txtMtMonth.Text = "1"
                    r.dtpStartDate.Value = New Date(2026, 12, 1)
                    r.dtpEndDate.Value = New Date(2027, 3, 20)
                    r.cmdOk.PerformClick()
                    rule = r.strRecurrence
                End Sub)
            f.cbRpt.Checked = True
            Pump()
            ' Zero pending dialogs shows the registered handler was consumed, so the dialog really
            ' opened.
            Assert.Equal(0, FormDriver.PendingDialogs)
            ' Fields in order: start date, Monthly, Day mode, day 15 with interval 1, end type
            ' Date, end date.
            Assert.Equal("2026/12/01;Monthly;Day;15,1;Date;2027/03/20;", rule)
            Assert.Contains("κάθε 15η μέρα κάθε 1ο μήνα", f.lblReccurence.Text)
            Assert.Contains("και να τελειώσει τη(ν) " & New Date(2027, 3, 20).ToString("dddd dd/MM/yyyy"), f.lblReccurence.Text)

            FormDriver.OnDialog(Of Global.Melvirel.frmActivityRecurrence)(
                Sub(r)
                    reloaded = String.Join("|", r.rbMonthly.Checked, r.rbMtDay.Checked, r.txtMtDay.Text, r.txtMtMonth.Text, r.rbEndOn.Checked, r.dtpStartDate.Value.ToString("yyyy/MM/dd"), r.dtpEndDate.Value.ToString("yyyy/MM/dd"))
                    r.cmdCancel.PerformClick()
                End Sub)
            ' Cancel is clicked in this handler, so the rule in the label's Tag must stay
            ' unchanged.
            Raise(f.lblReccurence, "OnClick", EventArgs.Empty)
            Pump()
            Assert.Equal("True|True|15|1|True|2026/12/01|2027/03/20", reloaded)
            Assert.Equal(rule, f.lblReccurence.Tag)
            f.cmdSave.PerformClick()
            Pump()
        Finally
            ' Disposing in Finally closes the form even when an assertion fails; the checks below
            ' read only the database.
            f.Dispose()
        End Try

        Dim act = TestHost.Sql("SELECT ActDate, ActRpt, ActRptString FROM Activities WHERE ActivityID=@p0", ActivityFixture.ActivityId(description)).Rows(0)
        ' From 1 December to 20 March, the 15th falls on Dec 15, Jan 15, Feb 15 and Mar 15, giving
        ' four dates joined by semicolons.
        Assert.Equal("2026/12/15;2027/01/15;2027/02/15;2027/03/15", act("ActDate"))
        Assert.Equal(1, CInt(act("ActRpt")))
        Assert.Equal(rule, act("ActRptString"))
        FormDriver.NoErrors()
    End Sub
End Class
