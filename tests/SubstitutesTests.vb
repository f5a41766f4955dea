Imports System.Drawing
Imports System.Reflection
Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>
''' Data and helpers for the substitutes tests: an administrator, teachers with a Monday
''' timetable (every period present, a free period has an empty TmSynd, as the timetable import
''' writes it) and the in-memory tables as frmMain fills them.
''' </summary>
Public NotInheritable Class SubstitutesFixture
    Public Const AdminGuid As String = "subst-test-admin"

    ''' <summary>Logs the administrator in as FrmLogin does and fills the in-memory tables.</summary>
    Public Shared Sub LogInAdmin()
        Prepare()
        If Sql("SELECT * FROM tblUsers WHERE xGUID=@p0", AdminGuid).Rows.Count = 0 Then
            Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'substadmin', N'Διονύσης', N'Σολωμός', N'SUB0', N'ΦΙΛ', N'x', @p0, 0, 1)", AdminGuid)
        End If
        Global.Melvirel.My.MySettings.Default.xGUID = AdminGuid
        Global.Melvirel.MyModule.TeacherName = "Σολωμός Διονύσης"
        Global.Melvirel.MyModule.CurrentUserID = CInt(Sql("SELECT UsersID FROM tblUsers WHERE xGUID=@p0", AdminGuid).Rows(0)(0))
    End Sub

    ''' <summary>
    ''' A teacher with the given lessons on one weekday, "TmSynd/Room" per period 1 to 7 and "" for a
    ''' free period; the other weekdays are free.
    ''' </summary>
    Public Shared Sub AddTeacher(name As String, day As String, lessons As String(), Optional totSub As Integer = 0, Optional tpForSub As Integer = 0, Optional tpForSub2 As Integer = 0)
        Sql("INSERT INTO Teachers (PMP, FullName, TotSub, TPforSub, NoSubs, TPforSub2) VALUES (@p0, @p1, @p2, @p3, 0, @p4)", "P" & name.GetHashCode().ToString("X"), name, totSub, tpForSub, tpForSub2)
        For Each d In {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}
            For p = 1 To 7
                Dim tm = "", room = ""
                If d = day AndAlso lessons(p - 1) <> "" Then
                    tm = lessons(p - 1).Split("/"c)(0)
                    room = lessons(p - 1).Split("/"c)(1)
                End If
                Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", name, d, p, If(tm = "", "", "Μάθημα"), tm, room)
            Next
        Next
    End Sub

    Public Shared Sub FillCaches()
        Global.Melvirel.mdCopyTablesToPublicVar.CopytblUsersTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableTimeTable_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudents_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableStudentChoices_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTabletblExtraDuties_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableAbscentTeachers_()
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSubstitutes_()
    End Sub

    Public Shared Function GridRow(grid As DataGridView, column As Integer, value As String) As Integer
        For Each r As DataGridViewRow In grid.Rows
            If Convert.ToString(r.Cells(column).Value) = value Then Return r.Index
        Next
        Return -1
    End Function

    ''' <summary>The names of a grid's column, top to bottom.</summary>
    Public Shared Function ColumnValues(grid As DataGridView, column As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells(column).Value)).ToList()
    End Function

    Private Shared ReadOnly Handled As New HashSet(Of Form)
    Private Shared ReadOnly Failures As New List(Of Exception)
    Private Shared ReadOnly Drivers As New List(Of Timer)

    ''' <summary>
    ''' Runs act once on the next visible form that match accepts, from a timer of its own, so that it
    ''' also runs while the program waits in a modal dialog (ShowDialog), even one that another such
    ''' action opened. Failures are kept for Rethrow.
    ''' </summary>
    Public Shared Sub WhenShown(match As Func(Of Form, Boolean), act As Action(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub(sender, e)
                Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso Not Handled.Contains(x) AndAlso match(x))
                If f Is Nothing Then Return
                ' A message box still up (shown while the form loads, say) is answered first.
                If Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible) Then Return
                t.Stop()
                Drivers.Remove(t)
                Handled.Add(f)
                Try
                    act(f)
                Catch ex As Exception
                    Failures.Add(ex)
                    f.Close()
                End Try
            End Sub
        Drivers.Add(t)
        t.Start()
    End Sub

    ''' <summary>
    ''' Calls a frmMain menu or button handler (on a frmMain that is created but not shown) and runs
    ''' check on the dialog it opens, then closes it. Returns whether the dialog was shown.
    ''' </summary>
    Public Shared Function OpenFromMain(Of T As Form)(open As Action(Of Global.Melvirel.frmMain), check As Action(Of T)) As Boolean
        Dim shown = False
        Dim main As New Global.Melvirel.frmMain
        Try
            WhenShown(Function(x) TypeOf x Is T,
                Sub(x)
                    shown = True
                    Try
                        check(DirectCast(x, T))
                    Finally
                        x.Close()
                    End Try
                End Sub)
            open(main)
            Rethrow()
        Finally
            main.Dispose()
        End Try
        Return shown
    End Function

    ''' <summary>Presses OK on the next print dialog.</summary>
    Public Shared Sub OkThePrintDialog()
        WhenShown(Function(f) f.GetType().FullName = "System.Windows.Forms.CommonDialog+DialogForm" AndAlso f.Text = "Print", Sub(f) f.DialogResult = DialogResult.OK)
    End Sub

    ''' <summary>Throws the first failure of a WhenShown action, and forgets the actions left.</summary>
    Public Shared Sub Rethrow()
        For Each t In Drivers.ToList()
            t.Stop()
        Next
        Drivers.Clear()
        If Failures.Count > 0 Then
            Dim ex = Failures(0)
            Failures.Clear()
            Throw New Exception("A dialog's check failed: " & ex.Message, ex)
        End If
    End Sub
End Class

''' <summary>FrmSubstitutes: declare an absent teacher, ranked candidates, assign a substitute.</summary>
Public Class SubstitutesTests
    Private Const Monday As String = "Δευτέρα"

    Friend Shared Function OpenForm(day As Date) As Global.Melvirel.FrmSubstitutes
        Dim f As New Global.Melvirel.FrmSubstitutes
        f.Show()
        Application.DoEvents()
        ' A date picked during the day carries its time, as the picker's own value does.
        f.DateTimePicker1.Value = day.AddHours(10.5)
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub DeclareAbsent_RanksFreeTeachers_AssignsTheChosenSubstitute()
        LogInAdmin()
        Dim day As New Date(2026, 11, 23)
        Dim absent = "Αβέρωφ Άγγελος", owed = "Βλάχου Βέρα", less = "Γκίκας Γιώργος", busy = "Δούκας Δημήτρης", away = "Ελευθερίου Ελένη"
        AddTeacher(absent, Monday, {"", "ΣΑ1/Ρ11", "ΣΑ2/Ρ12", "", "", "", ""})
        ' Both free at period 2; the one owed more substitutions (TotSub) ranks first.
        AddTeacher(owed, Monday, {"ΣΑ3/Ρ13", "", "ΣΑ4/Ρ14", "", "", "", ""}, totSub:=5)
        AddTeacher(less, Monday, {"ΣΑ5/Ρ15", "", "", "", "", "", ""}, totSub:=1)
        ' Teaching at period 2, and not at school on Monday.
        AddTeacher(busy, Monday, {"", "ΣΑ6/Ρ16", "", "", "", "", ""}, totSub:=9)
        AddTeacher(away, "Τρίτη", {"ΣΑ7/Ρ17", "", "", "", "", "", ""}, totSub:=9)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9101, N'Ζαχαρίου', N'Ζωή', N'ΣΑ1'), (9102, N'Ηλιού', N'Ηρώ', N'ΣΑ1')")
        FillCaches()

        Dim f = OpenForm(day)
        Try
            ' A double-click on the column header (row -1, which Windows passes on and Mono's grid
            ' does not) declares no one, whichever cell is current.
            f.dgvTeachers.CurrentCell = f.dgvTeachers.Rows(GridRow(f.dgvTeachers, 0, less)).Cells(0)
            CallPrivate(f, "DgvTeachers_CellDoubleClick", f.dgvTeachers, New DataGridViewCellEventArgs(0, -1))
            Application.DoEvents()
            Assert.Equal(0, CInt(Sql("SELECT COUNT(*) FROM AbscentTeachers WHERE FullName=@p0", less).Rows(0)(0)))

            Dim row = GridRow(f.dgvTeachers, 0, absent)
            Assert.NotEqual(-1, row)
            f.dgvTeachers.CurrentCell = f.dgvTeachers.Rows(row).Cells(0)
            Raise(f.dgvTeachers, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, row))
            Application.DoEvents()

            Dim at = Sql("SELECT * FROM AbscentTeachers WHERE FullName=@p0", absent).Rows.Cast(Of DataRow).Single()
            Assert.Equal(day, CDate(at("AbDate")))
            Assert.Equal("", at("p1"))
            Assert.Equal("ΣΑ1", at("p2"))
            Assert.Equal("Ρ11", at("r2"))
            Assert.Equal("ΣΑ2", at("p3"))
            Assert.Equal("Ρ12", at("r3"))
            ' Every absent period starts as Sub_ExoBD, in the grid and in Substitutes.
            Dim subs = Sql("SELECT FullName, Period FROM Substitutes WHERE SubToWho=@p0 AND dte=@p1 ORDER BY Period", absent, day.ToString("yyyy/MM/dd"))
            Assert.Equal({2, 3}, subs.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Period"))).ToArray())
            Assert.All(subs.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("ΕΞΩ Β.Δ.", r("FullName")))

            ' Three rows per absent teacher: substitutes, lessons, rooms.
            Dim block = GridRow(f.dgvAbscent, 0, absent) - 1
            Assert.Equal("ΕΞΩ Β.Δ.", f.dgvAbscent.Item(2, block).Value)
            Assert.Equal("ΣΑ1", f.dgvAbscent.Item(2, block + 1).Value)
            Assert.Equal("Ρ11", f.dgvAbscent.Item(2, block + 2).Value)

            ' The candidates for period 2: free teachers at school that day, most owed first.
            ClickPeriod(f, absent, 2)
            Dim names = ColumnValues(f.dgvP_R, "Όνομα")
            Assert.Contains(owed, names)
            Assert.Contains(less, names)
            Assert.DoesNotContain(absent, names)
            Assert.DoesNotContain(busy, names)
            Assert.DoesNotContain(away, names)
            Assert.True(names.IndexOf(owed) < names.IndexOf(less))
            ' The class of the period and its number of students.
            Assert.Equal("ΣΑ1", f.lblTS.Text)
            Assert.Equal("2", f.lblStCount.Text)

            ' A double-click on a candidate assigns them.
            f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, block)
            Dim cand = names.IndexOf(less)
            Raise(f.dgvP_R, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, cand))
            Application.DoEvents()
            Dim assigned = Sql("SELECT FullName FROM Substitutes WHERE SubToWho=@p0 AND dte=@p1 AND Period=2", absent, day.ToString("yyyy/MM/dd"))
            Assert.Equal(less, assigned.Rows.Cast(Of DataRow).Single()("FullName"))
            Assert.Equal(less, f.dgvAbscent.Item(2, block).Value)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    Private Shared Function CoChangeRows(f As Global.Melvirel.FrmSubstitutes, absent As String) As List(Of DataGridViewRow)
        Return f.dgvCoChanges.Rows.Cast(Of DataGridViewRow).Where(Function(r) Convert.ToString(r.Cells("Απών").Value) = absent).ToList()
    End Function

    Friend Shared Sub DeclareAbsent(f As Global.Melvirel.FrmSubstitutes, name As String)
        Dim row = GridRow(f.dgvTeachers, 0, name)
        f.dgvTeachers.CurrentCell = f.dgvTeachers.Rows(row).Cells(0)
        Raise(f.dgvTeachers, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, row))
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks an absent teacher's cell of a period in dgvAbscent, which lists that period's candidates in dgvP_R.</summary>
    Friend Shared Sub ClickPeriod(f As Global.Melvirel.FrmSubstitutes, name As String, period As Integer)
        Dim block = GridRow(f.dgvAbscent, 0, name) - 1
        f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(period, block)
        Raise(f.dgvAbscent, "OnCellClick", New DataGridViewCellEventArgs(period, block))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The swap search: a teacher who has the absent teacher's class in the last period and is free
    ''' in the absent period can bring that lesson forward (single swap); failing that, a chain of
    ''' two teachers moves the class's lessons so that the last period empties (double swap).
    ''' Applying the single swap writes "X Αντί 7"; the last-period button then lets the class go
    ''' home after period 6, with X taking attendance.
    ''' </summary>
    <Fact>
    Public Sub Swaps_ProposedForTheAbsentClasses_AppliedAndLastPeriodReleased()
        LogInAdmin()
        Dim day As New Date(2026, 11, 30)
        Dim dte = day.ToString("yyyy/MM/dd")
        Dim absent = "Ζαΐμης Ζήσης", last = "Θεοτόκη Θάλεια", first = "Ιωαννίδης Ιάσονας", second = "Καλλέργη Καίτη"
        AddTeacher(absent, Monday, {"", "", "ΣΒ1/Ρ21", "ΣΒ2/Ρ22", "", "", ""})
        ' Has ΣΒ1 in the last period and is free in period 3: a single swap.
        AddTeacher(last, Monday, {"ΣΓ1/Ρ23", "", "", "ΣΓ2/Ρ23", "", "", "ΣΒ1/Ρ21"})
        ' ΣΒ2: the first moves 5 to 4, the second 7 to 5 (not free in 4).
        AddTeacher(first, Monday, {"ΣΓ3/Ρ24", "", "", "", "ΣΒ2/Ρ22", "", ""})
        AddTeacher(second, Monday, {"ΣΓ4/Ρ25", "", "", "ΣΓ5/Ρ25", "", "", "ΣΒ2/Ρ22"})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9201, N'Λάμπρου', N'Λήδα', N'ΣΒ1'), (9202, N'Μάνου', N'Μαρία', N'ΣΒ1')")
        FillCaches()

        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim swaps = CoChangeRows(f, absent)
            Assert.Equal(2, swaps.Count)
            Dim one = swaps.Single(Function(r) Convert.ToString(r.Cells("Τμήμα/Συνδιδασκαλία").Value) = "ΣΒ1")
            Assert.Equal(last, one.Cells("Αντικαταστάτης 1").Value)
            Assert.Equal(3, one.Cells("Περίοδος Νέα 1").Value)
            Assert.Equal(7, one.Cells("Περίοδος Παλιά 1").Value)
            Assert.True(IsDBNull(one.Cells("Αντικαταστάτης 2").Value))
            Dim two = swaps.Single(Function(r) Convert.ToString(r.Cells("Τμήμα/Συνδιδασκαλία").Value) = "ΣΒ2")
            Assert.Equal(first, two.Cells("Αντικαταστάτης 1").Value)
            Assert.Equal(4, two.Cells("Περίοδος Νέα 1").Value)
            Assert.Equal(5, two.Cells("Περίοδος Παλιά 1").Value)
            Assert.Equal(second, two.Cells("Αντικαταστάτης 2").Value)
            Assert.Equal(5, two.Cells("Περίοδος Νέα 2").Value)
            Assert.Equal(7, two.Cells("Περίοδος Παλιά 2").Value)

            ' A double-click applies the single swap.
            Raise(f.dgvCoChanges, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, one.Index))
            Application.DoEvents()
            Assert.Equal(last & " Αντί 7", Sql("SELECT FullName FROM Substitutes WHERE dte=@p0 AND Period=3 AND SubToWho=@p1", dte, absent).Rows.Cast(Of DataRow).Single()(0))
            ' The teacher is no longer free in period 3, so the swap is no longer offered.
            Assert.DoesNotContain(CoChangeRows(f, absent), Function(r) Convert.ToString(r.Cells("Τμήμα/Συνδιδασκαλία").Value) = "ΣΒ1")

            ' The class goes home after period 6: it is absent in period 7 only, covered for attendance.
            f.btnAbsLastPeriod.PerformClick()
            Application.DoEvents()
            Dim cls = Sql("SELECT p3, p7, r7 FROM AbscentTeachers WHERE FullName=N'ΣΒ1' AND AbDate=@p0", dte).Rows.Cast(Of DataRow).Single()
            Assert.Equal("", cls("p3"))
            Assert.Equal("ΣΒ1", cls("p7"))
            Assert.Equal("Ρ21", cls("r7"))
            Dim clsSubs = Sql("SELECT Period, FullName FROM Substitutes WHERE dte=@p0 AND SubToWho=N'ΣΒ1'", dte).Rows.Cast(Of DataRow).ToList()
            Assert.Equal(7, CInt(Assert.Single(clsSubs)("Period")))
            Assert.Equal(last & " Αντί " & last & " (Παρουσίες)", clsSubs(0)("FullName"))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Swaps_NotProposedWhenTheSettingForbidsThem()
        LogInAdmin()
        Dim day As New Date(2026, 12, 7)
        Dim absent = "Νικολαΐδης Νίκος", last = "Ξανθού Ξένια"
        AddTeacher(absent, Monday, {"", "", "ΣΔ1/Ρ31", "", "", "", ""})
        AddTeacher(last, Monday, {"ΣΔ2/Ρ32", "", "", "", "", "", "ΣΔ1/Ρ31"})
        FillCaches()
        Sql("UPDATE Settings SET CoChangesAllowed=0")
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Assert.Empty(CoChangeRows(f, absent))
            Assert.Equal(12, f.dgvCoChanges.Columns.Count)
        Finally
            Sql("UPDATE Settings SET CoChangesAllowed=NULL")
            f.Close()
            f.Dispose()
        End Try
        ' Allowed (NULL counts as allowed), the same day offers the swap.
        f = OpenForm(day)
        Try
            Assert.Single(CoChangeRows(f, absent))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    Private Shared Function SubstituteOf(absent As String, day As Date, period As Integer) As String
        Dim dt = Sql("SELECT FullName FROM Substitutes WHERE SubToWho=@p0 AND dte=@p1 AND Period=@p2", absent, day.ToString("yyyy/MM/dd"), period)
        Return If(dt.Rows.Count = 0, Nothing, CStr(dt.Rows.Cast(Of DataRow).Single()(0)))
    End Function

    ''' <summary>
    ''' Auto-fill gives each ΕΞΩ Β.Δ. period whose class has more students than the user's limit the
    ''' top candidate; the first and last periods stay as they are unless AutoFirstLast is set. The
    ''' limit is saved per user. Clearing the day removes its absences and substitutions.
    ''' </summary>
    <Fact>
    Public Sub AutoFill_CoversLargeClassesOnly_ThenClearRemovesTheDay()
        LogInAdmin()
        Dim day As New Date(2026, 11, 9)
        Dim absent = "Σαχίνης Σάββας", top = "Τσάτσου Τασία", other = "Υψηλάντης Ύλας"
        AddTeacher(absent, Monday, {"ΣΖ1/Ρ51", "ΣΖ1/Ρ51", "ΣΖ2/Ρ52", "", "", "", ""})
        ' Owed far more than any other teacher free on Mondays, so first of all the candidates.
        AddTeacher(top, Monday, {"ΣΖ3/Ρ53", "", "", "ΣΖ4/Ρ53", "", "", ""}, totSub:=500, tpForSub:=9)
        AddTeacher(other, Monday, {"", "", "", "ΣΖ5/Ρ54", "", "", ""}, totSub:=2)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9301, N'Φωτίου', N'Φανή', N'ΣΖ1'), (9302, N'Χριστάκη', N'Χαρά', N'ΣΖ1')")
        Sql("DELETE FROM tblUserPreferences WHERE UserID=@p0", Global.Melvirel.MyModule.CurrentUserID)
        FillCaches()

        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            f.dudMaxOut.SelectedIndex = f.dudMaxOut.Items.IndexOf("1")
            Application.DoEvents()
            Assert.Equal(1, CInt(Sql("SELECT MaxStudentsToLeaveOut FROM tblUserPreferences WHERE UserID=@p0", Global.Melvirel.MyModule.CurrentUserID).Rows(0)(0)))

            f.cmdAutoCreate.PerformClick()
            Application.DoEvents()
            ' Period 2: ΣΖ1 has 2 students, more than 1, and the top candidate takes it.
            Assert.Equal(top, SubstituteOf(absent, day, 2))
            ' Period 1 is the first period; period 3's class has no students.
            Assert.Equal("ΕΞΩ Β.Δ.", SubstituteOf(absent, day, 1))
            Assert.Equal("ΕΞΩ Β.Δ.", SubstituteOf(absent, day, 3))
            Dim block = GridRow(f.dgvAbscent, 0, absent) - 1
            Assert.Equal(top, f.dgvAbscent.Item(2, block).Value)
            Assert.StartsWith("Αριθμός μαθητών:", f.dgvAbscent.Item(3, block).ToolTipText)

            f.cmdClearRep.PerformClick()
            Application.DoEvents()
            Assert.Equal(0, Sql("SELECT * FROM Substitutes WHERE dte=@p0", day.ToString("yyyy/MM/dd")).Rows.Count)
            Assert.Equal(0, Sql("SELECT * FROM AbscentTeachers WHERE AbDate=@p0", day.ToString("yyyy/MM/dd")).Rows.Count)
            Assert.Equal(-1, GridRow(f.dgvAbscent, 0, absent))
        Finally
            f.Close()
            f.Dispose()
        End Try

        ' The saved limit comes back on the next opening.
        f = OpenForm(day)
        Try
            Assert.Equal("1", f.dudMaxOut.Text)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking an absent period removes it (and its substitute); removing the last one, or
    ''' double-clicking the name, removes the whole absence. A second declaration of the same name
    ''' is refused.
    ''' </summary>
    <Fact>
    Public Sub RemoveAbsentPeriodOrAbsence_AndRefuseADoubleDeclaration()
        LogInAdmin()
        Dim day As New Date(2026, 10, 26)
        Dim dte = day.ToString("yyyy/MM/dd")
        Dim absent = "Ψαρρού Ψυχή", one = "Ωραιόπουλος Ωρίων"
        AddTeacher(absent, Monday, {"", "ΣΗ1/Ρ61", "ΣΗ2/Ρ62", "", "", "", ""})
        AddTeacher(one, Monday, {"ΣΗ3/Ρ63", "", "", "", "", "", ""})
        FillCaches()

        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            DeclareAbsent(f, absent)
            Assert.Contains(Messages, Function(m) m = "Διπλή καταχώρηση: Το όνομα έχει δηλωθεί ήδη ως απών")
            Assert.Equal(1, Sql("SELECT * FROM AbscentTeachers WHERE FullName=@p0", absent).Rows.Count)

            ' Assign period 2, then remove that period: its lesson and substitute go.
            Dim lessons = GridRow(f.dgvAbscent, 0, absent)
            f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, lessons - 1)
            f.dgvAbscent.Item(2, lessons - 1).Value = one
            Application.DoEvents()
            Assert.Equal(one, SubstituteOf(absent, day, 2))
            Raise(f.dgvAbscent, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, lessons))
            Application.DoEvents()
            Dim at = Sql("SELECT p2, r2, p3 FROM AbscentTeachers WHERE FullName=@p0", absent).Rows(0)
            Assert.Equal("", at("p2"))
            Assert.Equal("", at("r2"))
            Assert.Equal("ΣΗ2", at("p3"))
            Assert.Null(SubstituteOf(absent, day, 2))
            Assert.Equal("ΕΞΩ Β.Δ.", SubstituteOf(absent, day, 3))

            ' Removing the last absent period removes the absence.
            lessons = GridRow(f.dgvAbscent, 0, absent)
            Raise(f.dgvAbscent, "OnCellDoubleClick", New DataGridViewCellEventArgs(3, lessons))
            Application.DoEvents()
            Assert.Equal(0, Sql("SELECT * FROM AbscentTeachers WHERE FullName=@p0", absent).Rows.Count)
            Assert.Equal(0, Sql("SELECT * FROM Substitutes WHERE SubToWho=@p0", absent).Rows.Count)

            ' Declared again and removed by its name.
            DeclareAbsent(f, absent)
            lessons = GridRow(f.dgvAbscent, 0, absent)
            Raise(f.dgvAbscent, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, lessons))
            Application.DoEvents()
            Assert.Equal(0, Sql("SELECT * FROM AbscentTeachers WHERE FullName=@p0", absent).Rows.Count)
            Assert.Equal(0, Sql("SELECT * FROM Substitutes WHERE SubToWho=@p0 AND dte=@p1", absent, dte).Rows.Count)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>Adds substitutions already done by a teacher: (date, period) pairs.</summary>
    Private Shared Sub AddDone(name As String, ParamArray slots() As String)
        For Each s In slots
            Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho, ViewedByTeacher) VALUES (@p0, @p1, @p2, N'Κάποιος', 1)", name, s.Split(" "c)(0), CInt(s.Split(" "c)(1)))
        Next
    End Sub

    Private Shared Function CandidateRow(f As Global.Melvirel.FrmSubstitutes, name As String) As DataGridViewRow
        Return f.dgvP_R.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Όνομα").Value) = name)
    End Function

    ''' <summary>
    ''' The candidate ranking of FilldgvP_R with TransferSubs off: quota left this week (ΠΔΑ, the
    ''' semester's weekly quota, minus ΑΤΕ, this week's substitutions) first, then ΑΠΑ, the hours
    ''' owed (TotSub plus quota times weeks of the semester so far, minus substitutions done).
    ''' </summary>
    <Fact>
    Public Sub Ranking_QuotaLeftThisWeekFirst_ThenHoursOwed()
        LogInAdmin()
        Dim day As New Date(2026, 11, 18) ' a Wednesday
        Dim absent = "Αγγελάκης Άρης", full = "Οικονόμου Όλγα", left = "Παππάς Πέτρος", noQuota = "Ρήγας Ρωμανός"
        AddTeacher(absent, "Τετάρτη", {"", "ΣΘ1/Ρ71", "", "", "", "", ""})
        AddTeacher(full, "Τετάρτη", {"ΣΘ2/Ρ72", "", "", "", "", "", ""}, tpForSub:=2)
        AddTeacher(left, "Τετάρτη", {"ΣΘ3/Ρ73", "", "", "", "", "", ""}, tpForSub:=1)
        AddTeacher(noQuota, "Τετάρτη", {"ΣΘ4/Ρ74", "", "", "", "", "", ""}, totSub:=4)
        ' Two this week before the selected date, one in October, one later this week.
        AddDone(full, "2026/11/16 1", "2026/11/17 2", "2026/10/05 3", "2026/11/20 1")
        FillCaches()

        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            ClickPeriod(f, absent, 2)

            ' Calendar weeks from the start of the school year to the selected date.
            Dim weeks = CInt(DateDiff(DateInterval.WeekOfYear, CDate(Global.Melvirel.MyModule.SemestersDic("A_Start")), day))
            Assert.True(weeks > 5)
            Dim r = CandidateRow(f, full)
            Assert.Equal(2 * weeks - 3, CInt(r.Cells("ΑΠΑ").Value))
            Assert.Equal(2, CInt(r.Cells("ΠΔΑ").Value))
            ' This week's substitutions count whole, the planned Friday one too.
            Assert.Equal(3, CInt(r.Cells("ΑΤΕ").Value))
            r = CandidateRow(f, left)
            Assert.Equal(weeks, CInt(r.Cells("ΑΠΑ").Value))
            Assert.Equal(1, CInt(r.Cells("ΠΔΑ").Value))
            Assert.Equal(0, CInt(r.Cells("ΑΤΕ").Value))
            r = CandidateRow(f, noQuota)
            Assert.Equal(4, CInt(r.Cells("ΑΠΑ").Value))
            Assert.Equal(0, CInt(r.Cells("ΠΔΑ").Value))
            Dim names = ColumnValues(f.dgvP_R, "Όνομα").Where(Function(n) {full, left, noQuota}.Contains(n)).ToList()
            ' Quota left this week: 1, 0 and 2 - 3 = -1.
            Assert.Equal({left, noQuota, full}, names.ToArray())
            ' Green: no long run of periods and hours still owed.
            Assert.Equal(Color.Green, r.Cells("Όνομα").Style.BackColor)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A period covered with two entries counts once, and two such periods count twice: in this
    ''' week's substitutions (ΑΤΕ) and in the hours owed (ΑΠΑ).
    ''' </summary>
    <Fact>
    Public Sub Ranking_EachPeriodCoveredTwiceCountsOnce()
        LogInAdmin()
        Dim day As New Date(2026, 12, 2) ' a Wednesday
        Dim absent = "Ευσταθίου Ερμής", twice = "Ζερβού Ζαφείρα"
        AddTeacher(absent, "Τετάρτη", {"", "ΣΚ1/Ρ91", "", "", "", "", ""})
        AddTeacher(twice, "Τετάρτη", {"ΣΚ2/Ρ92", "", "", "", "", "", ""}, tpForSub:=3)
        AddDone(twice, "2026/11/30 1", "2026/11/30 1", "2026/12/01 2", "2026/12/01 2")
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            ClickPeriod(f, absent, 2)
            Dim weeks = CInt(DateDiff(DateInterval.WeekOfYear, CDate(Global.Melvirel.MyModule.SemestersDic("A_Start")), day))
            Dim r = CandidateRow(f, twice)
            Assert.Equal(2, CInt(r.Cells("ΑΤΕ").Value))
            Assert.Equal(3 * weeks - 2, CInt(r.Cells("ΑΠΑ").Value))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' With TransferSubs on, the weeks are walked one by one: the quota a finished week left unmet
    ''' is not owed later, so a teacher who covered less than the quota owes only the current week.
    ''' A candidate who owes nothing (ΑΠΑ 0) is marked red.
    ''' </summary>
    <Fact>
    Public Sub Ranking_WithTransferSubs_UnmetWeeksAreNotOwedLater()
        LogInAdmin()
        Dim day As New Date(2026, 11, 25) ' a Wednesday
        Dim absent = "Βασιλείου Βαγγέλης", done = "Γεωργίου Γαρυφαλλιά", none = "Δημητρίου Δανάη"
        AddTeacher(absent, "Τετάρτη", {"", "ΣΙ1/Ρ81", "", "", "", "", ""})
        AddTeacher(done, "Τετάρτη", {"ΣΙ2/Ρ82", "", "", "", "", "", ""}, tpForSub:=1)
        AddTeacher(none, "Τετάρτη", {"ΣΙ3/Ρ83", "", "", "", "", "", ""}, tpForSub:=1)
        ' This week's one substitution fills the weekly quota.
        AddDone(done, "2026/11/23 4")
        FillCaches()
        Sql("UPDATE Settings SET TransferSubs=1")
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            ClickPeriod(f, absent, 2)

            Dim names = ColumnValues(f.dgvP_R, "Όνομα").Where(Function(n) n = done OrElse n = none).ToList()
            Assert.Equal({none, done}, names.ToArray())
            ' The current week's quota only: 1 owed, 1 done.
            Dim r = CandidateRow(f, done)
            Assert.Equal(0, CInt(r.Cells("ΑΠΑ").Value))
            Assert.Equal(1, CInt(r.Cells("ΑΤΕ").Value))
            Assert.Equal(Color.Red, r.Cells("Όνομα").Style.BackColor)
            r = CandidateRow(f, none)
            Assert.Equal(1, CInt(r.Cells("ΑΠΑ").Value))
            Assert.Equal(0, CInt(r.Cells("ΑΤΕ").Value))
            Assert.Equal(Color.Green, r.Cells("Όνομα").Style.BackColor)
        Finally
            Sql("UPDATE Settings SET TransferSubs=NULL")
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Export asks, for a day not yet released, whether to show it to the teachers (Yes releases it),
    ''' then writes the day sheet: title, day, period headers and the three rows of each absent teacher.
    ''' </summary>
    <Fact>
    Public Sub Export_ReleasesTheDayOnYes_AndWritesTheDaySheet()
        LogInAdmin()
        Dim day As New Date(2026, 10, 19)
        Dim absent = "Εμμανουήλ Έμμα", cover = "Ζερβού Ζέτα"
        AddTeacher(absent, Monday, {"", "ΣΚ1/Ρ91", "", "", "", "", ""})
        AddTeacher(cover, Monday, {"ΣΚ2/Ρ92", "", "", "", "", "", ""})
        FillCaches()
        Sql("UPDATE Settings SET maxDateToViewSubstitutes='2026/10/01'")
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim lessons = GridRow(f.dgvAbscent, 0, absent)
            f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, lessons - 1)
            f.dgvAbscent.Item(2, lessons - 1).Value = cover
            Application.DoEvents()

            Dim since = DateTime.Now
            Messages.Clear()
            Answers.Enqueue(DialogResult.Yes)
            f.cmdExportToExcel.PerformClick()
            Application.DoEvents()
            Assert.Contains(Messages, Function(m) m.StartsWith("Εμφάνιση αναπληρώσεων: Έχουν ολοκληρωθεί οι αναπληρώσεις;"))
            Assert.Contains(Messages, Function(m) m.EndsWith("Η εξαγωγή ολοκληρώθηκε."))
            Assert.Equal(day, CDate(Sql("SELECT maxDateToViewSubstitutes FROM Settings").Rows(0)(0)))

            Using wb = RegistrationHost.ShownWorkbook(since, absent)
                Assert.NotNull(wb)
                Dim ws = wb.Worksheet(1)
                Assert.Equal("ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ", ws.Cell(1, 1).GetString())
                Assert.Equal("ΗΜΕΡΑ: " & day.ToString("dddd"), ws.Cell(2, 1).GetString())
                Assert.Equal("2η Περίοδος", ws.Cell(3, 3).GetString())
                Dim top = 4 + lessons - 1
                Assert.Equal(cover, ws.Cell(top, 3).GetString())
                Assert.Equal("ΣΚ1", ws.Cell(top + 1, 3).GetString())
                Assert.Equal("Ρ91", ws.Cell(top + 2, 3).GetString())
                Assert.Equal(absent, ws.Cell(top, 1).GetString())
            End Using
        Finally
            Sql("UPDATE Settings SET maxDateToViewSubstitutes=NULL")
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The two print layouts of the day (by absent teacher, and the sheet for the class teachers) end
    ''' as PDFs on the default printer.
    ''' </summary>
    <Fact>
    Public Sub Print_BothLayouts_ToPdf()
        LogInAdmin()
        Dim day As New Date(2026, 10, 12)
        Dim absent = "Absent Kappa", cover = "Cover Lambda"
        AddTeacher(absent, Monday, {"", "PRA1/R71", "PRA2/R72", "", "", "", ""})
        AddTeacher(cover, Monday, {"PRA3/R73", "", "", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9401, N'Catalog', N'Pupil', N'PRA1')")
        ' Mono's printing (libgdiplus) draws no text laid out in a rectangle below the page's top
        ' lines, so each PDF is known by the school name in its header.
        Const School As String = "PRINTSCHOOL7"
        Sql("UPDATE Settings SET SchoolName=@p0", School)
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim lessons = GridRow(f.dgvAbscent, 0, absent)
            f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, lessons - 1)
            f.dgvAbscent.Item(2, lessons - 1).Value = cover
            Application.DoEvents()

            Dim since = DateTime.Now
            OkThePrintDialog()
            f.cmdPrint.PerformClick()
            Rethrow()
            Assert.NotNull(RegistrationHost.WaitForPdf(since, School))

            since = DateTime.Now
            OkThePrintDialog()
            f.cmdPrint2.PerformClick()
            Rethrow()
            Assert.NotNull(RegistrationHost.WaitForPdf(since, School))

        Finally
            Sql("UPDATE Settings SET SchoolName=N'Σχολείο'")
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The view-only window of frmMain's menu: a teacher sees only released days (an earlier pick is
    ''' moved back to the released day, with a message), and viewing marks their own substitutions as
    ''' seen.
    ''' </summary>
    <Fact>
    Public Sub ViewMenu_TeacherSeesOnlyReleasedDays_AndTheirSubstitutionsAreMarkedSeen()
        Prepare()
        Dim released As New Date(2026, 10, 5)
        Dim absent = "Ηλιάδης Ηρακλής", teacher = "Θεοφάνους Θέμις"
        AddTeacher(absent, Monday, {"", "ΣΛ1/Ρ93", "", "", "", "", ""})
        AddTeacher(teacher, Monday, {"ΣΛ2/Ρ94", "", "", "", "", "", ""})
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate, p1, r1, p2, r2, p3, r3, p4, r4, p5, r5, p6, r6, p7, r7, p8, r8) VALUES (@p0, @p1, '', '', N'ΣΛ1', N'Ρ93', '', '', '', '', '', '', '', '', '', '', '', '')", absent, released)
        Sql("INSERT INTO Substitutes (FullName, dte, Period, SubToWho, ViewedByTeacher) VALUES (@p0, @p1, 2, @p2, 0)", teacher, released.ToString("yyyy/MM/dd"), absent)
        Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved) VALUES (N'themis', N'Θέμις', N'Θεοφάνους', N'SUB9', N'ΦΙΛ', N'x', N'subst-test-teacher', 3, 1)")
        Global.Melvirel.My.MySettings.Default.xGUID = "subst-test-teacher"
        Global.Melvirel.MyModule.TeacherName = teacher
        Global.Melvirel.MyModule.CurrentUserID = CInt(Sql("SELECT UsersID FROM tblUsers WHERE xGUID=N'subst-test-teacher'").Rows(0)(0))
        FillCaches()
        Sql("UPDATE Settings SET maxDateToViewSubstitutes=@p0", released)
        Dim main As New Global.Melvirel.frmMain
        Try
            WhenShown(Function(x) TypeOf x Is Global.Melvirel.FrmSubstitutes,
                Sub(x)
                    Dim f = DirectCast(x, Global.Melvirel.FrmSubstitutes)
                    Try
                        Assert.Equal(released, f.DateTimePicker1.Value.Date)
                        Assert.False(f.dgvTeachers.Visible)
                        Assert.False(f.cmdAutoCreate.Visible)
                        Assert.False(f.dgvAbscent.Enabled)
                        Dim lessons = GridRow(f.dgvAbscent, 0, absent)
                        Assert.Equal(teacher, f.dgvAbscent.Item(2, lessons - 1).Value)
                        Assert.Equal("ΣΛ1", f.dgvAbscent.Item(2, lessons).Value)
                    Finally
                        f.Close()
                    End Try
                End Sub)
            main.msMainMenu_Substitutes_View.PerformClick()
            Rethrow()
            Assert.Contains(Messages, Function(m) m = "Αναπληρώσεις: Οι αναπληρώσεις για την ημερομηνία που έχετε επιλέξει δεν είναι έτοιμες.")
            Assert.Equal(1, CInt(Sql("SELECT ViewedByTeacher FROM Substitutes WHERE FullName=@p0", teacher).Rows(0)(0)))
        Finally
            Sql("UPDATE Settings SET maxDateToViewSubstitutes=NULL")
            main.Dispose()
        End Try
    End Sub

    ''' <summary>Right-clicks a cell of the absences grid; returns the context menu's item texts.</summary>
    Private Shared Function RightClick(f As Global.Melvirel.FrmSubstitutes, col As Integer, row As Integer) As List(Of String)
        f.dgvAbscent.FirstDisplayedScrollingRowIndex = row
        Application.DoEvents()
        Dim r = f.dgvAbscent.GetCellDisplayRectangle(col, row, False)
        Raise(f.dgvAbscent, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0))
        Return f.mnuCell.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToList()
    End Function

    Private Shared Sub ClickMenu(f As Global.Melvirel.FrmSubstitutes, text As String)
        Dim item = f.mnuCell.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = text)
        Raise(f.mnuCell, "OnItemClicked", New ToolStripItemClickedEventArgs(item))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The cell menu: on a room it offers the rooms of the day ("Ρx Αντί <room>") and saves the
    ''' choice in AbscentTeachers; on a ΕΞΩ Β.Δ. period it offers the class's teachers ("X Αντί"
    ''' and the absent teacher's short name) and saves the choice in Substitutes.
    ''' </summary>
    <Fact>
    Public Sub CellMenu_ChangesTheRoomAndTheSubstitute()
        LogInAdmin()
        Dim day As New Date(2026, 10, 5)
        Dim dte = day.ToString("yyyy/MM/dd")
        Dim absent = "Κανάρης Κωνσταντίνος", colleague = "Λασκαρίδου Λαμπρινή"
        AddTeacher(absent, Monday, {"", "ΣΜ1/Ρ95", "", "", "", "", ""})
        AddTeacher(colleague, Monday, {"ΣΜ1/Ρ96", "", "", "", "", "", ""})
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim lessons = GridRow(f.dgvAbscent, 0, absent)

            Dim rooms = RightClick(f, 2, lessons + 1)
            Assert.Equal({"Αρχική Αίθουσα", "-------------------", "Ρ95"}, rooms.Take(3).ToArray())
            Assert.Contains("Ρ96 Αντί Ρ95", rooms)
            ClickMenu(f, "Ρ96 Αντί Ρ95")
            Assert.Equal("Ρ96 Αντί Ρ95", Sql("SELECT r2 FROM AbscentTeachers WHERE FullName=@p0 AND AbDate=@p1", absent, day).Rows(0)(0))
            lessons = GridRow(f.dgvAbscent, 0, absent)
            Assert.Equal("Ρ96 Αντί Ρ95", f.dgvAbscent.Item(2, lessons + 1).Value)

            Dim teachers = RightClick(f, 2, lessons - 1)
            Assert.Contains("Όλοι οι Καθηγητές του τμήματος", teachers)
            Assert.Contains(colleague & " Αντί Κανάρης Κ.", teachers)
            ClickMenu(f, colleague & " Αντί Κανάρης Κ.")
            Assert.Equal(colleague & " Αντί Κανάρης Κ.", SubstituteOf(absent, day, 2))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The edit window of frmMain's menu: opening it purges absence reasons whose absence is gone,
    ''' and its teachers dialog saves a teacher's substitution counters.
    ''' </summary>
    <Fact>
    Public Sub CreateMenu_PurgesOrphanReasons_AndEditsTeacherCounters()
        LogInAdmin()
        Dim day As New Date(2026, 9, 28)
        Dim absent = "Μαυρογένους Μαντώ", teacher = "Νοταράς Νεόφυτος"
        AddTeacher(absent, Monday, {"", "ΣΝ1/Ρ97", "", "", "", "", ""})
        AddTeacher(teacher, Monday, {"ΣΝ2/Ρ98", "", "", "", "", "", ""}, totSub:=1)
        Sql("INSERT INTO AbscentTeachers (FullName, AbDate, p2, r2) VALUES (@p0, @p1, N'ΣΝ1', N'Ρ97')", absent, day)
        Sql("INSERT INTO Substitutes_Reasons (FullName, AbDate, FullPart, reason) VALUES (@p0, @p1, 1, 2)", absent, day)
        Sql("INSERT INTO Substitutes_Reasons (FullName, AbDate, FullPart, reason) VALUES (@p0, @p1, 1, 2)", teacher, day)
        FillCaches()
        Dim main As New Global.Melvirel.frmMain
        Dim totals = False
        Try
            WhenShown(Function(x) TypeOf x Is Global.Melvirel.FrmSubstitutes,
                Sub(x)
                    Dim f = DirectCast(x, Global.Melvirel.FrmSubstitutes)
                    Try
                        Assert.Equal(0, Sql("SELECT * FROM Substitutes_Reasons WHERE FullName=@p0", teacher).Rows.Count)
                        Assert.Equal(1, Sql("SELECT * FROM Substitutes_Reasons WHERE FullName=@p0", absent).Rows.Count)
                        Assert.True(f.dgvTeachers.Visible)
                        WhenShown(Function(y) TypeOf y Is Global.Melvirel.frmSubEditTeachers,
                            Sub(y)
                                Dim t = DirectCast(y, Global.Melvirel.frmSubEditTeachers)
                                Try
                                    Dim row = GridRow(t.dgvEditTeachers, t.dgvEditTeachers.Columns("Όνομα").Index, teacher)
                                    t.dgvEditTeachers.CurrentCell = t.dgvEditTeachers.Item("Σύνολο Αναπληρώσεων", row)
                                    t.dgvEditTeachers.CurrentCell.Value = 7
                                    Application.DoEvents()
                                Finally
                                    t.Close()
                                End Try
                            End Sub)
                        f.cmdEditTeachers.PerformClick()
                        ' The totals dialog opens from the same window.
                        WhenShown(Function(y) TypeOf y Is Global.Melvirel.frmSubTotals,
                            Sub(y)
                                totals = True
                                y.Close()
                            End Sub)
                        f.cmdTotals.PerformClick()
                    Finally
                        f.Close()
                    End Try
                End Sub)
            main.msMainMenu_Substitutes_Create.PerformClick()
            Rethrow()
            Assert.Equal(7, CInt(Sql("SELECT TotSub FROM Teachers WHERE FullName=@p0", teacher).Rows(0)(0)))
            Assert.Equal(7, CInt(Global.Melvirel.mdCopyTablesToPublicVar.Teachers_.Select("FullName='" & teacher & "'")(0)("TotSub")))
            Assert.True(totals)
        Finally
            main.Dispose()
        End Try
    End Sub

    ''' <summary>A counter cleared in the teachers dialog is saved, and kept in memory, as 0.</summary>
    <Fact>
    Public Sub EditTeachers_AClearedCounterIsSavedAsZero()
        LogInAdmin()
        Dim teacher = "Φαρμάκης Φίλιππος"
        AddTeacher(teacher, Monday, {"", "", "", "", "", "", ""}, totSub:=4)
        FillCaches()
        Dim f = OpenForm(New Date(2026, 10, 5))
        Try
            WhenShown(Function(y) TypeOf y Is Global.Melvirel.frmSubEditTeachers,
                Sub(y)
                    Dim t = DirectCast(y, Global.Melvirel.frmSubEditTeachers)
                    Try
                        Dim row = GridRow(t.dgvEditTeachers, t.dgvEditTeachers.Columns("Όνομα").Index, teacher)
                        t.dgvEditTeachers.CurrentCell = t.dgvEditTeachers.Item("Σύνολο Αναπληρώσεων", row)
                        t.dgvEditTeachers.CurrentCell.Value = DBNull.Value
                        Application.DoEvents()
                    Finally
                        t.Close()
                    End Try
                End Sub)
            f.cmdEditTeachers.PerformClick()
            Rethrow()
        Finally
            f.Close()
            f.Dispose()
        End Try
        Assert.Equal(0, CInt(Sql("SELECT TotSub FROM Teachers WHERE FullName=@p0", teacher).Rows(0)(0)))
        Assert.Equal(0, CInt(Global.Melvirel.mdCopyTablesToPublicVar.Teachers_.Select("FullName='" & teacher & "'")(0)("TotSub")))
    End Sub

    ''' <summary>
    ''' The cell menu on a substitute sends them an SMS with the period, class and room through the
    ''' default provider (the WebSMS stand-in); its second item messages every substitute of the day.
    ''' </summary>
    <Fact>
    Public Sub CellMenu_SmsToTheSubstitute_ThroughWebSms()
        Using ws As New WebSmsStandIn(10)
            LogInAdmin()
            Dim day As New Date(2026, 9, 21)
            Dim absent = "Ξενάκης Ξενοφών", cover = "Οδυσσέως Ουρανία", phone = "99555001"
            AddTeacher(absent, Monday, {"", "ΣΟ1/Ρ99", "", "", "", "", ""})
            AddTeacher(cover, Monday, {"ΣΟ2/Ρ98", "", "", "", "", "", ""})
            Dim pmp = CStr(Sql("SELECT PMP FROM Teachers WHERE FullName=@p0", cover).Rows(0)(0))
            Sql("INSERT INTO tblUsers (UserName, userFirstName, userLastName, userPMP, userSpecialty, userPassword, xGUID, userPrivilages, userApproved, TeMobile) VALUES (N'urania', N'Ουρανία', N'Οδυσσέως', @p0, N'ΦΙΛ', N'x', N'subst-sms-user', 3, 1, @p1)", pmp, phone)
            Sql("DELETE FROM tblSMS")
            Dim s As New Global.Melvirel.frmSMSsettings
            s.Show()
            Application.DoEvents()
            s.cmdAddProvider.PerformClick()
            s.cbSMSPROVIDER.SelectedItem = "WebSMS"
            s.txtWebSMSEmail.Text = WebSmsStandIn.User
            s.txtWebSMSPassword.Text = WebSmsStandIn.Password
            s.txtWebSMSOriginator.Text = "SCHOOL"
            s.txtWebSMScostpersms.Text = "0,05"
            s.chkWebSMSSetAsDefault.Checked = True
            s.chkWebSMSActive.Checked = True
            s.cmdSave.PerformClick()
            s.Close()
            s.Dispose()
            FillCaches()

            Dim f = OpenForm(day)
            Try
                DeclareAbsent(f, absent)
                Dim lessons = GridRow(f.dgvAbscent, 0, absent)
                f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, lessons - 1)
                f.dgvAbscent.Item(2, lessons - 1).Value = cover
                Application.DoEvents()

                Dim items = RightClick(f, 2, GridRow(f.dgvAbscent, 0, absent) - 1)
                Dim message = items.First(Function(i) i.StartsWith("Αποστολή μηνύματος προς:"))
                Assert.Contains(cover, message)
                Messages.Clear()
                Answers.Enqueue(DialogResult.Yes)
                ClickMenu(f, message)
                Assert.Contains(Messages, Function(m) m = "Αποστολή SMS: Τέλος Αποστολής μηνύματος.")
                Dim sent = Assert.Single(ws.Sent())
                Assert.Equal(phone, sent(3))
                Assert.Contains("ΑΝΑΠΛΗΡΩΣΗ:", sent(5))
                Assert.Contains("ΠΕΡΙΟΔΟΣ: 2", sent(5))
                Assert.Contains("ΤΜΗΜΑ:    ΣΟ1", sent(5))
                Assert.Contains("ΑΙΘΟΥΣΑ:  Ρ99", sent(5))

                ' Every substitute of the day (the ΕΞΩ Β.Δ. cells are left out).
                RightClick(f, 2, GridRow(f.dgvAbscent, 0, absent) - 1)
                Answers.Enqueue(DialogResult.Yes)
                ClickMenu(f, "Ενημέρωση με SMS όλων των Αναπληρωτών")
                Assert.Contains(Messages, Function(m) m = "Αποστολή SMS: Τέλος Αποστολής μηνυμάτων.")
                Assert.Equal(2, ws.Sent().Count)
                Assert.Equal(phone, ws.Sent()(1)(3))
            Finally
                f.Close()
                f.Dispose()
                Sql("DELETE FROM tblSMS")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The day's plan (DecideOrario): the days listed in Settings.days8 have 8 periods, the others 7;
    ''' an absent teacher's 8th period is recorded on such a day.
    ''' </summary>
    <Fact>
    Public Sub DayPlan_EightPeriodsOnTheDaysOfDays8()
        LogInAdmin()
        Dim tuesday As New Date(2026, 9, 15)
        Dim absent = "Πετράκης Πάρις"
        AddTeacher(absent, "Τρίτη", {"ΣΠ1/Ρ81", "", "", "", "", "", ""})
        Sql("DELETE FROM TimeTable WHERE TeacherName=@p0 AND [Day]=N'Τρίτη' AND Period=8", absent)
        Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, N'Τρίτη', 8, N'Μάθημα', N'ΣΠ2', N'Ρ82')", absent)
        FillCaches()
        Sql("UPDATE Settings SET days8=N'Τρίτη;Πέμπτη'")
        Dim f = OpenForm(tuesday)
        Try
            DeclareAbsent(f, absent)
            Assert.Equal(9, f.dgvAbscent.Columns.Count)
            Dim at = Sql("SELECT p1, p8, r8 FROM AbscentTeachers WHERE FullName=@p0", absent).Rows(0)
            Assert.Equal("ΣΠ1", at("p1"))
            Assert.Equal("ΣΠ2", at("p8"))
            Assert.Equal("Ρ82", at("r8"))
            Dim lessons = GridRow(f.dgvAbscent, 0, absent)
            Assert.Equal("ΕΞΩ Β.Δ.", f.dgvAbscent.Item(8, lessons - 1).Value)

            ' Monday is not in days8: seven periods.
            f.DateTimePicker1.Value = tuesday.AddDays(-1).AddHours(9)
            Application.DoEvents()
            Assert.Equal(8, f.dgvAbscent.Columns.Count)
        Finally
            Sql("UPDATE Settings SET days8=N''")
            f.Close()
            f.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' With "classes" picked the list holds the classes of the students; a double-click declares a
    ''' class absent with its lessons and rooms of the day, every period starting as ΕΞΩ Β.Δ.; a
    ''' class of one student too.
    ''' </summary>
    <Fact>
    Public Sub Classes_ListedAndAClassDeclaredAbsent()
        LogInAdmin()
        Dim day As New Date(2026, 11, 2)
        Dim teacher = "Τριανταφύλλου Τάκης"
        AddTeacher(teacher, Monday, {"", "ΣΥ1/Ρ41", "", "ΣΥ1/Ρ42", "", "ΣΥ2/Ρ43", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9501, N'Φιλίππου', N'Φαίδρα', N'ΣΥ1'), (9502, N'Χρυσού', N'Χλόη', N'ΣΥ1'), (9503, N'Ψάλτη', N'Ψυχή', N'ΣΥ2')")
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΣΥ-ΟΜΑΔΑ' FROM Students WHERE AM IN (9501, 9503)")
        FillCaches()
        Dim f = OpenForm(day)
        Try
            f.rbClasses.Checked = True
            Application.DoEvents()
            Assert.Equal("Τμήμα", f.dgvTeachers.Columns(0).Name)
            Assert.NotEqual(-1, GridRow(f.dgvTeachers, 0, "ΣΥ1"))
            Assert.Equal(-1, GridRow(f.dgvTeachers, 0, teacher))
            DeclareAbsent(f, "ΣΥ1")
            Dim at = Sql("SELECT p1, p2, r2, p3, p4, r4 FROM AbscentTeachers WHERE FullName=N'ΣΥ1' AND AbDate=@p0", day).Rows.Cast(Of DataRow).Single()
            Assert.Equal("", at("p1"))
            Assert.Equal("ΣΥ1", at("p2"))
            Assert.Equal("Ρ41", at("r2"))
            Assert.Equal("", at("p3"))
            Assert.Equal("Ρ42", at("r4"))
            Assert.Equal({2, 4}, Sql("SELECT Period FROM Substitutes WHERE SubToWho=N'ΣΥ1' AND dte=@p0 ORDER BY Period", day.ToString("yyyy/MM/dd")).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
            Assert.Equal("ΕΞΩ Β.Δ.", SubstituteOf("ΣΥ1", day, 4))
            ' A class of one student as well.
            DeclareAbsent(f, "ΣΥ2")
            Assert.Equal("Ρ43", Sql("SELECT r6 FROM AbscentTeachers WHERE FullName=N'ΣΥ2' AND AbDate=@p0", day).Rows(0)(0))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The Print menu's student catalogues, one page per class: of every absent class, of the
    ''' classes absent in the last period, and of the periods left without a substitute. Mono's
    ''' printing draws none of their text, so each PDF is known by its pages and their boxes:
    ''' eight header boxes and eight for the one student of each class.
    ''' </summary>
    <Fact>
    Public Sub StudentCatalogues_AllPeriods_LastPeriod_NoSubstitute_ToPdf()
        LogInAdmin()
        Dim day As New Date(2026, 12, 14)
        Dim absent = "Absent Mu", cover = "Cover Nu"
        AddTeacher(absent, Monday, {"", "CAT1/R81", "", "CAT3/R83", "", "", "CAT2/R82"})
        AddTeacher(cover, Monday, {"CAT4/R84", "", "", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9511, N'Catalog', N'One', N'CAT1'), (9512, N'Catalog', N'Two', N'CAT2'), (9513, N'Catalog', N'Three', N'CAT3')")
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim lessons = GridRow(f.dgvAbscent, 0, absent)
            f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, lessons - 1)
            f.dgvAbscent.Item(2, lessons - 1).Value = cover
            Application.DoEvents()
            Assert.Equal(cover, SubstituteOf(absent, day, 2))

            For Each job In {(f.mnuPrint_StudentCatalogue_AllPeriods, 3), (f.mnuPrint_StudentCatalogue_Only7period, 1), (f.mnuPrint_StudentCatalogue_NoSubstitute, 2)}
                Dim since = DateTime.Now
                OkThePrintDialog()
                job.Item1.PerformClick()
                Rethrow()
                Assert.NotNull(RegistrationHost.WaitForPdf(since, Function(pdf) RegistrationHost.PdfPages(pdf) = job.Item2 AndAlso TimeTableGridPrintTests.CellBoxes(pdf) = 16 * job.Item2))
            Next
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>The release date picker shows the stored date and saves the one picked in Settings.</summary>
    <Fact>
    Public Sub ReleaseDate_ShownAndSavedFromItsPicker()
        LogInAdmin()
        FillCaches()
        Sql("UPDATE Settings SET maxDateToViewSubstitutes='2026/10/02'")
        Dim f = OpenForm(New Date(2026, 9, 14))
        Try
            Assert.Equal(New Date(2026, 10, 2), f.dtmaxDateToViewSubstitutes.Value.Date)
            Assert.Equal(New Date(2026, 10, 2), CDate(Sql("SELECT maxDateToViewSubstitutes FROM Settings").Rows(0)(0)))
            f.dtmaxDateToViewSubstitutes.Value = New Date(2026, 10, 9)
            Assert.Equal(New Date(2026, 10, 9), CDate(Sql("SELECT maxDateToViewSubstitutes FROM Settings").Rows(0)(0)))
        Finally
            Sql("UPDATE Settings SET maxDateToViewSubstitutes=NULL")
            f.Close()
            f.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A class that a single swap frees is offered no double swap, though a chain of two teachers
    ''' could free it as well.
    ''' </summary>
    <Fact>
    Public Sub Swaps_NoDoubleSwapForAClassWithASingleOne()
        LogInAdmin()
        Dim day As New Date(2026, 12, 21)
        Dim absent = "Μεταξάς Μάριος", last = "Νικολάου Νεφέλη", first = "Ξυδάκης Ξάνθος"
        AddTeacher(absent, Monday, {"", "", "ΣΧ1/Ρ35", "", "", "", ""})
        ' Free in period 3, with ΣΧ1 in the last period: a single swap. Free in 5 as well, where
        ' the first teacher, free in 3, has ΣΧ1: a double swap.
        AddTeacher(last, Monday, {"ΣΧ2/Ρ36", "", "", "", "", "", "ΣΧ1/Ρ35"})
        AddTeacher(first, Monday, {"ΣΧ3/Ρ37", "", "", "", "ΣΧ1/Ρ35", "", ""})
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim one = Assert.Single(CoChangeRows(f, absent))
            Assert.Equal(last, one.Cells("Αντικαταστάτης 1").Value)
            Assert.Equal(3, one.Cells("Περίοδος Νέα 1").Value)
            Assert.Equal(7, one.Cells("Περίοδος Παλιά 1").Value)
            Assert.True(IsDBNull(one.Cells("Αντικαταστάτης 2").Value))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Picking a candidate shows their timetable of the day beside the list, the period of the
    ''' chosen cell in red.
    ''' </summary>
    <Fact>
    Public Sub CandidateDay_ShownWithTheChosenPeriodInRed()
        LogInAdmin()
        Dim day As New Date(2026, 12, 28)
        Dim absent = "Ορφανού Όλγα", candidate = "Παπαδάκης Παύλος"
        AddTeacher(absent, Monday, {"", "ΣΨ1/Ρ38", "", "", "", "", ""})
        AddTeacher(candidate, Monday, {"ΣΨ2/Ρ39", "", "ΣΨ3/Ρ39", "", "", "", ""})
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            ClickPeriod(f, absent, 2)
            Dim row = ColumnValues(f.dgvP_R, "Όνομα").IndexOf(candidate)
            Assert.NotEqual(-1, row)
            f.dgvP_R.CurrentCell = f.dgvP_R.Item(0, row)
            Application.DoEvents()
            Assert.Equal(candidate, f.lblTeacherName.Text)
            Assert.Equal({"ΣΨ2", "", "ΣΨ3", "", "", "", ""}, ColumnValues(f.dgvDayProg, Monday).ToArray())
            Assert.Equal(Color.Red, f.dgvDayProg.Item(Monday, 1).Style.BackColor)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' With an 8th period on one other day only (days8 names a single day), the timetable still holds
    ''' eight slots a day: on a 7-period day a teacher with one lesson is at school, and with four
    ''' lessons in the week below the weekly limit of eight-slot days (40 free slots), a candidate.
    ''' </summary>
    <Fact>
    Public Sub Candidates_OnASevenPeriodDay_CountOnlyItsPeriods()
        LogInAdmin()
        Dim day As New Date(2026, 11, 16)
        Dim absent = "Ραφαηλίδης Ρένος", candidate = "Σαββίδου Σοφία"
        AddTeacher(absent, Monday, {"", "ΣΞ1/Ρ71", "", "", "", "", ""})
        AddTeacher(candidate, Monday, {"ΣΞ2/Ρ72", "", "", "", "", "", ""})
        Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) SELECT TeacherName, [Day], 8, N'', N'', N'' FROM TimeTable WHERE TeacherName IN (@p0, @p1) AND Period=1", absent, candidate)
        ' Three lessons on Tuesday as well: 36 free slots of 40.
        Sql("UPDATE TimeTable SET Subject=N'Μάθημα', TmSynd=N'ΣΞ3', Room=N'Ρ72' WHERE TeacherName=@p0 AND [Day]=N'Τρίτη' AND Period<4", candidate)
        FillCaches()
        Sql("UPDATE Settings SET days8=N'Πέμπτη'")
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            ClickPeriod(f, absent, 2)
            Assert.Contains(candidate, ColumnValues(f.dgvP_R, "Όνομα"))
        Finally
            Sql("UPDATE Settings SET days8=N''")
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A period given a substitute goes back to ΕΞΩ Β.Δ. when that is typed in again, though another
    ''' absence holds ΕΞΩ Β.Δ. in the same period.
    ''' </summary>
    <Fact>
    Public Sub Substitute_TypedBackToExoBD_WhileAnotherAbsenceHoldsIt()
        LogInAdmin()
        Dim day As New Date(2027, 1, 11)
        Dim absent = "Τζαννής Τίμος", other = "Υψηλάντη Υβόννη", cover = "Φραγκιάς Φώτης"
        AddTeacher(absent, Monday, {"", "ΣΟ1/Ρ73", "", "", "", "", ""})
        AddTeacher(other, Monday, {"", "ΣΟ2/Ρ74", "", "", "", "", ""})
        AddTeacher(cover, Monday, {"ΣΟ3/Ρ75", "", "", "", "", "", ""})
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, other)
            DeclareAbsent(f, absent)
            Dim block = GridRow(f.dgvAbscent, 0, absent) - 1
            f.dgvAbscent.CurrentCell = f.dgvAbscent.Item(2, block)
            f.dgvAbscent.Item(2, block).Value = cover
            Application.DoEvents()
            Assert.Equal(cover, SubstituteOf(absent, day, 2))
            Messages.Clear()
            f.dgvAbscent.Item(2, block).Value = "ΕΞΩ Β.Δ."
            Application.DoEvents()
            Assert.Equal("ΕΞΩ Β.Δ.", SubstituteOf(absent, day, 2))
            Assert.Empty(Messages)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on a double swap applies both moves: the first teacher takes the absent
    ''' period, and the class, now absent in the period the first teacher left, gets the second.
    ''' </summary>
    <Fact>
    Public Sub Swaps_DoubleSwapAppliedByDoubleClick()
        LogInAdmin()
        Dim day As New Date(2027, 1, 18)
        Dim absent = "Χατζή Χρυσάνθη", first = "Ψωμάς Ψάλτης", second = "Ωρολογά Ωραιοζήλη"
        AddTeacher(absent, Monday, {"", "", "", "ΣΡ1/Ρ76", "", "", ""})
        AddTeacher(first, Monday, {"ΣΡ2/Ρ77", "", "", "", "ΣΡ1/Ρ76", "", ""})
        AddTeacher(second, Monday, {"ΣΡ3/Ρ78", "", "", "ΣΡ4/Ρ78", "", "", "ΣΡ1/Ρ76"})
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            Dim swap = Assert.Single(CoChangeRows(f, absent))
            Assert.Equal(second, swap.Cells("Αντικαταστάτης 2").Value)
            Raise(f.dgvCoChanges, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, swap.Index))
            Application.DoEvents()
            Assert.Equal(first & " Αντί 5", SubstituteOf(absent, day, 4))
            Assert.Equal(second & " Αντί 7", SubstituteOf("ΣΡ1", day, 5))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A teacher a swap moves into a period ("X Αντί 7") teaches there: automatic creation gives
    ''' another absence of that period the next candidate, and the candidate list leaves them out.
    ''' </summary>
    <Fact>
    Public Sub Swaps_TheMovedTeacherIsNoCandidateForThatPeriod()
        LogInAdmin()
        Dim day As New Date(2027, 1, 22) ' a Friday, when the other tests' teachers have no lessons
        Dim absent = "Αλεξίου Αλίκη", other = "Βουλγαράκης Βύρων", moved = "Γαλάνης Γερβάσιος", cover = "Δρόσου Δέσποινα"
        AddTeacher(absent, "Παρασκευή", {"", "", "ΣΦ1/Ρ65", "", "", "", ""})
        AddTeacher(other, "Παρασκευή", {"", "", "ΣΦ2/Ρ66", "", "", "", ""})
        AddTeacher(moved, "Παρασκευή", {"ΣΦ3/Ρ67", "", "", "ΣΦ4/Ρ67", "", "", "ΣΦ1/Ρ65"}, totSub:=5)
        AddTeacher(cover, "Παρασκευή", {"ΣΦ5/Ρ68", "", "", "", "", "", ""}, totSub:=1)
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9601, N'Ευαγγέλου', N'Εύα', N'ΣΦ2'), (9602, N'Ζήση', N'Ζωή', N'ΣΦ2')")
        FillCaches()
        Dim f = OpenForm(day)
        Try
            DeclareAbsent(f, absent)
            DeclareAbsent(f, other)
            f.dudMaxOut.SelectedIndex = f.dudMaxOut.Items.IndexOf("1")
            f.cmdAutoCreate.PerformClick()
            Application.DoEvents()
            Assert.Equal(moved & " Αντί 7", SubstituteOf(absent, day, 3))
            Assert.Equal(cover, SubstituteOf(other, day, 3))
            ClickPeriod(f, other, 3)
            Assert.DoesNotContain(moved, ColumnValues(f.dgvP_R, "Όνομα"))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub
End Class
