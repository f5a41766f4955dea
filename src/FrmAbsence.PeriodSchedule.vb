Imports System.DirectoryServices
Imports System.Management
Imports System.Math
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Data.Common
Imports System.Net.Mail



Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    'Αποφασίζει ποιό ωράριο να δείξει 
    Private Sub DecideOrario()
        Dim strSQL As String = "EXEC DecideOrario"
        Dim dt As DataTable
        Dim orario1(,) As String
        Dim orario2(,) As String
        Dim schedule() As String
        Dim schedule12() As String
        Dim actualhour As Integer = -10

        dt = RunSqlAccessR(strSQL, actualhour, 0)


        'Θέσε το σωστό ωράριο
        ReDim orario1(6, 1)
        Dim counter As Integer = 0
        ' per7 must hold exactly seven "start-end" entries split by ';'. More entries overflow
        ' orario1, fewer leave empty rows, and an entry without '-' fails at index 1.
        schedule = Split(dt.Rows(0)("per7"), ";")
        For Each subject As String In schedule
            schedule12 = Split(subject, "-")
            orario1(counter, 0) = schedule12(0)
            orario1(counter, 1) = schedule12(1)
            counter += 1
        Next

        ReDim orario2(7, 1)
        counter = 0
        schedule = Split(dt.Rows(0)("per8"), ";")
        For Each subject As String In schedule
            schedule12 = Split(subject, "-")
            orario2(counter, 0) = schedule12(0)
            orario2(counter, 1) = schedule12(1)
            counter += 1
        Next

        'Έλεγχος ποιά μέρα είναι η ημέρα που επιλέχτηκε
        Dim days() = Split(dt.Rows(0)("days8"), ";")

        ' A day matches only if its days8 text is exactly equal to what GetDayNameByDate returns.
        If days.Contains(GetDayNameByDate(DateTimePicker1.Value)) Then ' Αν περιέχει την επιλεγμένη μέρα από τον χρήστη
            orario = orario2 ' Τότε βάλε στο ωράριο την επιλογή 8 ωρών
        Else
            orario = orario1 'Ειδαλλοιώς αυτή των 7
        End If

        ' Length counts every cell of the two-column array, so halving it gives the number of
        ' periods: 8 rows × 2 = 16 → 8, 7 rows × 2 = 14 → 7.
        NoOfPer = Int(orario.Length / 2)


    End Sub
End Class
