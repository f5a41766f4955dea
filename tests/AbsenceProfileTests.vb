Imports Xunit
Imports Melvirel
Imports Melvirel.mdCopyTablesToPublicVar

Namespace Absences

    ''' <summary>
    ''' The jobs that rest on MyModule.CalculateAbsenceTotals: frmStudentProfile (totals, the subjects
    ''' past five times their weekly periods, contact details, the next classmate), frmAbsenceJustify
    ''' (the class teacher's classification of a day's absences), and the rule itself.
    ''' </summary>
    Public Class AbsenceProfileTests
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        <Fact>
        Public Sub FrmStudentProfile_ShowsTotalsFiveTimesSubjectsAndContactDetails()
            Const Teacher As String = "Προφίλ Πρώτος"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8261, "Ψαρρού", "Ψυχή", "Τ97")
            AddStudent(8262, "Ωραιοπούλου", "Ωραία", "Τ97")
            Sql("INSERT INTO StudentChoices (StudentID, Choice) VALUES (@p0, N'Τ97-Αγγλικά')", id)
            Sql("DELETE FROM tblRegistration_Students WHERE AM=8261")
            Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, HomeAddress, TownVillage, StMobNo) VALUES (8261, N'Ψαρρού', N'Ψυχή', N'Οδός Ερμού 5', N'Λευκωσία', N'99826101')")
            AddLesson(Teacher, Monday, 1, "Τ97", "Ιστορία")
            For week = 0 To 5
                AddAbsence(8261, Monday.AddDays(7 * week), 1, "Τ97", "Ιστορία", Teacher)
            Next
            LoadTables()
            Using dlg As New WhenShown(Of frmStudentProfile)(
                Sub(d)
                    Assert.Equal("8261", d.lblStudentAM.Text)
                    Assert.Equal("6", d.lbltotAbs.Text)
                    Dim row = d.dgvAbsence5x.Rows.Cast(Of DataGridViewRow).Single()
                    Assert.Equal("ΙΣΤΟΡΙΑ", row.Cells("Μάθημα").Value)
                    Assert.Equal(6, row.Cells("Σύνολο" & vbNewLine & "Απουσιών").Value)
                    Assert.Equal(7, row.Cells("Όριο").Value)
                    Assert.Contains("Οδός Ερμού 5", d.rtbContactDetails.Text)
                    Assert.Contains("99826101", d.rtbContactDetails.Text)
                    Handle(d, "llblNextStudent_LinkClicked", d.llblNextStudent, New LinkLabelLinkClickedEventArgs(Nothing))
                    Assert.Equal("8262", d.lblStudentAM.Text)
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_StudentProfile_Class_Item_Clicked", New ToolStripMenuItem("8261 Ψαρρού Ψυχή") With {.Tag = CStr(id)})
            End Using
        End Sub

        ''' <summary>
        ''' The profile shows the student's stored photo; a click enlarges it three times (keeping its
        ''' right edge) and a second click brings it back.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentProfile_ShowsThePhotoAndEnlargesItOnClick()
            Const Teacher As String = "Προφίλ Φωτογραφία"
            Login(Teacher)
            Dim id = AddStudent(8263, "Ζαφειρίου", "Ζηνοβία", "Τ95")
            Dim photo As Byte()
            Using bmp As New System.Drawing.Bitmap(30, 40), ms As New IO.MemoryStream
                bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                photo = ms.ToArray()
            End Using
            Sql("UPDATE Students SET Photo=@p0 WHERE StudentID=@p1", photo, id)
            LoadTables()
            Using dlg As New WhenShown(Of frmStudentProfile)(
                Sub(d)
                    Dim pb = d.pbStudentImage
                    Assert.NotNull(pb.BackgroundImage)
                    Assert.Equal(New System.Drawing.Size(30, 40), pb.BackgroundImage.Size)
                    Handle(d, "pbStudentImage_Click", pb, EventArgs.Empty)
                    Assert.Equal(New System.Drawing.Size(480, 639), pb.Size)
                    Handle(d, "pbStudentImage_Click", pb, EventArgs.Empty)
                    Assert.Equal(New System.Drawing.Size(160, 213), pb.Size)
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_StudentProfile_Class_Item_Clicked", New ToolStripMenuItem("8263 Ζαφειρίου Ζηνοβία") With {.Tag = CStr(id)})
            End Using
        End Sub

        ''' <summary>
        ''' The expulsion totals count only submitted punishments (the ones the list shows), and days
        ''' with suspension only in their own total; two grades of one subject both show.
        ''' </summary>
        <Fact>
        Public Sub FrmStudentProfile_TotalsLeaveOutDraftsAndSuspendedDaysAndEveryGradeShows()
            Const Teacher As String = "Προφίλ Ποινές"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8264, "Ηλία", "Ηώ", "Τ96")
            Sql("INSERT INTO tblOffences_Students (of_st_OffenceID, ofStudentID, ofPun_Punishment, ofPun_SavedTemp) VALUES (0, @p0, N'2 μέρες αποβολή', 1), (0, @p0, N'1 μέρα αποβολή με αναστολή;3 μέρες αποβολή', 0)", id)
            AddLesson(Teacher, Monday, 1, "Τ96", "Γεωγραφία")
            Sql("INSERT INTO tblPO (POTeacherName, POStudentID, POGrade, POComments, POSubject, PODate) VALUES (@p0, @p1, N'15', N'Καλά', N'Γεωγραφία', '2026/01/10'), (@p0, @p1, N'18', N'Πολύ καλά', N'Γεωγραφία', '2026/03/10')", Teacher, id)
            LoadTables()
            Using dlg As New WhenShown(Of frmStudentProfile)(
                Sub(d)
                    Assert.Equal("3 μέρες αποβολή", d.lblTotalSuspension.Text)
                    Assert.Equal("1 μέρες αποβολή με αναστολή", d.lblTotalSuspensionAnastolh.Text)
                    Dim grades = CStr(d.dgvOverview.Rows.Cast(Of DataGridViewRow).Single().Cells("Γεωγραφία").Value)
                    Assert.Contains("15 - Καλ", grades)
                    Assert.Contains("18 - Πολ", grades)
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_StudentProfile_Class_Item_Clicked", New ToolStripMenuItem("8264 Ηλία Ηώ") With {.Tag = CStr(id)})
            End Using
        End Sub

        ''' <summary>
        ''' The class teacher sees the day's absences of the class by period and classifies them; the
        ''' save writes one justification a period (frmAbsenceJustify, from frmMain's class menu).
        ''' </summary>
        <Fact>
        Public Sub FrmAbsenceJustify_SavesTheClassTeachersJustifications()
            Const Teacher As String = "Υπεύθυνος Δικαιολογήσεων"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8271, "Αθανασίου", "Άρτεμις", "Τ98")
            AddStudent(8272, "Βλάχου", "Βάσω", "Τ98")
            Sql("DELETE FROM tblJustifyAbsence WHERE StudentID=@p0", id)
            AddLesson(Teacher, Monday, 1, "Τ98", "Μαθηματικά")
            AddLesson(Teacher, Monday, 2, "Τ98", "Φυσική")
            AddAbsence(8271, Monday, 1, "Τ98", "Μαθηματικά", Teacher)
            AddAbsence(8271, Monday, 2, "Τ98", "Φυσική", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmAbsenceJustify)(
                Sub(d)
                    d.DateTimePicker1.Value = Monday
                    Dim row = RowOf(d.dgvWeek, "AM", 8271)
                    Assert.Equal(1, d.dgvWeek.Rows.Count)
                    Assert.Equal(Teacher, CStr(row.Cells("1η Περ.").Value))
                    Assert.Equal(Teacher, CStr(row.Cells("2η Περ.").Value))
                    Assert.Equal("2", d.lbltotAbs.Text)
                    row.Cells("Χαρ. 1").Value = "Δικαιολογημένη Ιατρού"
                    row.Cells("Χαρ. 2").Value = "Αδικαιολόγητη"
                    ' Mono commits the grid's open editor when the form closes, which marks the form
                    ' changed again after the save: that question is answered No.
                    TestHost.Answers.Enqueue(DialogResult.OK)
                    TestHost.Answers.Enqueue(DialogResult.No)
                    ' Clicking «Αποθήκευση» takes the focus off the grid, which ends the row's edit.
                    d.dgvWeek.EndEdit()
                    d.BindingContext(d.dgvWeek.DataSource).EndCurrentEdit()
                    d.cmdSave.PerformClick()
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_JustifyAbsence_Item_Clicked", New ToolStripMenuItem("Τ98"))
            End Using
            Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι αλλαγές αποθηκεύτηκαν με επιτυχία."))
            Dim saved = Sql("SELECT Period, AbJustification FROM tblJustifyAbsence WHERE StudentID=@p0 AND AbDate=@p1 ORDER BY Period", id, Monday).Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("Period")), Function(r) CStr(r("AbJustification")))
            Assert.Equal(7, saved.Count)
            Assert.Equal("Δικαιολογημένη Ιατρού", saved(1))
            Assert.Equal("Αδικαιολόγητη", saved(2))
        End Sub

        ''' <summary>
        ''' CalculateAbsenceTotals: absences plus the lateness turned into absences (each period once),
        ''' the sheets (7 a day), and the counts of each justification.
        ''' </summary>
        <Fact>
        Public Sub CalculateAbsenceTotals_CountsAbsencesSheetsAndJustifications()
            Const Teacher As String = "Σύνολα Κανόνας"
            Login(Teacher)
            ClearTeacher(Teacher)
            Dim id = AddStudent(8251, "Χριστάκη", "Χρύσα", "Τ96")
            AddAbsence(8251, Monday, 1, "Τ96", "Φυσική", Teacher)
            AddAbsence(8251, Monday, 2, "Τ96", "Φυσική", Teacher)
            AddAbsence(8251, Monday.AddDays(1), 1, "Τ96", "Χημεία", Teacher)
            ' Lateness turned into an absence on a period without an absence row counts once more; on
            ' a period with one it does not.
            Sql("INSERT INTO Absence_Delay (StudentID, AbDate, TmSynd, Subject, Period, Teacher, Delay) VALUES (@p0, @p1, N'Τ96', N'Φυσική', 5, @p2, 0)", id, Monday, Teacher)
            Sql("INSERT INTO Absence_Delay (StudentID, AbDate, TmSynd, Subject, Period, Teacher, Delay) VALUES (@p0, @p1, N'Τ96', N'Φυσική', 1, @p2, 0)", id, Monday, Teacher)
            Sql("INSERT INTO Absence_Delay (StudentID, AbDate, TmSynd, Subject, Period, Teacher, Delay) VALUES (@p0, @p1, N'Τ96', N'Φυσική', 2, @p2, 0)", id, Monday, Teacher)
            ' A period justified by a doctor or a parent does not count as an absence, nor as lateness.
            Sql("INSERT INTO tblJustifyAbsence (StudentID, Period, AbDate, AbJustification) VALUES (@p0, 1, @p1, N'Αδικαιολόγητη')", id, Monday)
            Sql("INSERT INTO tblJustifyAbsence (StudentID, Period, AbDate, AbJustification) VALUES (@p0, 2, @p1, N'Δικαιολογημένη Ιατρού')", id, Monday)
            LoadTables()
            Dim totals = MyModule.CalculateAbsenceTotals(id, Nothing, Date.MinValue, Date.MinValue)
            Assert.Equal(3, totals(0))
            ' Item 1 is counted only for a student entered in the first term, as Students has it by default.
            Assert.Equal(2, totals(1))
            Assert.Equal(14, totals(2))
            Assert.Equal({0, 1, 0, 1, 0}, totals.Skip(4).ToArray())
            Dim physics = MyModule.CalculateAbsenceTotals(id, "Φυσική", Monday, Monday)
            Assert.Equal(2, physics(0))
            Assert.Equal(7, physics(2))
        End Sub
    End Class
End Namespace
