' Builds, for the date picked in DateTimePicker1, a table of timetable swaps that cover an absent
' teacher's lesson with another teacher's period-NoOfPer lesson of the same class, moved either
' directly or through a second teacher's move. Absence rows and the timetable come from the cached
' tables in mdCopyTablesToPublicVar, while the CoChangesAllowed setting and the substitutions
' already saved for the date are read through RunSqlAccessR. Each step copies a LINQ query into a
' DataTable that later queries join against, so the steps must run in this order. Single swaps are
' found first, their classes are left out of the double-swap search, and both lists are merged
' into one twelve-column result.
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a DataTable, typed as Object because the function declares no return type.
    ''' AbscentTeachers_ is read without being loaded here, while TimeTable_ is loaded below when it
    ''' is Nothing.
    ''' </summary>
    Private Function CalculateMultipleReplacements()

        ' Only the first row of Settings is read.
        Dim CoChangesAllowed_t As DataTable = RunSqlAccessR("SELECT CoChangesAllowed FROM Settings", -10, 0)
        Dim CoChangesAllowed As Boolean
        CoChangesAllowed = False
        ' A NULL setting counts as allowed, so only a stored false turns the search off.
        If Not IsDBNull(CoChangesAllowed_t.Rows.Item(0).Item("CoChangesAllowed")) Then
            If CBool(CoChangesAllowed_t.Rows.Item(0).Item("CoChangesAllowed")) = True Then CoChangesAllowed = True
        Else
            CoChangesAllowed = True
        End If

        Dim result As New DataTable
        ' With swaps turned off, an empty table with the same twelve columns as the merged result
        ' is returned, so a caller gets the same schema either way.
        If Not CoChangesAllowed Then
            result.Columns.Add("Απών", Type.GetType("System.String"))
            result.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            result.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
            result.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
            result.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
            result.Columns.Add("Αντί 1", Type.GetType("System.String"))
            result.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))
            result.Columns.Add("Αλλαγή 2", Type.GetType("System.String"))
            result.Columns.Add("Αντικαταστάτης 2", Type.GetType("System.String"))
            result.Columns.Add("Περίοδος Νέα 2", Type.GetType("System.Int32"))
            result.Columns.Add("Αντί 2", Type.GetType("System.String"))
            result.Columns.Add("Περίοδος Παλιά 2", Type.GetType("System.Int32"))
            Return result
        End If

        ' SelectedDayName is matched against the timetable's Day column in every query below.
        Dim SelectedDayName As String = GetDayNameByDate(DateTimePicker1.Value)
        ' In a custom format the '/' is replaced by the current culture's date separator. The same
        ' string is compared with reformatted AbDate values and also used as the dte literal of
        ' the Substitutes query.
        Dim SelectedDte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        ' AbDate is reformatted, so the match ignores the time of day. Names repeat if a teacher
        ' has several absence rows for the date.
        Dim LeipoynShmera = (From AbscentTeachers In mdCopyTablesToPublicVar.AbscentTeachers_ Where CDate(AbscentTeachers("AbDate")).ToString("yyyy/MM/dd") = SelectedDte Select AbscentTeachers("FullName")).ToList
        ' The list is kept for the Contains tests that leave absent teachers out of the
        ' candidates, and this DataTable copy is what the timetable query joins on.
        Dim LeipoynShmeraDataTable As New DataTable
        LeipoynShmeraDataTable.Columns.Add("FullName", Type.GetType("System.String"))
        For Each FullName In LeipoynShmera
            Dim dr As DataRow = LeipoynShmeraDataTable.NewRow()
            dr("FullName") = FullName
            LeipoynShmeraDataTable.Rows.Add(dr)
        Next

        'Νέα άβαντα
        If IsNothing(mdCopyTablesToPublicVar.TimeTable_) Then CopyTableTimeTable_()

        ' The absent teachers' lessons of the day; a free period has an empty TmSynd. Every
        ' timetable query below keeps only rows with a TeacherName.
        Dim qMepoiaTmhmataExoynAytoiPoyLeipoyn = (From mepoiatmhmataexoynaytoipoyleipoyn In mdCopyTablesToPublicVar.TimeTable_
                                                  Join LeipoynShmeras In LeipoynShmeraDataTable
                                                    On mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") Equals LeipoynShmeras("FullName")
                                                  Where mepoiatmhmataexoynaytoipoyleipoyn("Day") = SelectedDayName And mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") <> "" And
                                                    mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") IsNot DBNull.Value
                                                  Select New With {Key .FullName = LeipoynShmeras("FullName"), Key .TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd"), Key .TeacherName = mepoiatmhmataexoynaytoipoyleipoyn("TeacherName"), Key .Period = mepoiatmhmataexoynaytoipoyleipoyn("Period")}).ToList
        ' Because of the join, FullName always equals TeacherName here. The rows are copied into a
        ' DataTable so that later queries can join and cross them, and a name listed twice in
        ' LeipoynShmera yields each of its lessons twice.
        Dim qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable As New DataTable
        qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable.Columns.Add("FullName", Type.GetType("System.String"))
        qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable.Columns.Add("TmSynd", Type.GetType("System.String"))
        qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable.Columns.Add("Period", Type.GetType("System.Int32"))

        For Each T In qMepoiaTmhmataExoynAytoiPoyLeipoyn
            Dim dr As DataRow = qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable.NewRow()
            dr("FullName") = T.FullName
            dr("TmSynd") = T.TmSynd
            dr("TeacherName") = T.TeacherName
            dr("Period") = T.Period
            qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable.Rows.Add(dr)
        Next

        'Καθηγητής - Ημέρα-Μάθημα = Παλιό Μάθημα - Ημέρα 
        Dim qMepoiaTmhmataExoynPoy = (From mepoiatmhmataexoynaytoipoyleipoyn In mdCopyTablesToPublicVar.TimeTable_
                                      Join Meaytatatmhmata In qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable
                                        On mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") Equals Meaytatatmhmata("TmSynd")
                                      Where mepoiatmhmataexoynaytoipoyleipoyn("Day") = SelectedDayName And mepoiatmhmataexoynaytoipoyleipoyn("Period") = NoOfPer And Not LeipoynShmera.Contains(mepoiatmhmataexoynaytoipoyleipoyn("TeacherName")) And
                                        mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") IsNot DBNull.Value
                                      Select New With {Key .TeacherName = mepoiatmhmataexoynaytoipoyleipoyn("TeacherName"), Key .Day = mepoiatmhmataexoynaytoipoyleipoyn("Day"), Key .Period = mepoiatmhmataexoynaytoipoyleipoyn("Period"), Key .TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd")}).ToList
        ' Holds the other teachers' lessons of the day in the last period (NoOfPer) with a class
        ' of an absent teacher: the lessons a single swap can bring forward.
        Dim qMepoiaTmhmataExoynPoy_DataTable As New DataTable
        ' The join on TmSynd repeats a timetable row once per absent lesson of that class. If the
        ' absent teacher has class C in periods 2 and 4, each period-NoOfPer lesson of C appears
        ' twice.
        qMepoiaTmhmataExoynPoy_DataTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        qMepoiaTmhmataExoynPoy_DataTable.Columns.Add("Day", Type.GetType("System.String"))
        qMepoiaTmhmataExoynPoy_DataTable.Columns.Add("Period", Type.GetType("System.Int32"))
        qMepoiaTmhmataExoynPoy_DataTable.Columns.Add("TmSynd", Type.GetType("System.String"))
        For Each T In qMepoiaTmhmataExoynPoy
            Dim dr As DataRow = qMepoiaTmhmataExoynPoy_DataTable.NewRow()
            dr("TeacherName") = T.TeacherName
            dr("Day") = T.Day
            dr("Period") = T.Period
            dr("TmSynd") = T.TmSynd
            qMepoiaTmhmataExoynPoy_DataTable.Rows.Add(dr)
        Next

        'Καθηγητής - Ημέρα-Περίοδος = Παλιό Μάθημα - Ημέρα - Περίοδος
        Dim qPoioiExoynMathimataHmeraYPeriodos = (From mepoiatmhmataexoynaytoipoyleipoyn In mdCopyTablesToPublicVar.TimeTable_
                                                  Join Meaytatatmhmata In qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable
                                                    On mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") Equals Meaytatatmhmata("TmSynd")
                                                  Where mepoiatmhmataexoynaytoipoyleipoyn("Day") = SelectedDayName And Not LeipoynShmera.Contains(mepoiatmhmataexoynaytoipoyleipoyn("TeacherName")) And
                                                        mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") IsNot DBNull.Value
                                                  Select New With {Key .TeacherName = mepoiatmhmataexoynaytoipoyleipoyn("TeacherName"), Key .Day = mepoiatmhmataexoynaytoipoyleipoyn("Day"), Key .Period = mepoiatmhmataexoynaytoipoyleipoyn("Period"), Key .TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd")}).ToList
        ' Holds every lesson of the day that the other teachers give to a class of an absent
        ' teacher: the first step of a double swap.
        Dim qPoioiExoynMathimataHmeraYPeriodos_DataTable As New DataTable
        ' Same duplication as above. Period here is the other teacher's own period with the class,
        ' not the absent teacher's period.
        qPoioiExoynMathimataHmeraYPeriodos_DataTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        qPoioiExoynMathimataHmeraYPeriodos_DataTable.Columns.Add("Day", Type.GetType("System.String"))
        qPoioiExoynMathimataHmeraYPeriodos_DataTable.Columns.Add("Period", Type.GetType("System.Int32"))
        qPoioiExoynMathimataHmeraYPeriodos_DataTable.Columns.Add("TmSynd", Type.GetType("System.String"))
        For Each T In qPoioiExoynMathimataHmeraYPeriodos
            Dim dr As DataRow = qPoioiExoynMathimataHmeraYPeriodos_DataTable.NewRow()
            dr("TeacherName") = T.TeacherName
            dr("Day") = T.Day
            dr("Period") = T.Period
            dr("TmSynd") = T.TmSynd
            qPoioiExoynMathimataHmeraYPeriodos_DataTable.Rows.Add(dr)
        Next

        'Καθηγητής - Ημέρα-Περίοδος = Παλιό Μάθημα - Ημέρα - Περίοδος
        Dim qPoioiExoynMathimataHmeraYPeriodos2 = (From mepoiatmhmataexoynaytoipoyleipoyn In mdCopyTablesToPublicVar.TimeTable_
                                                   Join poioiexoynmathimathn7meaytatatmhmata In qMepoiaTmhmataExoynPoy_DataTable
                                                     On mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") Equals poioiexoynmathimathn7meaytatatmhmata("TeacherName")
                                                   Where mepoiatmhmataexoynaytoipoyleipoyn("Day") = SelectedDayName And
                                                         mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") = "" And
                                                         mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") IsNot DBNull.Value
                                                   Select New With {Key .TeacherName = mepoiatmhmataexoynaytoipoyleipoyn("TeacherName"), Key .Day = mepoiatmhmataexoynaytoipoyleipoyn("Day"), Key .Period = mepoiatmhmataexoynaytoipoyleipoyn("Period"), Key .TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd")}).ToList

        ' The free periods of the day of the last-period teachers above. Those with no saved
        ' substitution in that period on this date are copied into this table by the loop below.
        Dim qPoioiExoynMathimata_DataTable As New DataTable

        ' The timetable query above joins on TeacherName, so a free period appears once for every
        ' row its teacher has in qMepoiaTmhmataExoynPoy_DataTable.
        qPoioiExoynMathimata_DataTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        qPoioiExoynMathimata_DataTable.Columns.Add("Day", Type.GetType("System.String"))
        qPoioiExoynMathimata_DataTable.Columns.Add("Period", Type.GetType("System.Int32"))
        qPoioiExoynMathimata_DataTable.Columns.Add("TmSynd", Type.GetType("System.String"))

        'Διαβάζω τις ήδη αποθηκευμένες αντικαταστάσεις
        Dim sqlstring = "SELECT * FROM Substitutes WHERE dte='" & SelectedDte & "'"
        Dim sqlEx As DataTable = RunSqlAccessR(sqlstring, -10, 0)

        For Each qPoioiExoynMathimathn7meaytatatmhmata In qPoioiExoynMathimataHmeraYPeriodos2

            ' Saved rows whose FullName begins with the teacher's name and whose Period matches
            ' are grouped by name, and each row yields its group's count. Two rows under one name
            ' and one row under another give 2, 2, 1.
            Dim q = From sqlResult_t5 In sqlEx
                    Where sqlResult_t5("FullName").ToString.StartsWith(qPoioiExoynMathimathn7meaytatatmhmata.TeacherName) And
                          sqlResult_t5("Period") = qPoioiExoynMathimathn7meaytatatmhmata.Period
                    Group By FullName = sqlResult_t5("FullName") Into Group
                    From g In Group
                    Select Group.Count()
            ' Distinct turns 2, 2, 1 into 2, 1.
            Dim qDistinct As List(Of Integer) = q.Distinct.ToList
            ' The counts go into a one-column table so that the first one can be read by index
            ' below.
            Dim qDistinctDt As New DataTable
            qDistinctDt.Columns.Add("Cnt", Type.GetType("System.Int32"))
            For Each drDistinct In qDistinct
                Dim dr As DataRow = qDistinctDt.NewRow()
                dr("Cnt") = drDistinct
                qDistinctDt.Rows.Add(dr)
            Next
            ' With no match the list is empty, so a single 0 is added to give the test below a row
            ' to read.
            If qDistinctDt.Rows.Count = 0 Then
                Dim dr As DataRow = qDistinctDt.NewRow()
                dr("Cnt") = 0
                qDistinctDt.Rows.Add(dr)
            End If
            ' Only the first count is read, and it is 0 only when nothing matched. So a
            ' free period is kept only when the teacher has no saved substitution (plain or
            ' "Αντί") in that period on this date.
            If qDistinctDt.Rows.Item(0).Item("Cnt") = 0 Then
                Dim dr As DataRow = qPoioiExoynMathimata_DataTable.NewRow()
                dr("TeacherName") = qPoioiExoynMathimathn7meaytatatmhmata.TeacherName
                dr("Day") = qPoioiExoynMathimathn7meaytatatmhmata.Day
                dr("Period") = qPoioiExoynMathimathn7meaytatatmhmata.Period
                dr("TmSynd") = qPoioiExoynMathimathn7meaytatatmhmata.TmSynd
                qPoioiExoynMathimata_DataTable.Rows.Add(dr)
            End If
        Next

        ' Holds the free periods of the day of the teachers found by the query above. The loop
        ' below removes those already taken by a substitution on this date.
        Dim qPoioiExoynMathimata2 = (From mepoiatmhmataexoynaytoipoyleipoyn In mdCopyTablesToPublicVar.TimeTable_
                                     Join poioiexoynmathimameaytatatmhmata In qPoioiExoynMathimataHmeraYPeriodos_DataTable
                                       On mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") Equals poioiexoynmathimameaytatatmhmata("TeacherName")
                                     Where mepoiatmhmataexoynaytoipoyleipoyn("Day") = SelectedDayName And
                                           mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") = "" And
                                           mepoiatmhmataexoynaytoipoyleipoyn("TeacherName") IsNot DBNull.Value
                                     Select New With {Key .TeacherName = mepoiatmhmataexoynaytoipoyleipoyn("TeacherName"), Key .Day = mepoiatmhmataexoynaytoipoyleipoyn("Day"), Key .Period = mepoiatmhmataexoynaytoipoyleipoyn("Period"), Key .TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd")}).ToList
        Dim qPoioiExoynMathimata2_DataTable As New DataTable
        qPoioiExoynMathimata2_DataTable.Columns.Add("TeacherName", Type.GetType("System.String"))
        qPoioiExoynMathimata2_DataTable.Columns.Add("Day", Type.GetType("System.String"))
        qPoioiExoynMathimata2_DataTable.Columns.Add("Period", Type.GetType("System.Int32"))
        qPoioiExoynMathimata2_DataTable.Columns.Add("TmSynd", Type.GetType("System.String"))

        ' Same test as the first loop, here applied to teachers who teach an absent teacher's
        ' class at any period of the day.
        For Each qPoioiExoynMathimameaytatatmhmata In qPoioiExoynMathimata2

            Dim q = From sqlResult_t5 In sqlEx
                    Where sqlResult_t5("FullName").ToString.StartsWith(qPoioiExoynMathimameaytatatmhmata.TeacherName) And
                          sqlResult_t5("Period") = qPoioiExoynMathimameaytatatmhmata.Period
                    Group By FullName = sqlResult_t5("FullName") Into Group
                    From g In Group
                    Select Group.Count()
            Dim qDistinct As List(Of Integer) = q.Distinct.ToList
            Dim qDistinctDt As New DataTable
            qDistinctDt.Columns.Add("Cnt", Type.GetType("System.Int32"))
            For Each drDistinct In qDistinct
                Dim dr As DataRow = qDistinctDt.NewRow()
                dr("Cnt") = drDistinct
                qDistinctDt.Rows.Add(dr)
            Next
            If qDistinctDt.Rows.Count = 0 Then
                Dim dr As DataRow = qDistinctDt.NewRow()
                dr("Cnt") = 0
                qDistinctDt.Rows.Add(dr)
            End If
            If qDistinctDt.Rows.Item(0).Item("Cnt") = 0 Then
                Dim dr As DataRow = qPoioiExoynMathimata2_DataTable.NewRow()
                dr("TeacherName") = qPoioiExoynMathimameaytatatmhmata.TeacherName
                dr("Day") = qPoioiExoynMathimameaytatatmhmata.Day
                dr("Period") = qPoioiExoynMathimameaytatatmhmata.Period
                dr("TmSynd") = qPoioiExoynMathimameaytatatmhmata.TmSynd
                qPoioiExoynMathimata2_DataTable.Rows.Add(dr)
            End If
        Next

        ' A single swap works like this: the absent teacher has class C at period P, and teacher T
        ' has C at period NoOfPer and a free, untaken period P. T then teaches C at P instead of
        ' at NoOfPer. For example, an absence with C at 3, where T has C at NoOfPer and is free at
        ' 3, gives T, new 3, old NoOfPer.
        Dim Xenaabanta = (From mepoiatmhmataexoynaytoipoyleipoyn In qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable
                          From poioiexoynmathimathn7meaytatatmhmata In qMepoiaTmhmataExoynPoy_DataTable
                          From kenaaytonpoyexoyn7h In qPoioiExoynMathimata_DataTable
                          Where mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") = poioiexoynmathimathn7meaytatatmhmata("TmSynd") And
                                mepoiatmhmataexoynaytoipoyleipoyn("Period") = kenaaytonpoyexoyn7h("Period") And
                                poioiexoynmathimathn7meaytatatmhmata("TeacherName") = kenaaytonpoyexoyn7h("TeacherName")
                          Select FullName = mepoiatmhmataexoynaytoipoyleipoyn("FullName"),
                                 TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd"),
                                 TeacherName = poioiexoynmathimathn7meaytatatmhmata("TeacherName"),
                                 mepoiatmhmataexoynaytoipoyleipoynperiod = mepoiatmhmataexoynaytoipoyleipoyn("Period"),
                                 poioiexoynmathimathn7meaytatatmhmataperiod = poioiexoynmathimathn7meaytatatmhmata("Period")
                          Distinct).ToList()

        ' Seven-column table of single swaps. It is filtered into result further down.
        Dim XenaabantaSynoliko As New DataTable
        XenaabantaSynoliko.Columns.Add("Απών", Type.GetType("System.String"))
        XenaabantaSynoliko.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        XenaabantaSynoliko.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        XenaabantaSynoliko.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        XenaabantaSynoliko.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        XenaabantaSynoliko.Columns.Add("Αντί 1", Type.GetType("System.String"))
        XenaabantaSynoliko.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))
        For Each X In Xenaabanta
            Dim dr As DataRow = XenaabantaSynoliko.NewRow()
            dr("Απών") = X.FullName
            dr("Τμήμα/Συνδιδασκαλία") = X.TmSynd
            ' Single-swap rows carry the label "Αλλαγή", while double-swap rows carry "Αλλαγή 1"
            ' and "Αλλαγή 2".
            dr("Αλλαγή 1") = "Αλλαγή"
            dr("Αντικαταστάτης 1") = X.TeacherName
            ' The new period is the absent teacher's slot, and the old period is the substitute's
            ' period-NoOfPer lesson.
            dr("Περίοδος Νέα 1") = X.mepoiatmhmataexoynaytoipoyleipoynperiod
            dr("Αντί 1") = "Αντί"
            dr("Περίοδος Παλιά 1") = X.poioiexoynmathimathn7meaytatatmhmataperiod
            XenaabantaSynoliko.Rows.Add(dr)
        Next

        ' Same triple match as Xenaabanta, keeping only the class. Any class listed here is left
        ' out of the double swaps, including at its other absent periods.
        Dim Deltalist = (From mepoiatmhmataexoynaytoipoyleipoyn In qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable
                         From poioiexoynmathimathn7meaytatatmhmata In qMepoiaTmhmataExoynPoy_DataTable
                         From kenaaytonpoyexoyn7h In qPoioiExoynMathimata_DataTable
                         Where mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") = poioiexoynmathimathn7meaytatatmhmata("TmSynd") And
                               mepoiatmhmataexoynaytoipoyleipoyn("Period") = kenaaytonpoyexoyn7h("Period") And
                               poioiexoynmathimathn7meaytatatmhmata("TeacherName") = kenaaytonpoyexoyn7h("TeacherName")
                         Select mepoiatmhmataexoynaytoipoyleipoyn("TmSynd")).ToList

        'Νέα άβαντα Add αφαιρώ τις απουσίες που έχει ορίσει στο Delta List
        Dim Xenaabanta2 = (From poioiexoynmathimameaytatatmhmata In qPoioiExoynMathimataHmeraYPeriodos_DataTable
                           Join kenaaytonpoyexoyn In qPoioiExoynMathimata2_DataTable
                             On poioiexoynmathimameaytatatmhmata("TeacherName") Equals kenaaytonpoyexoyn("TeacherName")
                           Join kenaaytonpoyexoyn7h In qPoioiExoynMathimata_DataTable
                             On poioiexoynmathimameaytatatmhmata("Period") Equals kenaaytonpoyexoyn7h("Period")
                           Join mepoiatmhmataexoynaytoipoyleipoyn In qMepoiaTmhmataExoynAytoiPoyLeipoynDataTable
                             On poioiexoynmathimameaytatatmhmata("TmSynd") Equals mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") And
                                kenaaytonpoyexoyn("Period") Equals mepoiatmhmataexoynaytoipoyleipoyn("Period")
                           Join poioiexoynmathimathn7meaytatatmhmata In qMepoiaTmhmataExoynPoy_DataTable
                             On mepoiatmhmataexoynaytoipoyleipoyn("TmSynd") Equals poioiexoynmathimathn7meaytatatmhmata("TmSynd") And
                                kenaaytonpoyexoyn7h("TeacherName") Equals poioiexoynmathimathn7meaytatatmhmata("TeacherName")
                           Where Not Deltalist.Contains(mepoiatmhmataexoynaytoipoyleipoyn("TmSynd"))
                           Select FullName = mepoiatmhmataexoynaytoipoyleipoyn("FullName"),
                                  TmSynd = mepoiatmhmataexoynaytoipoyleipoyn("TmSynd"),
                                  TeacherName = poioiexoynmathimameaytatatmhmata("TeacherName"),
                                  Period = mepoiatmhmataexoynaytoipoyleipoyn("Period"),
                                  poioiexoynmathimameaytatatmhmataPeriod = poioiexoynmathimameaytatatmhmata("Period"),
                                  poioiexoynmathimathn7meaytatatmhmataTeacherName = poioiexoynmathimathn7meaytatatmhmata("TeacherName"),
                                  poioiexoynmathimameaytatatmhmataPeriod2 = poioiexoynmathimameaytatatmhmata("Period"),
                                  poioiexoynmathimathn7meaytatatmhmataPeriod = poioiexoynmathimathn7meaytatatmhmata("Period")
                           Distinct).ToList()

        ' Each Xenaabanta2 row chains two moves for class C. Teacher A has C at period Pa and is
        ' free and untaken at Pk, where the absent teacher has C. Teacher B has C at NoOfPer and
        ' is free and untaken at Pa. A moves C from Pa to Pk, then B moves C from NoOfPer into the
        ' freed Pa. For example, with an absence at 3, A having C at 5 and free at 3, and B free
        ' at 5, the row reads A new 3 old 5, then B new 5 old NoOfPer.
        Dim Xenaabanta2SynolikoNoDublicates As New DataTable
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Απών", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Αντί 1", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Αλλαγή 2", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Αντικαταστάτης 2", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Περίοδος Νέα 2", Type.GetType("System.Int32"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Αντί 2", Type.GetType("System.String"))
        Xenaabanta2SynolikoNoDublicates.Columns.Add("Περίοδος Παλιά 2", Type.GetType("System.Int32"))
        For Each X In Xenaabanta2
            Dim dr As DataRow = Xenaabanta2SynolikoNoDublicates.NewRow()
            dr("Απών") = X.FullName
            dr("Τμήμα/Συνδιδασκαλία") = X.TmSynd
            dr("Αλλαγή 1") = "Αλλαγή 1"
            dr("Αντικαταστάτης 1") = X.TeacherName
            ' Περίοδος Νέα 1 is the absent slot Pk. Περίοδος Παλιά 1 and Περίοδος Νέα 2 both hold
            ' A's period Pa, and Περίοδος Παλιά 2 holds B's period NoOfPer.
            dr("Περίοδος Νέα 1") = X.Period
            dr("Αντί 1") = "Αντί"
            dr("Περίοδος Παλιά 1") = X.poioiexoynmathimameaytatatmhmataPeriod
            dr("Αλλαγή 2") = "Αλλαγή 2"
            dr("Αντικαταστάτης 2") = X.poioiexoynmathimathn7meaytatatmhmataTeacherName
            dr("Περίοδος Νέα 2") = X.poioiexoynmathimameaytatatmhmataPeriod2
            dr("Αντί 2") = "Αντί"
            dr("Περίοδος Παλιά 2") = X.poioiexoynmathimathn7meaytatatmhmataPeriod
            Xenaabanta2SynolikoNoDublicates.Rows.Add(dr)
        Next

        Dim allChanges1 = From r In XenaabantaSynoliko Select r
        ' result is rebuilt with seven columns here, and the second-change columns arrive with the
        ' Merge at the end.
        result = New DataTable
        result.Columns.Add("Απών", Type.GetType("System.String"))
        result.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        result.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        result.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        result.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        result.Columns.Add("Αντί 1", Type.GetType("System.String"))
        result.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))

        For Each AnGinetaiMonhAllagh In allChanges1
            ' A row is copied only when its absent teacher has an absence row for the selected
            ' date.
            Dim ApousiesPosoLeipoyn = From AbsentTeacher In mdCopyTablesToPublicVar.AbscentTeachers_
                                      Where AbsentTeacher("FullName") = AnGinetaiMonhAllagh("Απών") And
                                            CDate(AbsentTeacher("AbDate")).ToString("yyyy/MM/dd") = SelectedDte
                                      Select AbsentTeacher
            If ApousiesPosoLeipoyn.Count > 0 Then
                Dim dr As DataRow = result.NewRow
                dr("Απών") = AnGinetaiMonhAllagh("Απών")
                dr("Τμήμα/Συνδιδασκαλία") = AnGinetaiMonhAllagh("Τμήμα/Συνδιδασκαλία")
                dr("Αλλαγή 1") = "Αλλαγή"
                dr("Αντικαταστάτης 1") = AnGinetaiMonhAllagh("Αντικαταστάτης 1")
                dr("Περίοδος Νέα 1") = AnGinetaiMonhAllagh("Περίοδος Νέα 1")
                dr("Αντί 1") = "Αντί"
                dr("Περίοδος Παλιά 1") = AnGinetaiMonhAllagh("Περίοδος Παλιά 1")
                result.Rows.Add(dr)
            End If
        Next

        ' The same filtering is applied to the double swaps, into a twelve-column table.
        Dim allChanges2 = From r In Xenaabanta2SynolikoNoDublicates Select r
        Dim ResultHidding As New DataTable
        ResultHidding.Columns.Add("Απών", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        ResultHidding.Columns.Add("Αντί 1", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))
        ResultHidding.Columns.Add("Αλλαγή 2", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Αντικαταστάτης 2", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Περίοδος Νέα 2", Type.GetType("System.Int32"))
        ResultHidding.Columns.Add("Αντί 2", Type.GetType("System.String"))
        ResultHidding.Columns.Add("Περίοδος Παλιά 2", Type.GetType("System.Int32"))
        For Each AnGinetaiAllhAllagh In allChanges2
            Dim ApousiesPosoLeipoyn = From AbsentTeacher In mdCopyTablesToPublicVar.AbscentTeachers_
                                      Where AbsentTeacher("FullName") = AnGinetaiAllhAllagh("Απών") And
                                            CDate(AbsentTeacher("AbDate")).ToString("yyyy/MM/dd") = SelectedDte
                                      Select AbsentTeacher
            If ApousiesPosoLeipoyn.Count > 0 Then
                Dim newrow As DataRow = ResultHidding.NewRow
                newrow("Απών") = AnGinetaiAllhAllagh("Απών")
                newrow("Τμήμα/Συνδιδασκαλία") = AnGinetaiAllhAllagh("Τμήμα/Συνδιδασκαλία")
                newrow("Αλλαγή 1") = "Αλλαγή 1"
                newrow("Αντικαταστάτης 1") = AnGinetaiAllhAllagh("Αντικαταστάτης 1")
                newrow("Περίοδος Νέα 1") = AnGinetaiAllhAllagh("Περίοδος Νέα 1")
                newrow("Αντί 1") = "Αντί"
                newrow("Περίοδος Παλιά 1") = AnGinetaiAllhAllagh("Περίοδος Παλιά 1")
                newrow("Αλλαγή 2") = "Αλλαγή 2"
                newrow("Αντικαταστάτης 2") = AnGinetaiAllhAllagh("Αντικαταστάτης 2")
                newrow("Περίοδος Νέα 2") = AnGinetaiAllhAllagh("Περίοδος Νέα 2")
                newrow("Αντί 2") = "Αντί"
                newrow("Περίοδος Παλιά 2") = AnGinetaiAllhAllagh("Περίοδος Παλιά 2")
                ResultHidding.Rows.Add(newrow)
            End If
        Next
        ' Merge adds the five missing columns to result, because the default schema action is Add.
        ' It appends the rows because neither table has a primary key, so single-swap rows keep
        ' DBNull in the second-change columns.
        result.Merge(ResultHidding)

        ' Single swaps come first, followed by the double swaps.
        Return result
    End Function

End Class
