Partial Class FrmExams
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbOMPs As System.Windows.Forms.ComboBox
    Friend WithEvents dgvSubjects As System.Windows.Forms.DataGridView
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents lblTotStudents As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteAll As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents dgvExamSubjects As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents dgvExamTimeTable As System.Windows.Forms.DataGridView
    Friend WithEvents dtExamDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cbTaxi As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSaveExamTimeTable As System.Windows.Forms.Button
    Friend WithEvents cmdTimeTable_DeleteAll As System.Windows.Forms.Button
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents dgvTimeTableTotals As System.Windows.Forms.DataGridView
    Friend WithEvents dgvRooms As System.Windows.Forms.DataGridView
    Friend WithEvents dgvStudentsPerRoom As System.Windows.Forms.DataGridView
    Friend WithEvents dgvExamDates As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents dgvSubjectProperties As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdSaveProperties As System.Windows.Forms.Button
    Friend WithEvents dgvStudentsPerRoomContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents dgvStudentParameters As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSaveStudentParameters As System.Windows.Forms.Button
    Friend WithEvents cmdSaveRooms As System.Windows.Forms.Button
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents dgvRoomsPerDateTime As System.Windows.Forms.DataGridView
    Friend WithEvents dgvRoomsForExams As System.Windows.Forms.DataGridView
    Friend WithEvents cmdDeleteRoomAll As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteRooms As System.Windows.Forms.Button
    Friend WithEvents dgvTotals As System.Windows.Forms.DataGridView
End Class
