Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>The lists of offences (frmViewEditOffences) and of a pupil's punishments (FrmViewStudentPunishments).</summary>
Public Class OffenceViewTests

    Private Shared Function Ids(dgv As DataGridView) As List(Of Integer)
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("OffenceID").Value)).ToList()
    End Function

    <Fact>
    Public Sub ViewEditOffences_ListsMyOffences_AndSearches()
        OffenceFixture.Seed()
        Dim draft = OffenceFixture.FileOffence("Ζωγραφιές στο θρανίο", temp:=True)
        Dim sent = OffenceFixture.FileOffence("Φασαρία στο διάδρομο", temp:=False)

        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        FormDriver.Pump()
        ' A teacher without duties sees only the first tab, with both of his reports.
        Assert.Equal(1, f.TabOff.TabPages.Count)
        Assert.Contains(draft, Ids(f.dgvMyOffences))
        Assert.Contains(sent, Ids(f.dgvMyOffences))
        Dim draftRow = f.dgvMyOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = draft)
        Assert.Equal(Color.White, draftRow.DefaultCellStyle.BackColor)

        f.txtSearch.Text = "θρανίο"
        FormDriver.Pump()
        Assert.Equal({draft}, Ids(f.dgvMyOffences).ToArray())
        f.txtSearch.Text = "Βασιλείου"
        FormDriver.Pump()
        Assert.Equal({draft, sent}.OrderBy(Function(i) i), Ids(f.dgvMyOffences).OrderBy(Function(i) i))
        f.txtSearch.Text = ""
        f.txtSearchAM.Text = "6101"
        FormDriver.Pump()
        Assert.Equal({draft, sent}.OrderBy(Function(i) i), Ids(f.dgvMyOffences).OrderBy(Function(i) i))
        f.txtSearchAM.Text = "6109"
        FormDriver.Pump()
        Assert.Empty(Ids(f.dgvMyOffences))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The assistant head sees the submitted report of his class (not the draft), filters it by his name and opens it.</summary>
    <Fact>
    Public Sub ViewEditOffences_AssistantHeadSeesAndOpensHisClasssReport()
        OffenceFixture.Seed()
        Dim draft = OffenceFixture.FileOffence("Πρόχειρη καταγγελία", temp:=True)
        Dim sent = OffenceFixture.FileOffence("Ύβρεις προς καθηγητή", temp:=False)
        OffenceFixture.LogIn(OffenceFixture.BD, OffenceFixture.BDGuid)

        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        FormDriver.Pump()
        Assert.Equal(2, f.TabOff.TabPages.Count)
        Assert.Contains(sent, Ids(f.dgvOtherOffences))
        Assert.DoesNotContain(draft, Ids(f.dgvOtherOffences))
        Assert.Equal(OffenceFixture.BD, f.cbTeacherBD.Text)
        Assert.Contains(OffenceFixture.ClassName, f.cbClassBD.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        f.cbClassBD.SelectedItem = OffenceFixture.ClassName
        FormDriver.Pump()
        Assert.Contains(sent, Ids(f.dgvOtherOffences))

        f.TabOff.SelectedTab = f.MyClassOff
        FormDriver.Pump()
        Dim row = f.dgvOtherOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        Assert.Equal(0, CInt(row.Cells("Διαβάστηκε").Value))
        f.dgvOtherOffences.CurrentCell = row.Cells("Παράπτωμα")
        Dim opened As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.Frmoffense)(
            Sub(o)
                opened = o.txtOffenceName.Text
                o.Close()
            End Sub)
        FormDriver.Raise(f.dgvOtherOffences, "OnCellDoubleClick", New DataGridViewCellEventArgs(row.Cells("Παράπτωμα").ColumnIndex, row.Index))
        FormDriver.Pump()
        Assert.Equal("Ύβρεις προς καθηγητή", opened)
        ' Opening it marked it as read by the assistant head; the reloaded list shows it.
        row = f.dgvOtherOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        Assert.Equal(1, CInt(row.Cells("Διαβάστηκε").Value))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    <Fact>
    Public Sub ViewEditOffences_PrintsTheSelectedOffences()
        OffenceFixture.Seed()
        Dim sent = OffenceFixture.FileOffence("Ζημιά στον προβολέα", temp:=False)
        Dim f As New Global.Melvirel.frmViewEditOffences(-1)
        f.Show()
        FormDriver.Pump()
        Dim row = f.dgvMyOffences.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("OffenceID").Value) = sent)
        f.dgvMyOffences.ClearSelection()
        row.Selected = True
        Dim since = DateTime.Now
        FormDriver.PrintDialogOK()
        f.btnPrint.PerformClick()
        FormDriver.Pump()
        Assert.NotNull(FormDriver.WaitForPdf(since, "Περιγραφή του συμβάντος: Ζημιά στον προβολέα."))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>The assistant head browses his class, finds the pupil's punishment, opens the report from it and prints the pupil's behaviour sheet.</summary>
    <Fact>
    Public Sub StudentPunishments_ListsThePupilsPunishments()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Σκασιαρχείο", temp:=False)
        OffenceFixture.Punish(id, 1, 1)

        Dim f As New Global.Melvirel.FrmViewStudentPunishments(0, False)
        f.Show()
        FormDriver.Pump()
        Dim cls = f.dgvClasses.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Τμήμα").Value) = OffenceFixture.ClassName)
        Assert.Equal(Color.Red, cls.Cells(0).Style.BackColor)
        f.dgvClasses.CurrentCell = cls.Cells(0)
        FormDriver.Pump()
        Assert.Equal(2, f.dgvStudents.Rows.Count)
        Dim pupil = f.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("AM").Value) = 6102)
        f.dgvStudents.CurrentCell = pupil.Cells("AM")
        FormDriver.Pump()
        Assert.Equal("6102 Βασιλείου Άννα", f.lblStudentsName.Text)
        Dim pun = Assert.Single(f.dgvPunishments.Rows.Cast(Of DataGridViewRow))
        Assert.Equal("Σκασιαρχείο", pun.Cells("Παράπτωμα").Value)
        Assert.Equal("2 μέρες αποβολή", pun.Cells("Ποινή").Value)
        Assert.Equal(OffenceFixture.BD, pun.Cells("Καθηγητής που επέβαλε ποινή").Value)

        Dim opened As String = Nothing
        FormDriver.OnDialog(Of Global.Melvirel.Frmoffense)(
            Sub(o)
                opened = o.txtOffenceName.Text
                o.Close()
            End Sub)
        f.dgvPunishments.CurrentCell = pun.Cells("Παράπτωμα")
        FormDriver.Raise(f.dgvPunishments, "OnCellDoubleClick", New DataGridViewCellEventArgs(pun.Cells("Παράπτωμα").ColumnIndex, pun.Index))
        FormDriver.Pump()
        Assert.Equal("Σκασιαρχείο", opened)

        Dim since = DateTime.Now
        FormDriver.PrintDialogOK()
        f.cmdPrintDSM.PerformClick()
        FormDriver.Pump()
        ' Mono's printing keeps only the school's name of this sheet (see SubmittedOffence_IsPrinted).
        Assert.NotNull(FormDriver.WaitForPdf(since, "Σχολείο"))
        f.Close()
        f.Dispose()
        FormDriver.NoErrors()
    End Sub

    ''' <summary>
    ''' The assistant head prints the punishment overview of his class from the menu. Mono's
    ''' libgdiplus leaves out the text this print draws into its boxes, so the printout is found by its
    ''' landscape A4 page without text and its boxes: per pupil a row, and one of six cells per punishment.
    ''' </summary>
    <Fact>
    Public Sub StudentPunishments_PrintsTheClassOverview()
        OffenceFixture.Seed()
        Dim id = OffenceFixture.FileOffence("Αντιγραφή σε διαγώνισμα", temp:=False)
        OffenceFixture.Punish(id, 0, 0)
        Dim f As New Global.Melvirel.FrmViewStudentPunishments(0, False)
        Try
            f.Show()
            FormDriver.Pump()
            Dim cls = f.dgvClasses.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Τμήμα").Value) = OffenceFixture.ClassName)
            f.dgvClasses.ClearSelection()
            f.dgvClasses.CurrentCell = cls.Cells("Τμήμα")
            cls.Selected = True
            FormDriver.Pump()
            Dim since = DateTime.Now
            FormDriver.PrintDialogOK()
            f.msMainMenu_Print_PrintClassPunishmentOverview.PerformClick()
            FormDriver.Pump()
            Assert.Equal(0, FormDriver.PendingDialogs)
            Assert.NotNull(PrintedBoxes.WaitFor(since, "841 x 595", 2 * (1 + 6)))
            FormDriver.NoErrors()
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub
End Class

''' <summary>
''' Finds a printout whose text Mono's libgdiplus left out: the first PDF cups-pdf wrote since the
''' given time with the given page size, no text, and exactly the given number of rectangles stroked.
''' </summary>
Public NotInheritable Class PrintedBoxes
    Public Shared Function WaitFor(since As DateTime, size As String, boxes As Integer) As String
        Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim watch = Stopwatch.StartNew()
        While watch.Elapsed.TotalSeconds < 60
            For Each file In IO.Directory.GetFiles(dir, "*.pdf")
                If IO.File.GetLastWriteTime(file) < since.AddSeconds(-1) Then Continue For
                If FormDriver.PdfText(file).Trim() <> "" OrElse Not Info(file).Contains(size) Then Continue For
                If Count(file) = boxes Then Return file
            Next
            Application.DoEvents()
            Threading.Thread.Sleep(250)
        End While
        Return Nothing
    End Function

    Private Shared Function Info(file As String) As String
        Try
            Dim psi As New ProcessStartInfo("pdfinfo", """" & file & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            Using p = Process.Start(psi)
                Dim text = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return text
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>The rectangles stroked ("re S") in the PDF's Flate-compressed content streams.</summary>
    Public Shared Function Count(file As String) As Integer
        Dim bytes = IO.File.ReadAllBytes(file)
        Dim raw = Global.System.Text.Encoding.GetEncoding(28591).GetString(bytes)
        Dim total = 0
        Dim at = raw.IndexOf("stream" & vbLf)
        While at >= 0
            Dim start = at + 7
            Dim [end] = raw.IndexOf("endstream", start)
            If [end] < 0 Then Exit While
            Try
                Using ms As New IO.MemoryStream(bytes, start + 2, [end] - start - 2)
                    Using z As New IO.Compression.DeflateStream(ms, IO.Compression.CompressionMode.Decompress)
                        Dim content = New IO.StreamReader(z, Global.System.Text.Encoding.GetEncoding(28591)).ReadToEnd()
                        total += Global.System.Text.RegularExpressions.Regex.Matches(content, "\sre\s+S\s").Count
                    End Using
                End Using
            Catch ex As Exception
            End Try
            at = raw.IndexOf("stream" & vbLf, [end] + 9)
        End While
        Return total
    End Function
End Class
