' Holds the state of the exams form and, in its constructor, fills two pairs of lookup tables, one
' pair for codes such as "Β006" and one, the Gymnasio pair, for codes such as "4Β". In each pair
' the first table turns a subject label into a code and the second turns that code into an
' upper-case subject title. Every value of a first table is a key of its second, so any listed
' label can be chained through both. The tables are filled before InitializeComponent runs, and
' Dispose releases the designer components before the base form is disposed.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileIO
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.WebControls
Imports System.Management
Imports Ζευς


Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as "TimeTable" and is a plain field, so it can be reassigned at run time.
    ''' </summary>
    Private TimeTable2Use As String = "TimeTable"
    ''' <summary>
    ''' Both vacancy counts are only starting values and can be changed after construction.
    ''' </summary>
    Private Room_Vacancies As Integer = 20 'DEFAULT NUMBER OF ROOM VACANCIES
    Private facilities_Room_Vacancies As Integer = 16 'DEFAULT NUMBER OF FACILITIES ROOM VACANCIES


    ''' <summary>
    ''' Day-first date patterns with slash or dash separators, in four-digit and two-digit year
    ''' forms, padded and unpadded.
    ''' </summary>
    Private ReadOnly format() As String =
        {"dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "dd/MM/yy", "d/M/yy", "dd-MM-yy"}

    ''' <summary>
    ''' Starts at 0 and is an Integer, so it can hold more than two states.
    ''' </summary>
    Private sort_mode As Integer = 0
    ''' <summary>
    ''' Starts True, so automatic changes to the start count date are allowed until something clears
    ''' it.
    ''' </summary>
    Private allowAutoChangedtpStartCountDate As Boolean = True

    ''' <summary>
    ''' Both change flags start False, so a freshly opened form reports no unsaved grid edits.
    ''' </summary>
    Private dgvRooms_Changed As Boolean = False
    Private dgvRoomsForExams_Changed As Boolean = False
    ' The session (date, start time) whose rooms dgvRoomsForExams shows, which CmdSaveSups saves.
    Private dgvRoomsForExams_Date As String, dgvRoomsForExams_Time As DateTime

    ''' <summary>
    ''' Starts empty rather than Nothing, so string comparisons on it need no null check.
    ''' </summary>
    Dim selected_Teacher_for_addColoursToDates As String = ""
    'CREATING REPORT VARIABLES STARTS
    Dim PageNo As Integer = 1
    ''' <summary>
    ''' The report counters start at 0, together with PageNo at 1, and are fields, so their values
    ''' last across calls that use them.
    ''' </summary>
    Dim LastRec As Integer = 0
    'CREATING REPORT VARIABLES ENDS

    Dim ParalaviEpitropi As Boolean = False

    ''' <summary>
    ''' Both print options start False.
    ''' </summary>
    Dim PrintWithTeachers As Boolean = False
    Dim PrintWithTeaching As Boolean = False
    ''' <summary>
    ''' Starts empty rather than Nothing.
    ''' </summary>
    Dim stTeaching_All As String = ""

    ''' <summary>
    ''' These extra record counters also start at 0 and, as fields, keep their values between calls.
    ''' </summary>
    Dim LastRec2 As Integer = 0
    Dim LastRec3 As Integer = 0
    Dim LastRec4 As Integer = 0

    ''' <summary>
    ''' AA2_Count and LastRoomRec start at 0.
    ''' </summary>
    Dim AA2_Count As Integer = 0
    Dim LastRoomRec As Integer = 0

    ''' <summary>
    ''' Each form instance creates its own checked list box, drop-down and tooltip when it is
    ''' constructed.
    ''' </summary>
    Dim mCheckedListBox As New CheckedListBox
    Dim mPopup As New ToolStripDropDown
    Dim tooltip As New ToolTip()

    ' Initialize a variable to keep track of the previously focused row
    Dim lastRow As Integer = -1

    ''' <summary>
    ''' The dictionaries are built before InitializeComponent, so they already exist while the
    ''' designer code creates controls and wires their events.
    ''' </summary>
    Public Sub New()

        ' Keys are compared exactly, case included, so a label must match an entry character for
        ' character. For example "Αγγλικά κατ (Β)" gives "Β006", which MapFields_ExamCodes turns
        ' into "ΑΓΓΛΙΚΑ". Two labels lead to different history codes: "Ιστορία (Α)" maps to
        ' "Α004ΚΚ" and "Ιστορία Προσ (Α)" maps to "Α004". A duplicate key in this initializer
        ' would make Add throw and stop the form from being constructed.
        MapFields_ExamSubjects = New Dictionary(Of String, String) From
            {
            {"Αγγλικά κατ (Β)", "Β006"},
            {"Αγγλικά κατ (Γ)", "Γ006"},
            {"Αγγλικά Προσ (Α)", "Α006"},
            {"Αρχαία κατ (Β)", "Β036"},
            {"Αρχαία κατ (Γ)", "Γ036"},
            {"Αρχαία Προσ (Α)", "Α036"},
            {"Αρχιτ. Σχέδιο κατ (Β)", "Β023"},
            {"Αρχιτ. Σχέδιο κατ (Γ)", "Γ023"},
            {"Βιολογία (Α)", "Α021"},
            {"Βιολογία κατ (Β)", "Β021"},
            {"Βιολογία κατ (Γ)", "Γ021"},
            {"Γαλλικά κατ (Β)", "Β007"},
            {"Γαλλικά κατ (Γ)", "Γ007"},
            {"Γερμανικά κατ (Β)", "Β008"},
            {"Γερμανικά κατ (Γ)", "Γ008"},
            {"Δίκτυα κατ (Β)", "Β060"},
            {"Δίκτυα κατ (Γ)", "Γ060"},
            {"Εικαστικές Εφ. κατ (Β)", "Β044"},
            {"Εικαστικές Εφ. κατ (Γ)", "Γ044"},
            {"Ελεύθερο Σχέδιο κατ (Β)", "Β022"},
            {"Ελεύθερο Σχέδιο κατ (Γ)", "Γ022"},
            {"Εμπορ-Marketing κατ (Β)", "Β071"},
            {"Εμπορ-Marketing κατ (Γ)", "Γ071"},
            {"Εφ.Πληροφορικής κατ (Β)", "Β070"},
            {"Εφ.Πληροφορικής κατ (Γ)", "Γ070"},
            {"Θέατρο κατ (Β)", "Β068"},
            {"Θέατρο κατ (Γ)", "Γ068"},
            {"Θέματα Τέχνης κατ (Β)", "Β059"},
            {"Θέματα Τέχνης κατ (Γ)", "Γ059"},
            {"Ισπανικά κατ (Β)", "Β010"},
            {"Ισπανικά κατ (Γ)", "Γ010"},
            {"Ιστορία (Α)", "Α004ΚΚ"},
            {"Ιστορία κατ (Β)", "Β004"},
            {"Ιστορία κατ (Γ)", "Γ004"},
            {"Ιστορία Προσ (Α)", "Α004"},
            {"Ιταλικά κατ (Β)", "Β009"},
            {"Ιταλικά κατ (Γ)", "Γ009"},
            {"Λατινικά κατ (Β)", "Β005"},
            {"Λατινικά κατ (Γ)", "Γ005"},
            {"Λογιστική κατ (Β)", "Β025"},
            {"Λογιστική κατ (Γ)", "Γ025"},
            {"Μαθηματικά (Α)", "Α043"},
            {"Μαθηματικά κατ (Β)", "Β037"},
            {"Μαθηματικά κατ (Γ)", "Γ037"},
            {"Μαθηματικά Προσ (Α)", "Α037"},
            {"Νέα Ελληνικά (Α)", "Α001"},
            {"Νέα Ελληνικά (Β)", "Β001"},
            {"Νέα Ελληνικά (Γ)", "Γ001"},
            {"Οικογ. Αγωγή κατ (Β)", "Β042"},
            {"Οικογ. Αγωγή κατ (Γ)", "Γ042"},
            {"Οικονομικά Προσ (Α)", "Α024"},
            {"Οργάν. Γραφείου κατ (Β)", "Β054"},
            {"Οργάν. Γραφείου κατ (Γ)", "Γ054"},
            {"Πληροφορική (Γ)", "Γ015"},
            {"Πληροφορική κατ (Β)", "Β015"},
            {"Πολιτ. Οικονομία κατ (Β)", "Β024"},
            {"Πολιτ. Οικονομία κατ (Γ)", "Γ024"},
            {"Ρωσικά κατ (Β)", "Β041"},
            {"Ρωσικά κατ (Γ)", "Γ041"},
            {"Τεχνολογία κατ (Β)", "Β039"},
            {"Τεχνολογία κατ (Γ)", "Γ039"},
            {"Φυσική κατ (Β)", "Β038"},
            {"Φυσική κατ (Γ)", "Γ038"},
            {"Φυσική Προσ (Α)", "Α038"},
            {"Χημεία (Α)", "Α019"},
            {"Χημεία κατ (Β)", "Β019"},
            {"Χημεία κατ (Γ)", "Γ019"}
            }


        ' Holds more codes than the subject table produces. For example "Α012" and "Β011" are
        ' titled here but no label maps to them, so they are reachable only when a code is looked
        ' up directly.
        MapFields_ExamCodes = New Dictionary(Of String, String) From
            {
            {"Α001", "ΝΕΑ ΕΛΛΗΝΙΚΑ"},
            {"Α004", "ΙΣΤΟΡΙΑ (ΠΡΟΣ)"},
            {"Α004ΚΚ", "ΙΣΤΟΡΙΑ ΚΚ"},
            {"Α006", "ΑΓΓΛΙΚΑ (ΠΡΟΣ)"},
            {"Α012", "ΑΡΜΕΝΙΚΑ"},
            {"Α019", "ΧΗΜΕΙΑ"},
            {"Α021", "ΒΙΟΛΟΓΙΑ"},
            {"Α024", "ΟΙΚΟΝΟΜΙΚΑ (ΠΡΟΣ)"},
            {"Α036", "ΑΡΧΑΙΑ ΕΛΛΗΝΙΚΑ (ΠΡΟΣ)"},
            {"Α037", "ΜΑΘΗΜΑΤΙΚΑ (ΠΡΟΣ)"},
            {"Α038", "ΦΥΣΙΚΗ (ΠΡΟΣ)"},
            {"Α043", "ΜΑΘΗΜΑΤΙΚΑ ΚΚ"},
            {"Β001", "ΝΕΑ ΕΛΛΗΝΙΚΑ"},
            {"Β004", "ΙΣΤΟΡΙΑ ΚΑΤΕΥΘΥΝΣΗΣ"},
            {"Β005", "ΛΑΤΙΝΙΚΑ"},
            {"Β006", "ΑΓΓΛΙΚΑ"},
            {"Β007", "ΓΑΛΛΙΚΑ"},
            {"Β008", "ΓΕΡΜΑΝΙΚΑ"},
            {"Β009", "ΙΤΑΛΙΚΑ"},
            {"Β010", "ΙΣΠΑΝΙΚΑ"},
            {"Β011", "ΤΟΥΡΚΙΚΑ"},
            {"Β015", "ΠΛΗΡΟΦΟΡΙΚΗ"},
            {"Β019", "ΧΗΜΕΙΑ"},
            {"Β021", "ΒΙΟΛΟΓΙΑ"},
            {"Β022", "ΕΛΕΥΘΕΡΟ ΠΡΟΟΠΤΙΚΟ ΣΧΕΔΙΟ"},
            {"Β023", "ΑΡΧΙΤΕΚΤ.–ΤΕΧΝΙΚΟ ΣΧΕΔΙΟ"},
            {"Β024", "ΟΙΚΟΝΟΜΙΚΑ"},
            {"Β025", "ΛΟΓΙΣΤΙΚΗ"},
            {"Β036", "ΑΡΧΑΙΑ ΕΛΛΗΝΙΚΑ"},
            {"Β037", "ΜΑΘΗΜΑΤΙΚΑ ΚΑΤΕΥΘΥΝΣΗΣ"},
            {"Β038", "ΦΥΣΙΚΗ"},
            {"Β039", "ΣΧΕΔΙΑΣΜΟΣ & ΤΕΧΝΟΛΟΓΙΑ"},
            {"Β041", "ΡΩΣΙΚΑ"},
            {"Β042", "OIKIAKH OIKONOMIA"},
            {"Β044", "ΕΙΚΑΣΤΙΚΕΣ ΕΦΑΡΜΟΓΕΣ"},
            {"Β054", "ΟΡΓΑΝΩΣΗ ΚΑΙ ΔIΟΙΚΗΣΗ ΕΠΙΧΕΙΡΗΣΕΩΝ"},
            {"Β059", "ΘΕΜΑΤΑ ΤΕΧΝΗΣ"},
            {"Β060", "ΔΙΚΤΥΑ"},
            {"Β063", "ΦΥΣΙΚΗ ΑΓΩΓΗ-ΟΛΥΜΠΙΑΚΗ ΠΑΙΔΕΙΑ"},
            {"Β064", "ΜΟΥΣΙΚΗ"},
            {"Β068", "ΘΕΑΤΡΟΛΟΓΙΑ"},
            {"Β070", "ΕΦΑΡΜΟΓΕΣ ΠΛΗΡΟΦΟΡΙΚΗΣ"},
            {"Β071", "ΕΜΠΟΡΙΚΑ-ΜΑΡΚΕΤΙΝΓΚ"},
            {"Β073", "ΛΟΓΙΚΗ-ΦΙΛΟΣΟΦΙΑ"},
            {"Β074", "ΛΟΓΟΤΕΧΝΙΑ"},
            {"Γ001", "ΝΕΑ ΕΛΛΗΝΙΚΑ"},
            {"Γ004", "ΙΣΤΟΡΙΑ ΚΑΤΕΥΘΥΝΣΗΣ"},
            {"Γ005", "ΛΑΤΙΝΙΚΑ"},
            {"Γ006", "ΑΓΓΛΙΚΑ"},
            {"Γ007", "ΓΑΛΛΙΚΑ"},
            {"Γ008", "ΓΕΡΜΑΝΙΚΑ"},
            {"Γ009", "ΙΤΑΛΙΚΑ"},
            {"Γ010", "ΙΣΠΑΝΙΚΑ"},
            {"Γ011", "ΤΟΥΡΚΙΚΑ"},
            {"Γ015", "ΠΛΗΡΟΦΟΡΙΚΗ"},
            {"Γ019", "ΧΗΜΕΙΑ"},
            {"Γ021", "ΒΙΟΛΟΓΙΑ"},
            {"Γ022", "ΕΛΕΥΘΕΡΟ - ΠΡΟΟΠΤΙΚΟ ΣΧΕΔΙΟ"},
            {"Γ023", "ΑΡΧΙΤΕΚΤ.-ΤΕΧΝΙΚΟ ΣΧΕΔΙΟ"},
            {"Γ024", "ΟΙΚΟΝΟΜΙΚΑ"},
            {"Γ025", "ΛΟΓΙΣΤΙΚΗ"},
            {"Γ036", "ΑΡΧΑΙΑ ΕΛΛΗΝΙΚΑ"},
            {"Γ037", "ΜΑΘΗΜΑΤΙΚΑ ΚΑΤΕΥΘΥΝΣΗΣ"},
            {"Γ038", "ΦΥΣΙΚΗ"},
            {"Γ039", "ΣΧΕΔΙΑΣΜΟΣ & ΤΕΧΝΟΛΟΓΙΑ"},
            {"Γ041", "ΡΩΣΙΚΑ"},
            {"Γ042", "ΟΙΚΙΑΚΗ ΟΙΚΟΝΟΜΙΑ"},
            {"Γ044", "ΕΙΚΑΣΤΙΚΕΣ ΕΦΑΡΜΟΓΕΣ"},
            {"Γ054", "ΟΡΓΑΝΩΣΗ ΚΑΙ ΔIΟΙΚΗΣΗ ΕΠΙΧΕΙΡΗΣΕΩΝ"},
            {"Γ059", "ΘΕΜΑΤΑ ΤΕΧΝΗΣ"},
            {"Γ060", "ΔΙΚΤΥA"},
            {"Γ063", "ΦΥΣΙΚΗ ΑΓΩΓΗ-ΟΛΥΜΠΙΑΚΗ ΠΑΙΔΕΙΑ"},
            {"Γ064", "ΜΟΥΣΙΚΗ"},
            {"Γ068", "ΘΕΑΤΡΟΛΟΓΙΑ"},
            {"Γ070", "ΕΦΑΡΜΟΓΕΣ ΠΛΗΡΟΦΟΡΙΚΗΣ"},
            {"Γ071", "ΕΜΠΟΡΙΚΑ-ΜΑΡΚΕΤΙΝΓΚ"},
            {"Γ073", "ΛΟΓΙΚΗ-ΦΙΛΟΣΟΦΙΑ"},
            {"Γ074", "ΛΟΓΟΤΕΧΝΙΑ"}
            }

        ' Each subject and class appears three times, in upper case, in title case and with a
        ' lower-case first bracket, because the lookup is case-sensitive. For example "Φυσική (β)
        ' (Β)" and "ΦΥΣΙΚΗ (Β) (Β)" both give "4Β", which MapFields_ExamCodes_Gymnasio turns into
        ' "ΦΥΣΙΚΗ". A fourth spelling would not be found.
        MapFields_ExamSubjects_Gymnasio = New Dictionary(Of String, String) From
            {
            {"ΝΕΑ ΕΛΛΗΝΙΚΑ (Α) (Α)", "1Α"},
            {"Νέα Ελληνικά (Α) (Α)", "1Α"},
            {"Νέα Ελληνικά (α) (Α)", "1Α"},
            {"ΙΣΤΟΡΙΑ (Α) (Α)", "3Α"},
            {"Ιστορία (Α) (Α)", "3Α"},
            {"Ιστορία (α) (Α)", "3Α"},
            {"ΒΙΟΛΟΓΙΑ (Α) (Α)", "6Α"},
            {"Βιολογία (Α) (Α)", "6Α"},
            {"Βιολογία (α) (Α)", "6Α"},
            {"ΜΑΘΗΜΑΤΙΚΑ (Α) (Α)", "2Α"},
            {"Μαθηματικά (Α) (Α)", "2Α"},
            {"Μαθηματικά (α) (Α)", "2Α"},
            {"ΦΥΣΙΚΗ (Β) (Β)", "4Β"},
            {"Φυσική (Β) (Β)", "4Β"},
            {"Φυσική (β) (Β)", "4Β"},
            {"ΧΗΜΕΙΑ (Β) (Β)", "5Β"},
            {"Χημεία (Β) (Β)", "5Β"},
            {"Χημεία (β) (Β)", "5Β"},
            {"ΒΙΟΛΟΓΙΑ (Β) (Β)", "6Β"},
            {"Βιολογία (Β) (Β)", "6Β"},
            {"Βιολογία (β) (Β)", "6Β"},
            {"ΜΑΘΗΜΑΤΙΚΑ (Β) (Β)", "2Β"},
            {"Μαθηματικά (Β) (Β)", "2Β"},
            {"Μαθηματικά (β) (Β)", "2Β"},
            {"ΝΕΑ ΕΛΛΗΝΙΚΑ (Β) (Β)", "1Β"},
            {"Νέα Ελληνικά (Β) (Β)", "1Β"},
            {"Νέα Ελληνικά (β) (Β)", "1Β"},
            {"ΙΣΤΟΡΙΑ (Β) (Β)", "3Β"},
            {"Ιστορία (Β) (Β)", "3Β"},
            {"Ιστορία (β) (Β)", "3Β"},
            {"ΦΥΣΙΚΗ (Γ) (Γ)", "4Γ"},
            {"Φυσική (Γ) (Γ)", "4Γ"},
            {"Φυσική (γ) (Γ)", "4Γ"},
            {"ΧΗΜΕΙΑ (Γ) (Γ)", "5Γ"},
            {"Χημεία (Γ) (Γ)", "5Γ"},
            {"Χημεία (γ) (Γ)", "5Γ"},
            {"ΒΙΟΛΟΓΙΑ (Γ) (Γ)", "6Γ"},
            {"Βιολογία (Γ) (Γ)", "6Γ"},
            {"Βιολογία (γ) (Γ)", "6Γ"},
            {"ΜΑΘΗΜΑΤΙΚΑ (Γ) (Γ)", "2Γ"},
            {"Μαθηματικά (Γ) (Γ)", "2Γ"},
            {"Μαθηματικά (γ) (Γ)", "2Γ"},
            {"ΝΕΑ ΕΛΛΗΝΙΚΑ (Γ) (Γ)", "1Γ"},
            {"Νέα Ελληνικά (Γ) (Γ)", "1Γ"},
            {"Νέα Ελληνικά (γ) (Γ)", "1Γ"},
            {"ΙΣΤΟΡΙΑ (Γ) (Γ)", "3Γ"},
            {"Ιστορία (Γ) (Γ)", "3Γ"},
            {"Ιστορία (γ) (Γ)", "3Γ"}
        }

        ' The code's digit names the subject and its letter names the class, so "2Α", "2Β" and
        ' "2Γ" all give "ΜΑΘΗΜΑΤΙΚΑ".
        MapFields_ExamCodes_Gymnasio = New Dictionary(Of String, String) From
            {
            {"1Α", "ΝΕΑ ΕΛΛΗΝΙΚΑ" },
            {"3Α", "ΙΣΤΟΡΙΑ"},
            {"6Α", "ΒΙΟΛΟΓΙΑ"},
            {"2Α", "ΜΑΘΗΜΑΤΙΚΑ"},
            {"4Β", "ΦΥΣΙΚΗ"},
            {"5Β", "ΧΗΜΕΙΑ"},
            {"6Β", "ΒΙΟΛΟΓΙΑ"},
            {"4Γ", "ΦΥΣΙΚΗ"},
            {"5Γ", "ΧΗΜΕΙΑ"},
            {"6Γ", "ΒΙΟΛΟΓΙΑ"},
            {"1Γ", "ΝΕΑ ΕΛΛΗΝΙΚΑ"},
            {"2Γ", "ΜΑΘΗΜΑΤΙΚΑ"},
            {"2Β", "ΜΑΘΗΜΑΤΙΚΑ"},
            {"1Β", "ΝΕΑ ΕΛΛΗΝΙΚΑ"},
            {"3Β", "ΙΣΤΟΡΙΑ"},
            {"3Γ", "ΙΣΤΟΡΙΑ"}
            }

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Follows the designer's pattern: the component container is released only on an explicit
    ''' dispose, when disposing is True, and not during finalization.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base Dispose even if releasing the components throws.
        Try
            ' The components container may be Nothing, so it is checked before Dispose is called
            ' on it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passes the same disposing flag on, so the base form releases its own resources in
            ' the matching mode.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
