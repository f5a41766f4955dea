Imports System.Windows.Forms
Imports Xunit

''' <summary>FrmExams' menu and start: the settings (students per room through FrmGeneralSettings, rooms through FrmAddRoom), the XML backup and restore, the access check and closing.</summary>
Public Class ExamSettingsTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    Private Shared ReadOnly ExamTables As String() = {"tblExams_AbscentStudents", "tblExams_AvailableTeachers", "tblExams_ExtraRooms", "tblExams_Students", "tblExams_SubjectOfficialName", "tblExams_Subjects", "tblExams_TimeTable"}

    Private Shared Function Snapshot() As Dictionary(Of String, List(Of String))
        Return ExamTables.ToDictionary(Function(t) t, Function(t) Sql("SELECT * FROM " & t & " ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v)))).ToList())
    End Function

    ''' <summary>The exam tables go to an XML file from the backup menu and come back from it, identity values included, through the restore menu.</summary>
    <Fact>
    Public Sub BacksUpAndRestoresExamTables()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101'", Teachers(2))
        Sql("INSERT INTO tblExams_AbscentStudents (AM, ExamsSubject, AbsenceReason, AbsenceComments) VALUES (8104, @p0, N'Ασθένεια', N'Με βεβαίωση')", Greek)
        Sql("INSERT INTO tblExams_AvailableTeachers (TeacherName, ExamDate, StartTime, available) VALUES (@p0, N'2026/06/01', N'08:00', 0)", Teachers(1))
        Sql("INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES (N'Αναπλήρωση', N'Αναπλήρωση', N'2026/06/01', N'08:00', N'', @p0)", Greek)
        Sql("INSERT INTO tblExams_SubjectOfficialName (ExamsSubject, SubjectOfficial, SubjectCode, SchoolType, ExamType) VALUES (@p0, N'ΝΕΑ ΕΛΛΗΝΙΚΑ', N'Γ001', 3, 8)", Greek)
        Dim before = Snapshot()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "ExamsBackUp_" & Guid.NewGuid().ToString("N") & ".xml")
        Dim f = Open()
        Try
            Answers.Enqueue(DialogResult.Yes)
            WithFileDialog(Sub() f.mnuExams_BackUp_BackUpExams.PerformClick(), file)
            Assert.True(IO.File.Exists(file))
            Dim ds As New DataSet
            ds.ReadXml(file, XmlReadMode.ReadSchema)
            Assert.Equal(ExamTables.OrderBy(Function(t) t), ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName).OrderBy(Function(t) t))
            Assert.Equal(10, ds.Tables("tblExams_Students").Rows.Count)
            For Each t In ExamTables
                Sql("DELETE FROM " & t)
            Next
            Answers.Enqueue(DialogResult.Yes)
            WithFileDialog(Sub() f.mnuExams_BackUp_RestoreExams.PerformClick(), file)
            Assert.Equal(before, Snapshot())
            Assert.Contains(Messages, Function(m) m.Contains("Η επαναφορά ολοκληρώθηκε με επιτυχία"))
        Finally
            f.Close()
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>The students-per-room setting: FrmGeneralSettings opens on its exams page only, saves the value, and the seating of FrmExams uses it.</summary>
    <Fact>
    Public Sub SetsStudentsPerRoom()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            Dim pages = CStr(WhileShown(Of Global.Melvirel.FrmGeneralSettings)(Sub() f.mnuExams_Settings_StndsPRoom.PerformClick(),
                Function(d)
                    Dim names = String.Join(",", d.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
                    d.nudMaxStPerRoom_Exams.Value = 3
                    d.cbExamsStudentSortMode.SelectedIndex = 2
                    d.cmdSave.PerformClick()
                    Return names
                End Function))
            Assert.Equal("TabPage14", pages)
            Assert.Equal({"3", "2"}, Sql("SELECT MaxStPerRoom_Exams, ExamsStudentSortMode FROM Settings").Rows(0).ItemArray.Select(Function(v) CStr(v)))
            ShowTab(f.TabControl1, f.TabPage3)
            ' Six students, three seats a room: two rooms.
            Assert.Equal("Η ανάθεση αιθουσών έγινε αυτόματα (2)", f.Label3.Text)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The rooms setting: FrmAddRoom lists the school's rooms; one added and one deleted are saved, and the room list of the seating offers the new one.</summary>
    <Fact>
    Public Sub EditsRooms()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            Dim listed = CStr(WhileShown(Of Global.Melvirel.FrmAddRoom)(Sub() f.mnuExams_Settings_EditRooms.PerformClick(),
                Function(d)
                    Dim grid = d.dgvRooms
                    Dim names = String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(1).Value)).Where(Function(n) n.StartsWith("ΕΞ-")))
                    Dim table = CType(grid.DataSource, DataTable)
                    ' A room typed into the new row, and ΕΞ-103 deleted with its button.
                    table.Rows.Add(Nothing, "ΕΞ-104", "R104", 1)
                    Dim r103 = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "ΕΞ-103")
                    grid.CurrentCell = r103.Cells(1)
                    Answers.Enqueue(DialogResult.Yes)
                    d.btnDeleteOne.PerformClick()
                    d.btnSave.PerformClick()
                    Return names
                End Function))
            Assert.Equal("ΕΞ-101,ΕΞ-102,ΕΞ-103", listed)
            Assert.Equal({"ΕΞ-101|R101", "ΕΞ-102|R102", "ΕΞ-104|R104"}, Sql("SELECT RoomName, RoomCode FROM tblExtraRooms WHERE RoomName LIKE N'ΕΞ-%' ORDER BY RoomName").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)))
            Assert.Contains(Global.Melvirel.mdCopyTablesToPublicVar.tblExtraRooms_.Rows.Cast(Of DataRow), Function(r) CStr(r("RoomCode")) = "R104")
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>A teacher without an administrator's duty sees only the prints and the absences, and no menu; an approved duty of type 9 gives back every tab.</summary>
    <Fact>
    Public Sub LimitsTabsToPrintsAndAbsencesForTeachers()
        Seed()
        Global.Melvirel.My.MySettings.Default.xGUID = "exams-teacher-0"
        Global.Melvirel.MyModule.TeacherName = Teachers(0)
        Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName=@p0", Teachers(0))
        Dim f = Open()
        Try
            Assert.Equal({"TabPage8", "TabPage21"}, f.TabControl1.TabPages.Cast(Of TabPage).Select(Function(p) p.Name))
            Assert.False(f.mnuExams.Visible)
        Finally
            f.Close()
        End Try
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 9, N'', 1)", Teachers(0))
        f = Open()
        Try
            Assert.Equal(7, f.TabControl1.TabPages.Count)
            f.cmdBack.PerformClick()
            Pump()
            Assert.True(f.IsDisposed OrElse Not f.Visible)
        Finally
            f.Close()
            Sql("DELETE FROM tblExtraDuties WHERE dtTeacherName=@p0", Teachers(0))
        End Try
    End Sub
End Class
