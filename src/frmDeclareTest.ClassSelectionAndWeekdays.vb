' Refreshes a class's students and candidate dates when a class is selected, and saves the test
' when a date is double-clicked; the helpers use Sunday = 1 weekday numbers.
Imports System.Data.SqlClient

Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub dgvClassesITeach_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvClassesITeach.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        ' Students and dates refresh only when there is a current row, but test types reload
        ' either way.
        If Not IsNothing(sender.currentrow) Then
            ShowStudentsForSelectedClass()
            ShowPossibleDates()
        End If
        loadcbTestType()
        Me.Cursor = Cursors.Default

    End Sub
    Public Function NextNDay(ByVal pDay As Date, ByVal wday As Integer) As DateTime
        ' The result is strictly after pDay: Wednesday (4) with wday 2 gives -4+2+7 = 5 days, the
        ' next Monday; the same weekday gives 7.
        Return pDay.AddDays(-Weekday(pDay, FirstDayOfWeek.Sunday) + wday +
            IIf(Weekday(pDay, FirstDayOfWeek.Sunday) >= wday, 7, 0))
    End Function
    Public Function WeekDayNumber(ByVal weekName As String) As Integer
        Dim currentCulture As System.Globalization.CultureInfo
        Dim weekDayNames() As String

        ' Get the day name of every week day
        currentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("EL-GR")
        weekDayNames = currentCulture.DateTimeFormat.DayNames()

        ' Create a dictionary to get the mapping between the name and it index
        ' and find the relevant number.
        Dim days As New Dictionary(Of String, Integer)
        Dim i As Integer

        For i = 1 To 7
            days.Add(weekDayNames(i - 1), i) ' At sunday = 1
        Next

        ' A name that isn't an exact Greek day name throws KeyNotFoundException.
        Return days.Item(weekName)
    End Function
    Private Sub dgvAllOrAvailableDates_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAllOrAvailableDates.CellDoubleClick
        SaveTest()


    End Sub



End Class
