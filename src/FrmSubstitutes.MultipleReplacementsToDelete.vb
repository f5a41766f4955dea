' Proposes lesson swaps that cover absent teachers' lessons on the day chosen in DateTimePicker1,
' using other teachers of the same class (TmSynd), and returns them as a DataTable with Greek
' column headings. The function first checks the CoChangesAllowed setting, then narrows the shared
' TimeTable_ and AbscentTeachers_ collections step by step into intermediate DataTables: the
' absent teachers' lessons, the rows of teachers in the same class and period, and the day's
' lessons of those teachers who have no Substitutes row for that date. One-swap matches come from
' a three-way match over these tables, and two-swap chains are searched only for classes with no
' one-swap match. Both sets are kept only where the absent teacher is recorded absent at the first
' swap's new period, then merged into one table.
Partial Public Class FrmSubstitutes
    Inherits Form


    ''' <summary>
    ''' Declared without an As clause, so it returns Object; both Return statements pass a
    ''' DataTable.
    ''' </summary>
    Private Function CalculateMultipleReplacements_todelete()
        Dim CoChanges As DataTable
        ' Only the first row of Settings is read, so the table must hold at least one row.
        CoChanges = RunSqlAccessR("SELECT CoChangesAllowed FROM Settings")
        Dim oCoChangesAllowed As Boolean = False

        ' A NULL setting counts as allowed, just like True; only an explicit False reaches the
        ' early return below.
        If Not IsDBNull(CoChanges.Rows(0).Item("CoChangesAllowed")) Then
            If CoChanges.Rows(0).Item("CoChangesAllowed") Then
                oCoChangesAllowed = True
            End If
        Else
            oCoChangesAllowed = True
        End If

        ' The empty table returned here has the same twelve column names, in the same order, as
        ' the merged table returned at the end.
        If oCoChangesAllowed = False Then
            Dim result As New DataTable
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

        ' dayName is compared with the "dayName" field of AbscentTeachers_ and the "Day" field of
        ' TimeTable_, so it must use the same day names as those tables.
        Dim dayName As String = GetDayNameByDate(DateTimePicker1.Value)
        ' In a .NET custom format "/" stands for the current culture's date separator, so the text
        ' matched against the dte column follows that culture.
        Dim TimeStr As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        ' Lazy query over every absence row for this weekday. A teacher with several such rows
        ' (for example one per period) yields the name once per row, and those repeats carry into
        ' the joins below.
        Dim LeipoynShmera0 = From AbscentTeachers In AbscentTeachers_
                             Where AbscentTeachers.Item("dayName") = dayName
                             Select AbscentTeachers.Item("FullName")

        ' The names are copied into a DataTable so that later LINQ joins can read them through
        ' Item("FullName"), like the other intermediate tables.
        Dim LeipoynShmera_ As New DataTable
        LeipoynShmera_.Columns.Add("FullName", Type.GetType("System.String"))
        For Each Proshmera As Object In LeipoynShmera0
            Dim newrowLeipoynShmera As DataRow = LeipoynShmera_.NewRow
            newrowLeipoynShmera("FullName") = Proshmera
            LeipoynShmera_.Rows.Add(newrowLeipoynShmera)
        Next

        ' Every query below reads TimeTable_, so CopyTableTimeTable_ is called when it has not
        ' been set yet.
        If IsNothing(TimeTable_) Then
            CopyTableTimeTable_()
        End If

        ' Absent lessons: each timetable row for today whose teacher is in the absence list, with
        ' FullName equal to TeacherName.
        Dim MeProgramma_mepoiatmhmataexoynaytoipoyleipoyn = From TimeTable In TimeTable_
            Join LeipoynShmera In LeipoynShmera_ On TimeTable.Item("TeacherName") Equals
                LeipoynShmera.Item("FullName")
            Where TimeTable.Item("Day") = dayName
            Select FullName = LeipoynShmera.Item("FullName"),
                   TmSynd = TimeTable.Item("TmSynd"),
                   TeacherName = TimeTable.Item("TeacherName"),
                   Period = TimeTable.Item("Period")

        ' Table of absent lessons; the later matches treat each of its rows as one lesson that
        ' needs cover.
        Dim mepoiatmhmataexoynaytoipoyleipoyn_ As New DataTable
        mepoiatmhmataexoynaytoipoyleipoyn_.Columns.Add("FullName", Type.GetType("System.String"))
        mepoiatmhmataexoynaytoipoyleipoyn_.Columns.Add("TmSynd", Type.GetType("System.String"))
        mepoiatmhmataexoynaytoipoyleipoyn_.Columns.Add("TeacherName", Type.GetType("System.String"))
        mepoiatmhmataexoynaytoipoyleipoyn_.Columns.Add("Period", Type.GetType("System.Int32"))

        For Each Proshmera In MeProgramma_mepoiatmhmataexoynaytoipoyleipoyn
            Dim newrowLeipoynShmera As DataRow = mepoiatmhmataexoynaytoipoyleipoyn_.NewRow
            newrowLeipoynShmera("FullName") = Proshmera.FullName
            newrowLeipoynShmera("TmSynd") = Proshmera.TmSynd
            newrowLeipoynShmera("TeacherName") = Proshmera.TeacherName
            newrowLeipoynShmera("Period") = Proshmera.Period
            mepoiatmhmataexoynaytoipoyleipoyn_.Rows.Add(newrowLeipoynShmera)
        Next

        ' Every timetable row today that has the same class and the same period as some absent
        ' lesson, so co-teachers are included and the absent teacher's own row is too. A row's
        ' Period therefore always equals a period at which its TmSynd has an absent lesson.
        Dim mepoiatmhmataexoynaytoipoyleipoynDayPeriodTmSynd = From TimeTable In TimeTable_
             Join mepoiatmhmataexoynaytoipoyleipoyn In mepoiatmhmataexoynaytoipoyleipoyn_ On TimeTable.Item("TmSynd") Equals
                 mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd")
             Where TimeTable.Item("Day") = dayName AndAlso
                   TimeTable.Item("Period") = mepoiatmhmataexoynaytoipoyleipoyn.Item("Period")
             Select TeacherName = TimeTable.Item("TeacherName"),
                   Day = TimeTable.Item("Day"),
                   Period = TimeTable.Item("Period"),
                   TmSynd = TimeTable.Item("TmSynd")


        ' Teachers present in a class at an absent lesson's period. Both the one-swap and two-swap
        ' matches use it as the source of the teacher who takes over.
        Dim mepoiatmhmataexoyn As New DataTable
        mepoiatmhmataexoyn.Columns.Add("TeacherName", Type.GetType("System.String"))
        mepoiatmhmataexoyn.Columns.Add("Day", Type.GetType("System.String"))
        mepoiatmhmataexoyn.Columns.Add("Period", Type.GetType("System.Int32"))
        mepoiatmhmataexoyn.Columns.Add("TmSynd", Type.GetType("System.String"))

        For Each Proshmera In mepoiatmhmataexoynaytoipoyleipoynDayPeriodTmSynd
            Dim newrowLeipoynShmera As DataRow = mepoiatmhmataexoyn.NewRow
            newrowLeipoynShmera("TeacherName") = Proshmera.TeacherName
            newrowLeipoynShmera("Day") = Proshmera.Day
            newrowLeipoynShmera("Period") = Proshmera.Period
            newrowLeipoynShmera("TmSynd") = Proshmera.TmSynd

            mepoiatmhmataexoyn.Rows.Add(newrowLeipoynShmera)
        Next

        ' The same query as the one above, so poioiexoyn ends up with the same rows as
        ' mepoiatmhmataexoyn. The two-swap join uses it for its first teacher.
        Dim MeProgramma_poioiexoynmathimameaytatatmhmata = From TimeTable In TimeTable_
             Join mepoiatmhmataexoynaytoipoyleipoyn In mepoiatmhmataexoynaytoipoyleipoyn_ On TimeTable.Item("TmSynd") Equals
                 mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd")
             Where TimeTable.Item("Day") = dayName AndAlso
                   TimeTable.Item("Period") = mepoiatmhmataexoynaytoipoyleipoyn.Item("Period")
             Select TeacherName = TimeTable.Item("TeacherName"),
                   Day = TimeTable.Item("Day"),
                   Period = TimeTable.Item("Period"),
                   TmSynd = TimeTable.Item("TmSynd")


        Dim poioiexoyn As New DataTable
        poioiexoyn.Columns.Add("TeacherName", Type.GetType("System.String"))
        poioiexoyn.Columns.Add("Day", Type.GetType("System.String"))
        poioiexoyn.Columns.Add("Period", Type.GetType("System.Int32"))
        poioiexoyn.Columns.Add("TmSynd", Type.GetType("System.String"))

        For Each Proshmera In MeProgramma_poioiexoynmathimameaytatatmhmata
            Dim newrowLeipoynyShmera As DataRow = poioiexoyn.NewRow
            newrowLeipoynyShmera("TeacherName") = Proshmera.TeacherName
            newrowLeipoynyShmera("Day") = Proshmera.Day
            newrowLeipoynyShmera("Period") = Proshmera.Period
            newrowLeipoynyShmera("TmSynd") = Proshmera.TmSynd

            poioiexoyn.Rows.Add(newrowLeipoynyShmera)
        Next

        ' All of today's timetable rows for each teacher in mepoiatmhmataexoyn. The join repeats a
        ' teacher's rows once for each of that teacher's entries there.
        Dim MeProgramma_kenaaytonpoyexoyn7h = From TimeTable In TimeTable_
             Join poioiexoynmathimathn7meaytatatmhmata In mepoiatmhmataexoyn On TimeTable.Item("TeacherName") Equals
                 poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName")
             Where TimeTable.Item("Day") = dayName
             Select TeacherName = TimeTable.Item("TeacherName"),
                  Day = TimeTable.Item("Day"),
                  Period = TimeTable.Item("Period"),
                  TmSynd = TimeTable.Item("TmSynd")

        ' Filled below with the rows from the query above whose teacher has no Substitutes entry
        ' for the chosen date.
        Dim mepoiatmhmataexoyn_ As New DataTable
        mepoiatmhmataexoyn_.Columns.Add("TeacherName", Type.GetType("System.String"))
        mepoiatmhmataexoyn_.Columns.Add("Day", Type.GetType("System.String"))
        mepoiatmhmataexoyn_.Columns.Add("Period", Type.GetType("System.Int32"))
        mepoiatmhmataexoyn_.Columns.Add("TmSynd", Type.GetType("System.String"))

        ' Loads the substitutions already stored for this date. Both loops below use it to drop
        ' teachers who are already booked.
        Dim sql_diathesimakentrwseis As String = "SELECT * FROM Substitutes" _
             + " WHERE dte='" + TimeStr + "'"


        Dim dt_diathesimakentrwseis As DataTable
        dt_diathesimakentrwseis = RunSqlAccessR(sql_diathesimakentrwseis)

        ' For each candidate row, the teacher's Substitutes rows are grouped by FullName, and the
        ' distinct group sizes go into dt_NumberOfCols.
        For Each AnGinetaiPrwthAllhAllagh In MeProgramma_kenaaytonpoyexoyn7h
            Dim diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh = From sqlResult_t5 In dt_diathesimakentrwseis
                Where sqlResult_t5.Item("TeacherName") = AnGinetaiPrwthAllhAllagh.TeacherName
                Group By FullName = sqlResult_t5.Item("FullName") Into Group

            ' Cross-joining each group with its own elements and then taking Distinct yields the
            ' set of group sizes. For example, two rows for absent A and one for absent B give {2,
            ' 1}.
            Dim NumberOfCols = From diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh_ToCountTimes In diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh,
                                   g In diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh_ToCountTimes.Group
                               Select diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh_ToCountTimes.Group.Count
                               Distinct

            Dim dt_NumberOfCols As New DataTable
            dt_NumberOfCols.Columns.Add("Cnt", Type.GetType("System.Int32"))
            For Each num As Integer In NumberOfCols
                Dim newrowNumberOfCols As DataRow = dt_NumberOfCols.NewRow
                newrowNumberOfCols("Cnt") = num
                dt_NumberOfCols.Rows.Add(newrowNumberOfCols)
            Next
            ' With no Substitutes rows there are no groups, so a single 0 is added to keep Rows(0)
            ' valid.
            If dt_NumberOfCols.Rows.Count = 0 Then
                Dim newrowNumberOfCols As DataRow = dt_NumberOfCols.NewRow
                newrowNumberOfCols("Cnt") = 0
                dt_NumberOfCols.Rows.Add(newrowNumberOfCols)
            End If

            ' Every group holds at least one row, so the first Cnt is zero only when the teacher
            ' has no Substitutes row for the date. Only such rows are kept.
            If dt_NumberOfCols.Rows(0).Item("Cnt") = 0 Then
                Dim newrowAllagh As DataRow = mepoiatmhmataexoyn_.NewRow
                newrowAllagh("TeacherName") = AnGinetaiPrwthAllhAllagh.TeacherName
                newrowAllagh("Day") = AnGinetaiPrwthAllhAllagh.Day
                newrowAllagh("Period") = AnGinetaiPrwthAllhAllagh.Period
                newrowAllagh("TmSynd") = AnGinetaiPrwthAllhAllagh.TmSynd
                mepoiatmhmataexoyn_.Rows.Add(newrowAllagh)
            End If
        Next

        ' Same steps as the loop above, applied to poioiexoyn. Because that table equals
        ' mepoiatmhmataexoyn, kenaaytonpoyexoyn_ gets the same rows as mepoiatmhmataexoyn_.
        Dim MeProgramma_kenaaytonpoyexoyn = From TimeTable In TimeTable_
             Join poioiexoynmathimameaytatatmhmata In poioiexoyn On TimeTable.Item("TeacherName") Equals
                 poioiexoynmathimameaytatatmhmata.Item("TeacherName")
             Where TimeTable.Item("Day") = dayName
             Select TeacherName = TimeTable.Item("TeacherName"),
                   Day = TimeTable.Item("Day"),
                   Period = TimeTable.Item("Period"),
                   TmSynd = TimeTable.Item("TmSynd")

        Dim kenaaytonpoyexoyn_ As New DataTable
        kenaaytonpoyexoyn_.Columns.Add("TeacherName", Type.GetType("System.String"))
        kenaaytonpoyexoyn_.Columns.Add("Day", Type.GetType("System.String"))
        kenaaytonpoyexoyn_.Columns.Add("Period", Type.GetType("System.Int32"))
        kenaaytonpoyexoyn_.Columns.Add("TmSynd", Type.GetType("System.String"))


        ' Keeps a row only when its teacher has no Substitutes row on the date, using the same
        ' group-count test as before.
        For Each AnGinetaiDeute7Allagh In MeProgramma_kenaaytonpoyexoyn
            Dim diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh = From sqlResult_t5 In dt_diathesimakentrwseis
                Where sqlResult_t5.Item("TeacherName") = AnGinetaiDeute7Allagh.TeacherName
                Group By FullName = sqlResult_t5.Item("FullName") Into Group

            Dim NumberOfCols = From diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh_ToCountTimes In diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh,
                                   g In diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh_ToCountTimes.Group
                               Select diathsimos_an_anadiplwsw_ths_teleytaias_baspoythallagh_ToCountTimes.Group.Count
                               Distinct

            Dim dt_NumberOfCols As New DataTable
            dt_NumberOfCols.Columns.Add("Cnt", Type.GetType("System.Int32"))
            For Each num As Integer In NumberOfCols
                Dim newrowNumberOfCols As DataRow = dt_NumberOfCols.NewRow
                newrowNumberOfCols("Cnt") = num
                dt_NumberOfCols.Rows.Add(newrowNumberOfCols)
            Next
            If dt_NumberOfCols.Rows.Count = 0 Then
                Dim newrowNumberOfCols As DataRow = dt_NumberOfCols.NewRow
                newrowNumberOfCols("Cnt") = 0
                dt_NumberOfCols.Rows.Add(newrowNumberOfCols)
            End If

            If dt_NumberOfCols.Rows(0).Item("Cnt") = 0 Then
                Dim newrowAllagh As DataRow = kenaaytonpoyexoyn_.NewRow
                newrowAllagh("TeacherName") = AnGinetaiDeute7Allagh.TeacherName
                newrowAllagh("Day") = AnGinetaiDeute7Allagh.Day
                newrowAllagh("Period") = AnGinetaiDeute7Allagh.Period
                newrowAllagh("TmSynd") = AnGinetaiDeute7Allagh.TmSynd
                kenaaytonpoyexoyn_.Rows.Add(newrowAllagh)
            End If
        Next

        ' One-swap match. Teacher T (not the absent teacher) is in the absent class at some
        ' period, has no booking today, and has a lesson at the absent period. Example: absent A
        ' teaches B1 at 3, and T also has B1 at 3 and nothing in Substitutes. This gives A, B1, T,
        ' Νέα 1 = 3, Παλιά 1 = 3. Distinct removes repeats from the cross join and from duplicated
        ' absence rows.
        Dim MeProgramma_poioiexoynmathimathn7meaytatatmhmata = From mepoiatmhmataexoynaytoipoyleipoyn In mepoiatmhmataexoynaytoipoyleipoyn_,
                poioiexoynmathimathn7meaytatatmhmata In mepoiatmhmataexoyn,
                kenaaytonpoyexoyn7h In mepoiatmhmataexoyn_
            Where mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd") = poioiexoynmathimathn7meaytatatmhmata.Item("TmSynd") And
                  mepoiatmhmataexoynaytoipoyleipoyn.Item("Period") = kenaaytonpoyexoyn7h.Item("Period") And
                  poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName") = kenaaytonpoyexoyn7h.Item("TeacherName") And
                  poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName") <> mepoiatmhmataexoynaytoipoyleipoyn.Item("FullName")
            Select FullName = mepoiatmhmataexoynaytoipoyleipoyn.Item("FullName"),
                  TmSynd = mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd"),
                  TeacherName = poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName"),
                  mepoiatmhmataexoynaytoipoyleipoynperiod = mepoiatmhmataexoynaytoipoyleipoyn.Item("Period"),
                  poioiexoynmathimathn7meaytatatmhmataperiod = poioiexoynmathimathn7meaytatatmhmata.Item("Period")
            Distinct


        ' Holds one-swap rows with seven columns. The Merge at the end adds the five second-swap
        ' columns to it.
        Dim dataTable1 As New DataTable
        dataTable1.Columns.Add("Απών", Type.GetType("System.String"))
        dataTable1.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        dataTable1.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        dataTable1.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        dataTable1.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        dataTable1.Columns.Add("Αντί 1", Type.GetType("System.String"))
        dataTable1.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))


        ' Νέα 1 is the absent lesson's period. Παλιά 1 is the period at which T is in the class,
        ' which is itself an absent-lesson period of that class.
        For Each mapping In MeProgramma_poioiexoynmathimathn7meaytatatmhmata
            Dim newrow As DataRow = dataTable1.NewRow
            newrow("Απών") = mapping.FullName
            newrow("Τμήμα/Συνδιδασκαλία") = mapping.TmSynd
            ' One-swap rows carry the literal "Αλλαγή", while two-swap rows carry "Αλλαγή 1" and
            ' "Αλλαγή 2".
            newrow("Αλλαγή 1") = "Αλλαγή"
            newrow("Αντικαταστάτης 1") = mapping.TeacherName
            newrow("Περίοδος Νέα 1") = mapping.mepoiatmhmataexoynaytoipoyleipoynperiod
            newrow("Αντί 1") = "Αντί"
            newrow("Περίοδος Παλιά 1") = mapping.poioiexoynmathimathn7meaytatatmhmataperiod
            dataTable1.Rows.Add(newrow)
        Next

        ' Same conditions as the one-swap query, but keeps only the class. ToList evaluates it
        ' once, so the Contains test below checks a fixed list.
        Dim TmSyndMeMiaAllagh = (From mepoiatmhmataexoynaytoipoyleipoyn In mepoiatmhmataexoynaytoipoyleipoyn_,
                poioiexoynmathimathn7meaytatatmhmata In mepoiatmhmataexoyn,
                kenaaytonpoyexoyn7h In mepoiatmhmataexoyn_
            Where mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd") = poioiexoynmathimathn7meaytatatmhmata.Item("TmSynd") And
                  mepoiatmhmataexoynaytoipoyleipoyn.Item("Period") = kenaaytonpoyexoyn7h.Item("Period") And
                  poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName") = kenaaytonpoyexoyn7h.Item("TeacherName") And
                  poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName") <> mepoiatmhmataexoynaytoipoyleipoyn.Item("FullName")
            Select mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd")).ToList

        ' Two-step chain, searched only for classes with no one-step match. A teacher X in
        ' poioiexoyn teaches TmSynd at period q. X must also have a kenaaytonpoyexoyn_ row at the
        ' absent lesson's period r. A teacher Z must have a mepoiatmhmataexoyn_ row at q and a
        ' mepoiatmhmataexoyn row for the same TmSynd at period s. Example: absent lesson at 3, X
        ' has the class at 5 and a row at 3, Z has a row at 5 and the class at 6. This gives Νέα 1
        ' = 3, Παλιά 1 = 5, Νέα 2 = 5, Παλιά 2 = 6.
        ' The second substitute of a chain may not be the absent teacher himself.
        Dim AnazhthshAllagwnSeSiniadikasies = Function(Absent As DataRow, Second As DataRow) CBool(Absent.Item("FullName") <> Second.Item("TeacherName"))
        ' Two-swap join. P is the first teacher's class row, K1 is that teacher's lesson at the
        ' absent period, K2 is a lesson of the second teacher at P's period, and M is the second
        ' teacher's row in the same class. The composite keys need both pairs to match. Classes in
        ' TmSyndMeMiaAllagh are skipped, so a class gets chains only when it has no one-swap
        ' match.
        Dim MeProgramma_poioiexoynmathimathn7meaytatatmhmata2_2 = From poioiexoynmathimameaytatatmhmata In poioiexoyn
            Join kenaaytonpoyexoyn In kenaaytonpoyexoyn_ On poioiexoynmathimameaytatatmhmata.Item("TeacherName") Equals
                kenaaytonpoyexoyn.Item("TeacherName")
            Join kenaaytonpoyexoyn7h In mepoiatmhmataexoyn_ On poioiexoynmathimameaytatatmhmata.Item("Period") Equals
                kenaaytonpoyexoyn7h.Item("Period")
            Join mepoiatmhmataexoynaytoipoyleipoyn In mepoiatmhmataexoynaytoipoyleipoyn_ On poioiexoynmathimameaytatatmhmata.Item("TmSynd") Equals
                mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd") And
                kenaaytonpoyexoyn.Item("Period") Equals mepoiatmhmataexoynaytoipoyleipoyn.Item("Period")
            Join poioiexoynmathimathn7meaytatatmhmata In mepoiatmhmataexoyn On mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd") Equals
                poioiexoynmathimathn7meaytatatmhmata.Item("TmSynd") And
                kenaaytonpoyexoyn7h.Item("TeacherName") Equals poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName")
            Where AnazhthshAllagwnSeSiniadikasies(mepoiatmhmataexoynaytoipoyleipoyn, kenaaytonpoyexoyn7h) AndAlso
                  Not TmSyndMeMiaAllagh.Contains(mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd"))
            Select FullName = mepoiatmhmataexoynaytoipoyleipoyn.Item("FullName"),
                  TmSynd = mepoiatmhmataexoynaytoipoyleipoyn.Item("TmSynd"),
                  TeacherName = poioiexoynmathimameaytatatmhmata.Item("TeacherName"),
                  Period = mepoiatmhmataexoynaytoipoyleipoyn.Item("Period"),
                  poioiexoynmathimameaytatatmhmataPeriod = poioiexoynmathimameaytatatmhmata.Item("Period"),
                  poioiexoynmathimathn7meaytatatmhmataTeacherName = poioiexoynmathimathn7meaytatatmhmata.Item("TeacherName"),
                  poioiexoynmathimameaytatatmhmataPeriod2 = poioiexoynmathimameaytatatmhmata.Item("Period"),
                  poioiexoynmathimathn7meaytatatmhmataPeriod = poioiexoynmathimathn7meaytatatmhmata.Item("Period")
            Distinct


        ' Two-swap layout. Its last five columns are the ones that Merge adds to result1.
        Dim dataTable2 As New DataTable
        dataTable2.Columns.Add("Απών", Type.GetType("System.String"))
        dataTable2.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        dataTable2.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        dataTable2.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        dataTable2.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        dataTable2.Columns.Add("Αντί 1", Type.GetType("System.String"))
        dataTable2.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))
        dataTable2.Columns.Add("Αλλαγή 2", Type.GetType("System.String"))
        dataTable2.Columns.Add("Αντικαταστάτης 2", Type.GetType("System.String"))
        dataTable2.Columns.Add("Περίοδος Νέα 2", Type.GetType("System.Int32"))
        dataTable2.Columns.Add("Αντί 2", Type.GetType("System.String"))
        dataTable2.Columns.Add("Περίοδος Παλιά 2", Type.GetType("System.Int32"))


        For Each mapping In MeProgramma_poioiexoynmathimathn7meaytatatmhmata2_2
            Dim newrow As DataRow = dataTable2.NewRow
            newrow("Απών") = mapping.FullName
            newrow("Τμήμα/Συνδιδασκαλία") = mapping.TmSynd
            ' The labels here are "Αλλαγή 1" and "Αλλαγή 2", unlike the single "Αλλαγή" in
            ' one-swap rows, so merged rows can be told apart by this text.
            newrow("Αλλαγή 1") = "Αλλαγή 1"
            newrow("Αντικαταστάτης 1") = mapping.TeacherName
            ' Νέα 1 is the absent lesson's period, from the absent-lessons row, and Παλιά 1 is the
            ' first teacher's period in the class.
            newrow("Περίοδος Νέα 1") = mapping.Period
            newrow("Αντί 1") = "Αντί"
            newrow("Περίοδος Παλιά 1") = mapping.poioiexoynmathimameaytatatmhmataPeriod
            newrow("Αλλαγή 2") = "Αλλαγή 2"
            newrow("Αντικαταστάτης 2") = mapping.poioiexoynmathimathn7meaytatatmhmataTeacherName
            ' This reads P's period again, so Νέα 2 always equals Παλιά 1: the second swap fills
            ' the slot that the first swap frees.
            newrow("Περίοδος Νέα 2") = mapping.poioiexoynmathimameaytatatmhmataPeriod2
            newrow("Αντί 2") = "Αντί"
            ' Παλιά 2 is the period of the second teacher's row in the class. Like the other class
            ' periods, it is an absent-lesson period of that class.
            newrow("Περίοδος Παλιά 2") = mapping.poioiexoynmathimathn7meaytatatmhmataPeriod
            dataTable2.Rows.Add(newrow)
        Next


        ' Wraps late-bound Object equality in CBool, so each comparison in the Where clauses below
        ' yields a Boolean for AndAlso.
        Dim ReturnBooleanEqual = Function(a As Object, b As Object) CBool(a = b)
        ' A plain projection of every dataTable1 row; the filtering happens in the loop.
        Dim AnaGinetaiMonhAllagh1 = From AnGinetaiMonhAllagh In dataTable1
                                    Select AnGinetaiMonhAllagh

        Dim result1 As New DataTable
        result1.Columns.Add("Απών", Type.GetType("System.String"))
        result1.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        result1.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        result1.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        result1.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        result1.Columns.Add("Αντί 1", Type.GetType("System.String"))
        result1.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))

        ' The absent lessons came from any absence row for the weekday, whatever its period. This
        ' keeps a swap only when the absent teacher has an absence row for this day at Νέα 1. For
        ' example, if A is recorded absent only at periods 2 and 3, a swap with Νέα 1 = 5 is
        ' dropped.
        For Each AnGinetaiMonhAllagh In AnaGinetaiMonhAllagh1
            ' Matches on name, weekday and period. Count > 0 below only tests that a match exists,
            ' so several matching absence rows still give one copy.
            Dim AbsentTeachersRemove = From AbsentTeacher In AbscentTeachers_
                                 Where ReturnBooleanEqual(AbsentTeacher.Item("FullName"), AnGinetaiMonhAllagh.Item("Απών")) AndAlso
                                       ReturnBooleanEqual(AbsentTeacher.Item("dayName"), dayName) AndAlso
                                       ReturnBooleanEqual(AbsentTeacher.Item("Period"), AnGinetaiMonhAllagh.Item("Περίοδος Νέα 1"))
                                 Select AbsentTeacher

            ' The copied row keeps its periods and teacher, and the label is written again as
            ' "Αλλαγή".
            If AbsentTeachersRemove.Count > 0 Then
                Dim newrowAllagh1 As DataRow = result1.NewRow
                newrowAllagh1("Απών") = AnGinetaiMonhAllagh.Item("Απών")
                newrowAllagh1("Τμήμα/Συνδιδασκαλία") = AnGinetaiMonhAllagh.Item("Τμήμα/Συνδιδασκαλία")
                newrowAllagh1("Αλλαγή 1") = "Αλλαγή"
                newrowAllagh1("Αντικαταστάτης 1") = AnGinetaiMonhAllagh.Item("Αντικαταστάτης 1")
                newrowAllagh1("Περίοδος Νέα 1") = AnGinetaiMonhAllagh.Item("Περίοδος Νέα 1")
                newrowAllagh1("Αντί 1") = "Αντί"
                newrowAllagh1("Περίοδος Παλιά 1") = AnGinetaiMonhAllagh.Item("Περίοδος Παλιά 1")
                result1.Rows.Add(newrowAllagh1)
            End If
        Next

        ' A plain projection of every dataTable2 row, filtered in the loop below in the same way
        ' as the one-swap rows.
        Dim AnaGinetaiMonhAllagh2 = From AnGinetaiAllhAllagh In dataTable2
                                    Select AnGinetaiAllhAllagh

        Dim result2 As New DataTable
        result2.Columns.Add("Απών", Type.GetType("System.String"))
        result2.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
        result2.Columns.Add("Αλλαγή 1", Type.GetType("System.String"))
        result2.Columns.Add("Αντικαταστάτης 1", Type.GetType("System.String"))
        result2.Columns.Add("Περίοδος Νέα 1", Type.GetType("System.Int32"))
        result2.Columns.Add("Αντί 1", Type.GetType("System.String"))
        result2.Columns.Add("Περίοδος Παλιά 1", Type.GetType("System.Int32"))
        result2.Columns.Add("Αλλαγή 2", Type.GetType("System.String"))
        result2.Columns.Add("Αντικαταστάτης 2", Type.GetType("System.String"))
        result2.Columns.Add("Περίοδος Νέα 2", Type.GetType("System.Int32"))
        result2.Columns.Add("Αντί 2", Type.GetType("System.String"))
        result2.Columns.Add("Περίοδος Παλιά 2", Type.GetType("System.Int32"))

        ' Only the first swap's new period is checked against the absence rows. The second swap's
        ' periods are copied as they are.
        For Each AnGinetaiAllhAllagh In AnaGinetaiMonhAllagh2
            Dim AbsentTeachersRemove = From AbsentTeacher In AbscentTeachers_
                                 Where ReturnBooleanEqual(AbsentTeacher.Item("FullName"), AnGinetaiAllhAllagh.Item("Απών")) AndAlso
                                       ReturnBooleanEqual(AbsentTeacher.Item("dayName"), dayName) AndAlso
                                       ReturnBooleanEqual(AbsentTeacher.Item("Period"), AnGinetaiAllhAllagh.Item("Περίοδος Νέα 1"))
                                 Select AbsentTeacher

            ' All five second-swap columns are copied, along with the first-swap columns and the
            ' "Αλλαγή 1"/"Αλλαγή 2" labels.
            If AbsentTeachersRemove.Count > 0 Then
                Dim newrowAllagh1 As DataRow = result2.NewRow
                newrowAllagh1("Απών") = AnGinetaiAllhAllagh.Item("Απών")
                newrowAllagh1("Τμήμα/Συνδιδασκαλία") = AnGinetaiAllhAllagh.Item("Τμήμα/Συνδιδασκαλία")
                newrowAllagh1("Αλλαγή 1") = "Αλλαγή 1"
                newrowAllagh1("Αντικαταστάτης 1") = AnGinetaiAllhAllagh.Item("Αντικαταστάτης 1")
                newrowAllagh1("Περίοδος Νέα 1") = AnGinetaiAllhAllagh.Item("Περίοδος Νέα 1")
                newrowAllagh1("Αντί 1") = "Αντί"
                newrowAllagh1("Περίοδος Παλιά 1") = AnGinetaiAllhAllagh.Item("Περίοδος Παλιά 1")
                newrowAllagh1("Αλλαγή 2") = "Αλλαγή 2"
                newrowAllagh1("Αντικαταστάτης 2") = AnGinetaiAllhAllagh.Item("Αντικαταστάτης 2")
                newrowAllagh1("Περίοδος Νέα 2") = AnGinetaiAllhAllagh.Item("Περίοδος Νέα 2")
                newrowAllagh1("Αντί 2") = "Αντί"
                newrowAllagh1("Περίοδος Παλιά 2") = AnGinetaiAllhAllagh.Item("Περίοδος Παλιά 2")
                result2.Rows.Add(newrowAllagh1)
            End If
        Next

        ' Merge keeps its default MissingSchemaAction.Add, so result1 gains the five second-swap
        ' columns, with DBNull in its one-swap rows. No primary key is set, so the two-swap rows
        ' are appended after them.
        result1.Merge(result2)

        ' One-swap rows come first, then two-swap chains, in the twelve columns of the
        ' early-return table.
        Return result1

    End Function

End Class
