' Computes one student's absence figures and returns them as a list of nine integers in fixed
' positions. It merges the student's absences into the shared Absence_ table and loads all late
' arrivals into a local table, each row carrying its period's justification, then counts them in
' memory with LINQ filters for subject, date range, period and justification. Position 0 holds
' absences plus late arrivals that do not share a period with an absence, and position 1 a
' first-term count. Position 2 is seven times the distinct absence dates, position 3 that figure
' minus periods outside the student's choices and classes, and positions 4 to 8 are per-category
' counts of justification rows read from the database. The list carries no labels, so its meaning
' rests on that order.
Imports System.Data.OleDb
Partial Module MyModule

    ''' <summary>
    ''' Subject left as Nothing means every subject. A Date left as Nothing equals the midnight
    ''' literal compared below, so an omitted FromDate or ToDate turns its bound off.
    ''' </summary>
    Public Function CalculateAbsenceTotals(ByVal StudentID As Integer, Optional ByVal Subject As String = Nothing, Optional ByVal FromDate As Date = Nothing, Optional ByVal ToDate As Date = Nothing) As List(Of Integer)

        'Τα Εξαρτώμενα από το μάθημα στοιχεία που υπολογίζονται είναι:
        '1. Πλήθος Απουσιών: Όλο το έτος (1ο Τετράμηνο, 2ο Τετράμηνο ανάλογα με το αν συμμετέχει ο μαθητής), ανά μάθημα (αν υπάρχει μάθημα)
        '2. Πλήθος Φύλλων απουσιών: Στο σύνολο του έτους Ανά μάθημα (αν υπάρχει μάθημα)
        '3. Δικαιολογήσεις: Ανά Κατηγορία Όλο το έτος
        'Επιτρέπονται επιπλέον χρονικοί περιορισμοί πέραν του μήνα ή του ημερολογιακού έτους
        Dim FromDateSpecified As Boolean = FromDate <> #12:00:00 AM#
        Dim ToDateSpecified As Boolean = ToDate <> #12:00:00 AM#

        ' Assigning to the function name builds the result in place; each Add below appends the
        ' next position.
        CalculateAbsenceTotals = New List(Of Integer)

        Dim count1 As Integer
        Dim count2 As Integer
        Dim count3 As Integer
        Dim strSQL As String
        Dim aTable As DataTable

        'Βρες το πλήθος των απουσιών και αποθήκευσέ το
        Dim aLimit As Integer = 0
        strSQL = "SELECT Delay2Count FROM Settings"
        aTable = RunSqlAccessR(strSQL, -10, 0)
        If Not IsDBNull(aTable.Rows(0)("Delay2Count")) Then
            If aTable.Rows(0)("Delay2Count") <> 0 Then
                aLimit = aTable.Rows(0)("Delay2Count")
            End If
        End If

        ' The justification of each period is kept in tblJustifyAbsence (frmAbsenceJustify); a period
        ' without one reads as empty.
        strSQL = "SELECT Absence_Delay.*, ISNULL(tblJustifyAbsence.AbJustification, '') AS AbJustification FROM Absence_Delay LEFT JOIN tblJustifyAbsence ON tblJustifyAbsence.StudentID=Absence_Delay.StudentID AND tblJustifyAbsence.Period=Absence_Delay.Period AND tblJustifyAbsence.AbDate=Absence_Delay.AbDate;"
        ' There is no WHERE clause, so every student's late arrivals load here; the queries below
        ' keep only this student's rows.
        Dim aDelayTable As DataTable = RunSqlAccessR(strSQL, -10, 0)

        strSQL = "SELECT Absence.*, ISNULL(tblJustifyAbsence.AbJustification, '') AS AbJustification FROM Absence LEFT JOIN tblJustifyAbsence ON tblJustifyAbsence.StudentID=Absence.StudentID AND tblJustifyAbsence.Period=Absence.Period AND tblJustifyAbsence.AbDate=Absence.AbDate WHERE Absence.StudentID=" & StudentID

        ' With AbsenceID as the key, Merge updates rows already in the shared table instead of
        ' adding them again on repeated calls. The merge also brings in the AbJustification column
        ' that the filters below read.
        Absence_.PrimaryKey = {Absence_.Columns("AbsenceID")}
        Absence_.Merge(RunSqlAccessR(strSQL, -10, 0))

        ' The term of entry is read from Students: Students_ holds only the columns CopyTableStudents_ loads.
        aTable = RunSqlAccessR("SELECT WritingEntry FROM Students WHERE StudentID=" & StudentID, -10, 0)
        ' A student without a row gets an empty string, so neither the first-term nor the
        ' second-term condition below holds.
        Dim WritingEntry As String = If(aTable.Rows.Count > 0, aTable.Rows(0)("WritingEntry").ToString, "")

        ' Grouping by AbsenceID and counting the groups counts each absence once, even if the join
        ' with Students_ matches several rows. The join also drops absences whose student is
        ' missing from Students_. For a student entered in the second term, only dates in ToDate's
        ' year count.
        count1 = (From Absence In Absence_
                  Join Students In Students_
                  On Absence("StudentID") Equals Students("StudentID")
                  Where Absence("StudentID") = StudentID _
                    AndAlso If(Subject IsNot Nothing, Absence("Subject") = Subject, 1 = 1) _
                    AndAlso If(FromDateSpecified, Absence("AbDate") >= FromDate, 1 = 1) _
                    AndAlso If(ToDateSpecified, Absence("AbDate") <= ToDate, 1 = 1) _
                    AndAlso Absence("Period") <> 0 _
                    AndAlso Absence("AbJustification") <> "Απόβαση" _
                    AndAlso Absence("AbJustification") <> "Αποβολή" _
                    AndAlso Absence("AbJustification") <> "Δικαιολογημένη Ιατρού" _
                    AndAlso Absence("AbJustification") <> "Δικαιολογημένη Γονέα/Κηδεμόνα" _
                    AndAlso If(WritingEntry = "2ο Τετράμηνο", Absence.Field(Of Date)("AbDate").Year = Year(ToDate), 1 = 1)
                  Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                  Select Group.Count()).Count

        ' Applies the same filters to late arrivals, counting each Absence_DelayID once.
        count2 = (From Absence_Delay In aDelayTable
                      Join Students In Students_
                      On Absence_Delay("StudentID") Equals Students("StudentID")
                      Where Absence_Delay("StudentID") = StudentID _
                      AndAlso If(Subject IsNot Nothing, Absence_Delay("Subject") = Subject, 1 = 1) _
                    AndAlso If(FromDateSpecified, Absence_Delay("AbDate") >= FromDate, 1 = 1) _
                    AndAlso If(ToDateSpecified, Absence_Delay("AbDate") <= ToDate, 1 = 1) _
                    AndAlso Absence_Delay("Period") <> 0 _
                    AndAlso Absence_Delay("AbJustification") <> "Απόβαση" _
                    AndAlso Absence_Delay("AbJustification") <> "Αποβολή" _
                    AndAlso Absence_Delay("AbJustification") <> "Δικαιολογημένη Ιατρού" _
                    AndAlso Absence_Delay("AbJustification") <> "Δικαιολογημένη Γονέα/Κηδεμόνα" _
                    AndAlso If(WritingEntry = "2ο Τετράμηνο", Absence_Delay.Field(Of Date)("AbDate").Year = Year(ToDate), 1 = 1)
                  Group By Absence_DelayID = Absence_Delay("Absence_DelayID") Into Group, Count()
                  Select Group.Count()).Count

        ' These are late arrivals on the same student, date and period as an absence, each counted
        ' above (the same filters). Subtracting them keeps such a period from counting twice.
        count3 = (From Absence_Delay In aDelayTable
                      Join Absence In Absence_
                      On Absence_Delay("AbDate") Equals Absence("AbDate") _
                               And Absence_Delay("Period") Equals Absence("Period") _
                               And Absence_Delay("StudentID") Equals Absence("StudentID")
                      Where Absence_Delay("StudentID") = StudentID _
                     AndAlso If(Subject IsNot Nothing, Absence_Delay("Subject") = Subject, 1 = 1) _
                    AndAlso If(FromDateSpecified, Absence_Delay("AbDate") >= FromDate, 1 = 1) _
                    AndAlso If(ToDateSpecified, Absence_Delay("AbDate") <= ToDate, 1 = 1) _
                    AndAlso Absence_Delay("Period") <> 0 _
                    AndAlso Absence_Delay("AbJustification") <> "Απόβαση" _
                    AndAlso Absence_Delay("AbJustification") <> "Αποβολή" _
                    AndAlso Absence_Delay("AbJustification") <> "Δικαιολογημένη Ιατρού" _
                    AndAlso Absence_Delay("AbJustification") <> "Δικαιολογημένη Γονέα/Κηδεμόνα" _
                    AndAlso If(WritingEntry = "2ο Τετράμηνο", Absence_Delay.Field(Of Date)("AbDate").Year = Year(ToDate), 1 = 1)
                     Group By Absence_DelayID = Absence_Delay("Absence_DelayID") Into Group, Count()
                     Select Group.Count()).Count

        ' Example: 10 absences, 4 late arrivals, 1 of which shares a period with an absence, give
        ' 10 + (4 - 1) = 13 at position 0.
        count1 = (count1) + (count2 - count3)
        CalculateAbsenceTotals.Add(count1)

        'Βρες το πλήθος των αχαρακτήριστων απουσιών
        count1 = (From Absence In Absence_
                  Join Students In Students_
                  On Absence("StudentID") Equals Students("StudentID")
                  Where Absence("StudentID") = StudentID _
                  AndAlso If(Subject IsNot Nothing, Absence("Subject") = Subject, 1 = 1) _
                    AndAlso If(FromDateSpecified, Absence("AbDate") >= FromDate, 1 = 1) _
                    AndAlso If(ToDateSpecified, Absence("AbDate") <= ToDate, 1 = 1) _
                    AndAlso Absence("Period") <> 0 _
                    AndAlso WritingEntry = "1ο Τετράμηνο" _
                    AndAlso Absence("AbJustification") <> "Αχαρακτήριστη" _
                    AndAlso Absence("AbJustification") <> "Απόβαση" _
                    AndAlso Absence("AbJustification") <> "Αποβολή" _
                    AndAlso Absence("AbJustification") <> "Δικαιολογημένη Ιατρού" _
                    AndAlso Absence("AbJustification") <> "Δικαιολογημένη Γονέα/Κηδεμόνα"
                  Group By AbsenceID = Absence("AbsenceID") Into Group, Count()
                  Select Group.Count()).Count

        CalculateAbsenceTotals.Add(count1)

        'Βρες το πλήθος του φύλλων των απουσιών και αποθήκευσέ το
        count1 = (From Absence In Absence_
                  Where Absence("StudentID") = StudentID _
                   AndAlso If(Subject IsNot Nothing, Absence("Subject") = Subject, 1 = 1) _
                    AndAlso If(FromDateSpecified, Absence("AbDate") >= FromDate, 1 = 1) _
                    AndAlso If(ToDateSpecified, Absence("AbDate") <= ToDate, 1 = 1) _
                    AndAlso Absence("Period") <> 0
                  Group By AbDate = Absence("AbDate") Into Group, Count()
                  Select Group.Count()).Count

        ' Example: absences on 3 distinct dates store 7 * 3 = 21 at position 2.
        CalculateAbsenceTotals.Add(7 * count1)

        Dim aChoices As List(Of Object)
        ' These are the student's choices; absences in these subjects are not subtracted below.
        aChoices = (From StudentChoices In StudentChoices_
                    Where StudentChoices("StudentID") = StudentID
                    Select StudentChoices("Choice")).ToList

        Dim aClasses As List(Of Object)
        ' These are the student's class values; absences whose TmSynd matches one are not
        ' subtracted below.
        aClasses = (From Students In Students_
                    Where Students("StudentID") = StudentID
                    Select Students("Class")).ToList

        ' Counts distinct (Period, AbDate) pairs whose subject is outside the student's choices
        ' and whose TmSynd is outside the student's classes. Unlike the counts above, this one
        ' ignores the Subject argument.
        count1 = (From Absence In Absence_
                  Where Absence("StudentID") = StudentID _
                    AndAlso If(FromDateSpecified, Absence("AbDate") >= FromDate, 1 = 1) _
                    AndAlso If(ToDateSpecified, Absence("AbDate") <= ToDate, 1 = 1) _
                    AndAlso Absence("Period") <> 0 _
                    AndAlso Not aChoices.Contains(Absence("Subject")) _
                    AndAlso Not aClasses.Contains(Absence("TmSynd"))
                  Group By Period = Absence("Period"), AbDate = Absence("AbDate") Into Group, Count()
                  Select Group.Count()).Count

        ' Reads position 2 back, so it must follow that Add. Example: 21 with 4 such pairs stores
        ' 17 at position 3.
        CalculateAbsenceTotals.Add(CalculateAbsenceTotals.Item(2) - count1)

        'Βρες το πλήθος των απουσιών που έχουν δικαιολογηθεί και αποθήκευσέ το
        Dim aSQL As String
        ' The inner join keeps only justifications that match an absence by student, period and
        ' date. The date bounds apply to Absence.AbDate as yyyy/MM/dd text literals, and no
        ' subject filter applies here.
        aSQL = "SELECT tblJustifyAbsence.JustifyAbsenceID, tblJustifyAbsence.StudentID, tblJustifyAbsence.Period, " &
               "tblJustifyAbsence.AbDate, tblJustifyAbsence.AbJustification " &
               "FROM tblJustifyAbsence JOIN Absence " &
               "ON Absence.StudentID=tblJustifyAbsence.StudentID " &
               "AND Absence.Period=tblJustifyAbsence.period " &
               "AND Absence.AbDate=tblJustifyAbsence.AbDate " &
               "WHERE tblJustifyAbsence.StudentID= " & StudentID & " AND " &
               If(FromDateSpecified, "Absence.AbDate >= '" & FromDate.ToString("yyyy/MM/dd") & "'", "1=1") & " And " & If(ToDateSpecified, "Absence.AbDate <= '" & ToDate.ToString("yyyy/MM/dd") & "'", "1=1")

        ' The earlier aTable is reused; from here on it holds only this student's justification
        ' rows.
        aTable = RunSqlAccessR(aSQL, -10, 0)
        Dim result As DataRow()

        'Αχαρακτήριστες απουσίες
        result = aTable.Select("AbJustification='Αχαρακτήριστη'")
        ' DataTable.Select filters rows in memory by exact text match, so each of the next five
        ' counts is the number of rows with that one justification value.
        CalculateAbsenceTotals.Add(result.Count)

        'Αδικαιολόγητες
        result = aTable.Select("AbJustification='Αδικαιολόγητη'")
        ' Stored at position 5.
        CalculateAbsenceTotals.Add(result.Count)

        'Αποβολές

        result = aTable.Select("AbJustification='Αποβολή'")
        ' Stored at position 6.
        CalculateAbsenceTotals.Add(result.Count)

        'Δικαιολογημένες Ιατρού

        result = aTable.Select("AbJustification='Δικαιολογημένη Ιατρού'")
        ' Stored at position 7.
        CalculateAbsenceTotals.Add(result.Count)

        'Δικαιολογημένες Γονέα/Κηδεμόνα

        result = aTable.Select("AbJustification='Δικαιολογημένη Γονέα/Κηδεμόνα'")
        ' Stored at position 8, the last entry of the list.
        CalculateAbsenceTotals.Add(result.Count)

    End Function

End Module
