' Declares the exams form's form-level fields, none initialized here, so each stays Nothing until
' assigned.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim dtExamTimeTable As DataTable


    Dim OfficialExamsSubjects As DataTable

    Dim listofdiefkolynseistoprint As List(Of String)

    Dim dgvAbsenceStudentsPerDate_DataSource As DataTable
    ''' <summary>
    ''' Each key holds at most one value: Add with an existing key throws, while assigning through
    ''' the indexer overwrites it.
    ''' </summary>
    Dim ExamRoomChanges As Dictionary(Of String, String)
    Dim old_room As String

End Class
