Imports Xunit
Imports Melvirel

Namespace Absences

    ''' <summary>
    ''' Printing on A4 through the program's own code: the default printer is cups-pdf, whose A4
    ''' paper Mono recognises as PaperKind.A4 once scripts/setup.sh has made the PPD's size exact.
    ''' </summary>
    Public Class PrintTests
        Private Shared ReadOnly Monday As New Date(2026, 3, 2)

        ''' <summary>
        ''' The day report (frmDailyAbsenceReport, print menu) is printed by «Εκτύπωση»
        ''' (MyPrintModule.PrintAbsenceReport) on landscape A4. Mono's libgdiplus leaves out the text
        ''' the report draws into its boxes, so the printout is recognised by its landscape A4 page
        ''' without text and the boxes of its tables. Printed again from the preview, it shows the day again.
        ''' </summary>
        <Fact>
        Public Sub FrmDailyAbsenceReport_PrintsOnLandscapeA4()
            Const Teacher As String = "Εκτύπωση Ημερήσιας Πρώτη"
            Login(Teacher)
            ClearTeacher(Teacher)
            AddStudent(8391, "Μαυρομμάτη", "Μυρτώ", "Τ9Π")
            AddLesson(Teacher, Monday, 3, "Τ9Π", "Βιολογία")
            AddAbsence(8391, Monday, 3, "Τ9Π", "Βιολογία", Teacher)
            LoadTables()
            Using dlg As New WhenShown(Of frmDailyAbsenceReport)(
                Sub(d)
                    d.dtpAbsenceReportDate.Value = Monday
                    RegistrationHost.PrintedPage(Sub() d.btnPrint.PerformClick(), "841 x 595", 50)
                    For Each run In PreviewRenderedTwice(Sub() d.btnPrint.PerformClick())
                        Assert.True(Shows(run(0).Image, "Ημερομηνία: " & Monday.ToLongDateString(), New Drawing.Font("Arial", 12)))
                    Next
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_Print_DailyAbsenceReport_Click")
            End Using
        End Sub

        ''' <summary>
        ''' A class's grid made wider than the page (its surname column dragged wide) prints in two
        ''' sets of columns, a page each (MyPrintModule.dgvPrint); the second set has every student's
        ''' row too, the first one's included. The preview keeps the text the PDF loses.
        ''' </summary>
        <Fact>
        Public Sub FrmClassTotals_GridWiderThanThePage_PrintsEveryRowInEachSetOfColumns()
            Const Teacher As String = "Εκτύπωση Φαρδιού Πίνακα"
            Dim week = SeedWideClass(Teacher)
            Using dlg As New WhenShown(Of frmClassTotals)(
                Sub(d)
                    d.rbWeek.Checked = True
                    d.dtpFrom.Value = week
                    d.DataGridView1.Columns(2).Width = 700
                    Dim pages = PreviewPages(Sub() d.cmdPrint.PerformClick(), True)
                    Assert.Equal(2, pages.Count)
                    For Each name In {"Κατερίνα", "Λάμπρος"}
                        Assert.True(Shows(pages(1), name, d.DataGridView1.Font), name)
                    Next
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_ClassAbsence_Item_Clicked", New ToolStripMenuItem("Τ5Π"))
            End Using
        End Sub

        ''' <summary>
        ''' The class's wide grid printed again from its preview (the print dialog cancelled, as the
        ''' preview's print button does) comes out as the preview shows it: both sets of columns, each
        ''' with the students' rows.
        ''' </summary>
        <Fact>
        Public Sub FrmClassTotals_PrintedAgainFromThePreview_GivesThePagesOfThePreview()
            Const Teacher As String = "Εκτύπωση Από Προεπισκόπηση"
            Dim week = SeedWideClass(Teacher)
            Using dlg As New WhenShown(Of frmClassTotals)(
                Sub(d)
                    d.rbWeek.Checked = True
                    d.dtpFrom.Value = week
                    d.DataGridView1.Columns(2).Width = 700
                    Dim shown = 0
                    Dim again As New List(Of Drawing.Image)
                    Using preview As New WhenShown(Of PrintPreviewDialog)(
                        Sub(p)
                            p.PrintPreviewControl.Refresh()
                            shown = CType(GetType(PrintPreviewControl).GetField("page_infos", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(p.PrintPreviewControl), Drawing.Printing.PreviewPageInfo()).Length
                            Dim pc As New Drawing.Printing.PreviewPrintController
                            p.Document.PrintController = pc
                            p.Document.Print()
                            again.AddRange(pc.GetPreviewPageInfo().Select(Function(page) page.Image))
                            p.Close()
                        End Sub)
                        Using print As New WhenShown(Of Form)(Sub(p) CType(p.CancelButton, Button).PerformClick(), Function(p) p.GetType().Name = "DialogForm" AndAlso p.CancelButton IsNot Nothing)
                            d.cmdPrint.PerformClick()
                        End Using
                    End Using
                    Assert.Equal(2, shown)
                    Assert.Equal(2, again.Count)
                    Assert.True(Shows(again(0), "Καλογήρου", d.DataGridView1.Font))
                    Assert.True(Shows(again(1), "Κατερίνα", d.DataGridView1.Font))
                    d.Close()
                End Sub)
                MainMenu("MsMainMenu_YT_ClassAbsence_Item_Clicked", New ToolStripMenuItem("Τ5Π"))
            End Using
        End Sub

        ''' <summary>Two students of Τ5Π, each absent once in the week of 12 January 2026, which it returns.</summary>
        Private Shared Function SeedWideClass(teacher As String) As Date
            Dim week As New Date(2026, 1, 12)
            Login(teacher)
            ClearTeacher(teacher)
            AddStudent(8397, "Καλογήρου", "Κατερίνα", "Τ5Π")
            AddStudent(8398, "Λοΐζου", "Λάμπρος", "Τ5Π")
            AddAbsence(8397, week, 1, "Τ5Π", "Ιστορία", teacher)
            AddAbsence(8398, week.AddDays(1), 2, "Τ5Π", "Ιστορία", teacher)
            LoadTables()
            Return week
        End Function
    End Class
End Namespace
