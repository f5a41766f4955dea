' Holds the program's shared session state: the current user, the database connection details and
' a set of lookup dictionaries that map numeric or short string codes to Greek display labels. It
' also provides the SQL helpers that run every query. Each helper builds its own connection string
' from DataSource, InitialCatalog, UserID and Password, so those four fields must be set before
' the first query. Each helper opens a fresh connection per call, fills a DataTable with the
' results and can then read @@IDENTITY on that same connection. Get_AM_Length reads its value
' through RunSqlAccessR. Get_AM_Kanenas pads against the AM_Length field.
Imports System.DirectoryServices.AccountManagement
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Reflection
Partial Module MyModule
    Public CurrentUserID As Int32
    Public TeacherName As String
    ''' <summary>
    ''' DataSource, InitialCatalog, UserID and Password are concatenated unchanged into the
    ''' connection string of every RunSqlAccess helper. RunSqlAccessRestore swaps InitialCatalog for
    ''' master.
    ''' </summary>
    Public DataSource As String
    Public InitialCatalog As String
    Public UserID As String
    Public Password As String
    Dim trys As Integer
    Public IC_Public_A As String
    Public IC_Public_B As String
    Public UID_Public As String
    Public PSW_Public As String
    Public DS_Public As String
    Public IP_Public As String
    Public PublicIP As String
    ' The classes that frmSelectAbsentStudents.MathitesSeStirixi looks students up in. Nothing fills it, so it stays empty.
    Public Class_send As New List(Of String)
    Public UserPassword As String
    ''' <summary>
    ''' The outer key selects a grading scheme and each inner dictionary maps a grade label to its
    ''' band text. The leading {0, ""} entry is an Integer key converted to the string "0" by
    ''' implicit conversion. That gives each scheme a blank choice ahead of the real grades.
    ''' </summary>
    Public PO_GradeChoices As New Dictionary(Of Integer, Dictionary(Of String, String)) From {
            {2, New Dictionary(Of String, String) From {{0, ""}, {"ΑΡΙΣΤΟΣ/Η", "Ε1: 19 - 20"}, {"ΠΟΛΥ ΚΑΛΟΣ/Η", "Ε2: 17 - 19"}, {"ΜΕΤΡΙΟΣ/Α", "Ε3: 15 - 17"}, {"ΚΑΛΟΣ/Η", "Ε4: 13 - 15"}, {"ΣΧΕΔΟΝ ΚΑΛΟΣ/Η", "Ε5: 10 - 13"}, {"ΑΠΟΤΥΧΙΑ", "Ε6: 01 - 09"}}},
            {3, New Dictionary(Of String, String) From {{0, ""}, {"ΑΡΙΣΤΑ", "Ε1: 19 - 20"}, {"ΠΟΛΥ ΚΑΛΑ", "Ε2: 16 - 18"}, {"ΚΑΛΑ", "Ε3: 13 - 15"}, {"ΣΧΕΔΟΝ ΚΑΛΑ", "Ε4: 10 - 12"}, {"ΑΠΟΤΥΧΙΑ", "Ε5: 1 - 9"}}},
            {4, New Dictionary(Of String, String) From {{0, ""}, {"ΑΡΙΣΤΑ", "Ε1: ΑΡΙΣΤΑ"}, {"ΠΟΛΥ ΚΑΛΑ", "Ε2: ΠΟΛΥ ΚΑΛΑ"}, {"ΚΑΛΑ", "Ε3: ΚΑΛΑ"}, {"ΣΧΕΔΟΝ ΚΑΛΑ", "Ε4: ΣΧΕΔΟΝ ΚΑΛΑ"}, {"ΑΠΟΤΥΧΙΑ", "Ε5: ΑΠΟΤΥΧΙΑ"}}},
            {5, New Dictionary(Of String, String) From {{0, ""}, {"ΑΡΙΣΤΟΣ/Η", "Ε1: ΑΡΙΣΤΟΣ/Η"}, {"ΠΟΛΥ ΚΑΛΟΣ/Η", "Ε2: ΠΟΛΥ ΚΑΛΟΣ/Η"}, {"ΜΕΤΡΙΟΣ/Α", "Ε3: ΜΕΤΡΙΟΣ/Α"}, {"ΚΑΛΟΣ/Η", "Ε4: ΚΑΛΟΣ/Η"}, {"ΣΧΕΔΟΝ ΚΑΛΟΣ/Η", "Ε5: ΣΧΕΔΟΝ ΚΑΛΟΣ/Η"}, {"ΑΠΟΤΥΧΙΑ", "Ε6: ΑΠΟΤΥΧΙΑ"}}},
            {6, New Dictionary(Of String, String) From {{0, ""}, {"ΑΡΙΣΤΟΣ/Η", "Ε1: 19 - 20"}, {"ΠΟΛΥ ΚΑΛΟΣ/Η", "Ε2: 17 - 18"}, {"ΜΕΤΡΙΟΣ/Α", "Ε3: 15 - 16"}, {"ΚΑΛΟΣ/Η", "Ε4: 13 - 14"}, {"ΣΧΕΔΟΝ ΚΑΛΟΣ/Η", "Ε5: 10 - 12"}, {"ΑΠΟΤΥΧΙΑ", "Ε6: 01 - 09"}}}}
    ''' <summary>
    ''' This field is declared without an As clause, so its static type is Object and every use is
    ''' late-bound. The same is true of SpDt and the other untyped dictionaries below. Lower keys
    ''' are higher ranks, from 5 for a teacher down to 0 for the administrator. Key 1 has no entry,
    ''' so indexing with it throws KeyNotFoundException.
    ''' </summary>
    Public teacherPrivileges = New Dictionary(Of Integer, String) From {
            {5, "Καθηγητής"},
            {4, "Βοηθός Διευθυντής"},
            {3, "Βοηθός Διευθυντής Α"},
            {2, "Διευθυντής"},
            {0, "Διαχειριστής"}}
        ''''''''''''''''''''''''''''''''''''''
    Public SpDt = New Dictionary(Of Integer, String) From {
            {0, "<Επιλέξτε Καθήκον>"},
            {1, "Διαχειριστής"},
            {2, "Υπεύθυνος Καθηγητής Τμήματος"},
            {3, "Υπεύθυνος Β.Δ. Τμήματος"},
            {4, "Υπεύθυνος Αναπληρώσεων"},
            {5, "Σ.Ε.Α."},
            {6, "Προγραμματιστής"},
            {7, "Δυνατότητα Αποστολής SMS"},
            {8, "Υπεύθυνος Συντήρησης H/Y"},
            {9, "Υπεύθυνος Εξετάσεων"},
            {10, "Υπεύθυνος Εγγραφών"},
            {11, "Καταχωρητής Εγγραφών"},
            {12, "Προβολή Εξετάσεων"},
            {13, "Υπεύθυνος Δ.Δ.Κ."},
          {14, "Γραμματεία"},
          {15, "Υπεύθυνος COVID-19"},
          {16, "Διευθυντής"},
          {17, "Υπεύθυνος ΒΔ Ειδικής Αγωγής"},
          {18, "Υπεύθυνος Ομίλων"},
          {19, "Δυνατότητα καταχώρησης Δραστηριότητας"}
       }
    ''''''''''''''''''''''''''''''''''''''
    Public SchoolTypes = New Dictionary(Of Integer, String) From {
            {-1, " "},
            {4, "Τεχνική/Ξενοδοχειακή"},
            {3, "Λύκειο"},
            {2, "Γυμνάσιο"}}
    ''' <summary>
    ''' Key -1 maps to a single space and serves as the blank choice. Keys 2 and 3 have no entry.
    ''' </summary>
    Public ExamTypes As New Dictionary(Of Integer, String) From {
            {-1, " "},
            {1, "Άλλη Εξέταση"},
            {4, "Βελτίωσης Βαθμολογίας"},
            {5, "Μετάταξης"},
            {6, "Παγκύπριες"},
            {7, "Προαγωγής"},
            {8, "Απόλυσης"},
            {9, "Προαγωγής - Β Σειρά"},
            {10, "Απόλυσης - Β Σειρά"},
            {11, "Πρώτων Βοηθειών"},
            {12, "Ελληνομάθειας"},
            {13, "Ανεξετάσεις"},
            {14, "PISA"}
        }
    ''' <summary>
    ''' As in Facilities_RoomSettings, key -1 maps to an empty label for "not set".
    ''' </summary>
    Public Facilities_Types = New Dictionary(Of Integer, String) From {
            {-1, ""},
            {1, "Άλλος Τύπος"},
            {2, "Ακοής"},
            {3, "Όρασης"}
     }
    Public Facilities_RoomSettings = New Dictionary(Of Integer, String) From {
            {-1, ""},
            {1, "Σε κοινή αίθουσα εξέτασης"},
            {2, "Σε κοινή αίθουσα διευκολύνσεων"},
            {3, "Ατομικά σε αίθουσα"},
            {4, "Σε κοινή αίθουσα αίθουσα με άλλους μαθητές ακοής"}
    }
    ''' <summary>
    ''' Keys are strings rather than integers because some codes carry a letter suffix, such as "4Α"
    ''' and "4Β", alongside plain numbers.
    ''' </summary>
    Public facilities_Types_Long = New Dictionary(Of String, String) From {
            {"2", "Απαλλαγή από ορθογραφία και στίξη"},
            {"3", "Επιπρόσθετος χρόνος εξέτασης (μέχρι είκοσι τοις εκατόν (20%) του συνολικού χρόνου εξέτασης)"},
            {"4Α", "Ανάγνωση και απλοποίηση της γλωσσικής διατύπωσης του εξεταστικού δοκιμίου"},
            {"4Β", "Επεξήγηση εξεταστικού δοκιμίου για μαθητές/τριες με απώλεια ακοής"},
            {"6", "Χρήση υπολογιστικής μηχανής"},
            {"7", "Μεταγραφέας για καταγραφή των απαντήσεων καθ΄ υπαγόρευση των μαθητών/τριών"},
            {"14", "Μικρά διαλείμματα"},
            {"15", "Διευκόλυνση χρήσης Ηλεκτρονικού Υπολογιστή (Η.Υ) για καταγραφή των απαντήσεων"},
            {"16", "Μεγέθυνση Γραμμάτων – Μορφοποίηση Εξεταστικού Δοκιμίου."},
            {"17", "Γραφέας για πιστή αντιγραφή του τετραδίου απαντήσεων των μαθητών/τριών στο τέλος της εξέτασης"},
            {"18", "Απαλλαγή από ακρόαση/κατανόηση κειμένου"},
            {"19", "Απαλλαγή μαθητών/τριών από μέρος του γραπτού"},
            {"91", "Οι εξετάσεις θα γίνουν στο σπίτι ή σε άλλο χώρο που θα κριθεί αναγκαίος."},
            {"92", "Κατά τις εξετάσεις όλων των μαθημάτων, ο/η μαθητής/τρια θα βρίσκεται μόνος/η του/της σε ξεχωριστή αίθουσα."},
            {"93", "Κατά τις εξετάσεις ο/η μαθητής/τρια θα τοποθετηθεί σε αίθουσα στο ισόγειο, ώστε να έχει εύκολη πρόσβαση."},
            {"94", "Μορφοποιημένο - Διαφοροποιημένο Εξεταστικό δοκίμιο."}
    }
    ''' <summary>
    ''' Unlike most dictionaries here, this one and RoomLocation have no blank or zero entry, so
    ''' every key maps to a real choice.
    ''' </summary>
    Public ReasonToBeInOtherClass = New Dictionary(Of Integer, String) From {
            {1, "Στήριξη"},
            {2, "Αλλόγλωσσοι"},
            {3, "Αλφαβητισμός"},
            {4, "Μονάδα"},
            {5, "ΔΡΑΣΕ"},
            {6, "ΟΑΠ"}
        }
    Public RoomLocation = New Dictionary(Of Integer, String) From {
            {1, "Στο Σχολείο"},
            {2, "Σε άλλο Σχολείο"}
        }
    ''''''''''''''''''''''''''''''''''
    Public ExtraSup As New Dictionary(Of String, String) From {
            {"Ε", "Επιτήρηση"},
            {"Α", "Αναπλήρωση"},
            {"Δ", "Διάδρομος"},
            {"Π", "Παγκύπριες"},
            {"Λ", "Διευκολύνσεις"},
            {"L", "Ακουστικό"},
            {"Μ", "Μεταγραφέας"},
            {"Ο", "Ορθογραφία"}
        }
    ''''''''''''''''''''''''''''''''''
    Public SpecialNeedsTypesDic As New Dictionary(Of String, String) From {
            {"ΟΜ", "Ομαδική"},
            {"ΑΤ", "Ατομική"},
            {"ΟΡ", "Όρασης"},
            {"ΑΚ", "Ακοής"},
            {"ΜΕ", "Μεταγραφείς"},
            {"ΑΔ", "Μόνο Απαλλαγές - Διευκολύνσεις"},
            {"ΚΟ", "Κατ΄ Οίκον"},
            {"ΑΛ", "Διευκολύνσεις για άλλους λόγους. Δεν ανήκει στην Ειδική Αγωγή"}
        }
    ''''''''''''''''''''''''''''''''''
    Public SpecialNeedsProblemsDic As New Dictionary(Of String, String) From {
            {"OΡΑ", "Όρασης"},
            {"ΑΚΟ", "Ακοής"},
            {"ΣNΤ", "Σύνδρομο Ντάουν"},
            {"ΑΣΥ", "Άλλα Σύνδρομα"},
            {"ΕΠΑ", "Εγκεφαλική Παράλυση"},
            {"ΓΜΔ", "Γενικές Μαθησιακές Δυσκολίες"},
            {"ΕΜΔ", "Ειδικές Μαθησιακές Δυσκολίες"},
            {"ΣΑΝ", "Σωματική Aναπηρία"},
            {"ΝΥΣ", "Νοητική Υστέρηση"},
            {"ΑΥΤ", "Διαταραχές Αυτιστικού Φάσματος (ΔΑΦ)"},
            {"ΣΥΝ", "Συναισθηματικά Προβλήματα"},
            {"ΠΥΓ", "Προβλήματα Υγείας"},
            {"ΔΕΠ/Υ", "Διαταραχή Ελλειμματικής Προσοχής/Υπερκινητικότητα"},
            {"ΣΥΜ", "Προβλήματα Συμπεριφοράς"}
     }
    ''''''''''''''''''''''''''''''''''
    Public SpecialNeedsParoxesDic As New Dictionary(Of String, String) From {
            {"1", "Εισήγηση για έμφαση στην προφορική επίδοση των τετραμήνων"},
            {"2", "Εξαίρεση από τη βαθμολόγηση των συντακτικών και ορθογραφικών λαθών"},
            {"3", "Πρόσθετος χρόνος εξέτασης"},
            {"4", "Απλοποίηση του εξεταστικού δοκιμίου προφορικά"},
            {"5", "Συνοδός"},
            {"6", "Χρήση υπολογιστικής μηχανής στα διαγωνίσματα και τις εξετάσεις"},
            {"7", "Μεταγραφέας"},
            {"8", "Εναλλακτικός τρόπος αξιολόγησης στα Αρχαία παράλληλα με τα διαγωνίσματα"},
            {"9", "Εναλλακτικός τρόπος αξιολόγησης στα Αγγλικά παράλληλα με τα διαγωνίσματα"},
            {"10", "Εναλλακτικός τρόπος αξιολόγησης στα μη εξεταζόμενα μαθήματα παράλληλα με τα διαγωνίσματα"},
            {"11", "Σ.Ε.Α."},
            {"12", "Μέντορας"},
            {"13", "Ευέλικτο ωράριο"},
            {"14", "Περίοδοι ανάπαυσης"},
            {"15", "Χρήση Η/Υ"},
            {"16", "Μεγένθυνση γραμμάτων"}
     }
    ''''''''''''''''''''''''''''''''''
    Public CypDistrictDic As New Dictionary(Of String, String) From {
            {"Αμμόχωστος", "Αμμοχώστου"},
            {"Κερύνεια", "Κερύνειας"},
            {"Λάρνακα", "Λάρνακας"},
            {"Λεμεσός", "Λεμεσού"},
            {"Λευκωσία", "Λευκωσίας"},
            {"Πάφος", "Πάφου"}
        }
    ''''''''''''''''''''''''''''''''''
    Public AbsentTeachersReasonsDic As New Dictionary(Of Integer, String) From {
            {0, ""},
            {1, "Άδεια Γιατρού"},
            {2, "Προσωπικός Λόγος"},
            {3, "Καθήκοντα Σχολείου"},
            {4, "Άλλος Λόγος"}
        }
    ''''''''''''''''''''''''''''''''''
    Public SemestersDic As New Dictionary(Of String, String) From {
            {"A_Start", "2024/09/06"},
            {"A_End", "2025/01/15"},
            {"B_Start", "2025/01/16"},
            {"B_End", "2025/05/09"},
            {"Christmas_Start", "2024/12/24"},
            {"Christmas_End", "2025/01/06"},
            {"Easter_Start", "2025/04/14"},
            {"Easter_End", "2025/04/27"}
        }
    ''''''''''''''''''''''''''''''''''
    Public SemesterNamesDic As New Dictionary(Of Integer, String) From {
            {0, ""},
            {1, "Α Τετράμηνο"},
            {2, "Β Τετράμηνο"}
    }
    ''''''''''''''''''''''''''''''''''
    Public XronodiagrammaTypeDic As New Dictionary(Of Integer, String) From {
            {0, ""},
            {1, "Έναρξη μαθημάτων"},
            {2, "Λήξη μαθημάτων"},
            {3, "Διακοπές των Χριστουγέννων"},
            {4, "Διακοπές του Πάσχα"},
            {5, "Ημέρα Εκπαιδευτικού"},
            {6, "Άλλο"}
        }
    ''' <summary>
    ''' Each higher key narrows who may enter activities. 0 admits teachers and every manager level,
    ''' while 3 admits only the director.
    ''' </summary>
    Public peopleAllowedToEnterActivitiesDic As New Dictionary(Of Integer, String) From {
            {0, "Όλοι (Καθηγητές, ΒΔ, ΒΔΑ, Διευθυντής)"},
            {1, "ΜΟΝΟ ΒΔ, ΒΔΑ, Διευθυντής"},
            {2, "ΜΟΝΟ ΒΔΑ, Διευθυντής"},
            {3, "ΜΟΝΟ Διευθυντής"}
        }
    ''''''''''''''''''''''''''''''''''
    Public DS_Local As String = My.Settings.DS_Local
    ''' <summary>
    ''' Get_AM_Kanenas pads against this field, not against the Get_AM_Length property. A database
    ''' value therefore only takes effect after it has been copied here.
    ''' </summary>
    Public AM_Length As Int32 = 4 ' Το μήκος του ΑΜ του κάθε μαθητή
    Public AM_Kanenas As Int64 = 9999 ' Το ΑΜ για τον κάνενα μαθητή
    ''''''''''''''''''''''''''''''''''
    Private DES As New TripleDESCryptoServiceProvider
    Private MD5 As New MD5CryptoServiceProvider

    ''' <summary>
    ''' Reads AM_Length from the Settings table and falls back to 4 when there are no rows or the
    ''' column is NULL. The property is typed String, so an Integer such as 6 is returned as "6".
    ''' </summary>
    Public ReadOnly Property Get_AM_Length As String
        Get
            Dim strSql As String = "SELECT AM_Length FROM Settings"
            Dim X As DataTable
            ' -10 is the sentinel that tells RunSqlAccessR to skip the @@IDENTITY lookup.
            X = RunSqlAccessR(strSql, -10)
            Dim AmLength As Integer = 4
            If X.Rows.Count > 0 Then
                ' Only the first row is consulted; any further rows in Settings are ignored.
                If Not IsDBNull(X.Rows(0)("AM_Length")) Then AmLength = X.Rows(0)("AM_Length")
            End If
            Return AmLength
        End Get
    End Property
    ''' <summary>
    ''' Starts from 9999 and prepends the digit 9 until the number has AM_Length digits. With
    ''' AM_Length 6 it goes 9999, then 99999, then 999999, and returns "999999".
    ''' </summary>
    Public ReadOnly Property Get_AM_Kanenas As String
        Get
            Dim AM_Kan As Int64 = 9999
            ' When AM_Length is 4 or less, the loop never runs and 9999 comes back unchanged. For
            ' lengths above 18, the all-nines value no longer fits in Int64 and the conversion
            ' throws an overflow error.
            While AM_Kan.ToString.Length < AM_Length
                AM_Kan = 9 & AM_Kan
            End While
            Return AM_Kan
        End Get
    End Property


    ''' <summary>
    ''' Callers that want no rows back pass noDataTable as RunSqlAccessR's CommandTimeout. It is 0,
    ''' which leaves the default timeout in place.
    ''' </summary>
    Public Enum TblType
        noDataTable = 0
    End Enum

    ''' <summary>
    ''' Runs strSql as a text command on a new connection and returns the filled DataTable. The
    ''' function has no declared return type, so the result comes back as Object. Passing LastRecID
    ''' with any value other than -10 also returns the last identity value; for example, a caller
    ''' passes 0 with an INSERT and receives the new row's ID.
    ''' </summary>
    Public Function RunSqlAccessR(ByVal strSql As String, Optional ByRef LastRecID As Integer = -10, Optional CommandTimeout As Int32 = 0)
        Dim dest As SqlClient.SqlConnection = Nothing
        Dim dt As New DataTable
        Try
            dest = New System.Data.SqlClient.SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
            dest.Open()
            Dim cmd As New SqlClient.SqlCommand(strSql, dest)
            cmd.CommandType = CommandType.Text
            ' A zero or negative CommandTimeout leaves SqlCommand's default of 30 seconds in
            ' place.
            If CommandTimeout > 0 Then cmd.CommandTimeout = CommandTimeout
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            ' Fill also executes statements that return no result set, such as INSERT or UPDATE;
            ' dt then simply has no rows.
            da.Fill(dt)
            If Not LastRecID = -10 Then
                ' @@IDENTITY is scoped to the session, so it has to run on the same still-open
                ' connection right after the fill. It reports the last identity generated in that
                ' session, including identities produced by triggers.
                cmd.CommandText = "SELECT @@IDENTITY AS TEMPVALUE"
                ' ExecuteScalar runs the query twice, once for the NULL test and once for the
                ' value. Both calls read the same session value, and NULL becomes 0.
                LastRecID = If(IsDBNull(cmd.ExecuteScalar), 0, cmd.ExecuteScalar)
            End If
            dest.Close()
        Catch ex As Exception
            ' Err.Description and Err.Number carry the caught exception's message and code, which
            ' are shown before any recovery choice is made.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)

            ' Holding Ctrl, Shift and Alt while the error text matches the login failure for
            ' 'sqllogin' (ignoring case) opens frmSelectDatabase. In every other case a
            ' fatal-error notice is shown instead. The plain And means all three key states are
            ' always read.
            If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown AndAlso UCase(Err.Description) = UCase("Login failed for user 'sqllogin'.") Then
                frmSelectDatabase.ShowDialog()
            Else
                MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbCrLf & "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος.", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            End If
            ' End terminates the application at once unless Shift is held. With Shift held,
            ' execution continues and the method returns whatever dt holds, which may be empty.
            If Not My.Computer.Keyboard.ShiftKeyDown Then End
        Finally
            ' Closing an already closed SqlConnection does nothing, so this second Close after the
            ' one in the Try block is harmless.
            If dest IsNot Nothing Then dest.Close()
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Same query path as RunSqlAccessR, but any exception only sets HasError to True and shows
    ''' nothing. HasError is never reset to False here, so the caller must clear it before the call.
    ''' On failure the returned table holds whatever was filled before the error, which is often
    ''' nothing.
    ''' </summary>
    Public Function RunSqlAccessR_SuppressErrors(ByVal strSql As String, ByRef HasError As Boolean, Optional ByRef LastRecID As Integer = -10, Optional CommandTimeout As Int32 = 0)
        Dim dest As SqlClient.SqlConnection = Nothing
        Dim dt As New DataTable
        Try
            dest = New System.Data.SqlClient.SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
            dest.Open()
            Dim cmd As New SqlClient.SqlCommand(strSql, dest)
            cmd.CommandType = CommandType.Text
            If CommandTimeout > 0 Then cmd.CommandTimeout = CommandTimeout
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dt)
            If Not LastRecID = -10 Then
                cmd.CommandText = "SELECT @@IDENTITY AS TEMPVALUE"
                LastRecID = If(IsDBNull(cmd.ExecuteScalar), 0, cmd.ExecuteScalar)
            End If
            dest.Close()
        Catch ex As Exception
            HasError = True
        Finally
            If dest IsNot Nothing Then dest.Close()
        End Try
        Return dt
    End Function

    '  Λειτουργει μονο για τον ΔΙΑΧΕΙΡΙΣΤΗ
    Public Function RunSqlAccessRestore(ByVal strSql As String, Optional ByRef LastRecID As Integer = 0)
        ' Connects to master instead of InitialCatalog, so statements run outside the working
        ' database. Unlike RunSqlAccessR, there is no -10 sentinel here, and the @@IDENTITY read
        ' always runs. Any error always ends the application, with no key combination to escape.
        Dim dest As SqlClient.SqlConnection = Nothing
        Dim dt As New DataTable
        Try
            dest = New System.Data.SqlClient.SqlConnection("Data Source=" & DataSource & ";Initial Catalog=master;User ID=" & UserID & ";Password=" & Password & ";")
            dest.Open()
            Dim cmd As New SqlClient.SqlCommand(strSql, dest)
            cmd.CommandType = CommandType.Text
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dt)
            cmd.CommandText = "SELECT @@IDENTITY AS TEMPVALUE"
            LastRecID = If(IsDBNull(cmd.ExecuteScalar), 0, cmd.ExecuteScalar)
            dest.Close()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbCrLf & "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος.", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            End
        Finally
            dest.Close()
        End Try
        Return dt
    End Function


    ''' <summary>Disposes the fonts, pens and string formats a print routine created; Nothing is skipped.</summary>
    Public Sub DisposeAll(ByVal ParamArray items() As IDisposable)
        ' Items are disposed in argument order. An exception thrown by one Dispose stops the loop,
        ' and the items after it stay undisposed.
        For Each item As IDisposable In items
            If item IsNot Nothing Then item.Dispose()
        Next
    End Sub

End Module
