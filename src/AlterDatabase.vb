' Brings a database up to date. UpdateSchema splits a SQL script into batches at GO lines and runs
' each through RunSqlAccessR, then calls CreateMenuForWeb, which relies on the menu tables the
' script creates. CreateMenuForWeb first assembles every menu entry in an in-memory DataTable, and
' each row carries an Int32 array of the user privileges that may see it. It then empties both
' menu tables, reseeds their identity columns and inserts the items in table order. Each item's
' mapping rows use the value left in LastInsertMenuItemsID by that item's insert call, so an
' item's insert must come before its mappings.
Partial Module AlterDatabase

    ''' <summary>
    ''' Brings the connected database to the program's schema: runs Database\Schema.sql from the
    ''' program's folder one batch at a time (batches end at a GO line; each table and the Settings
    ''' row are created only where missing), then rebuilds the web menu.
    ''' </summary>
    Public Sub UpdateSchema()
        Dim SchemaFile As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "Database", "Schema.sql")
        Dim sql As String = ""
        For Each line As String In IO.File.ReadAllLines(SchemaFile)
            ' Only a line holding GO alone, in any case and with surrounding spaces, ends a batch.
            ' A line such as "GO 2", or GO followed by a comment, stays inside the batch text.
            If line.Trim.ToUpper = "GO" Then
                ' Empty batches, such as those between two GO lines in a row, are skipped rather
                ' than sent to the database.
                If sql.Trim <> "" Then RunSqlAccessR(sql, -10, 0)
                sql = ""
            Else
                ' Lines are rejoined with a line feed so the batch keeps its line breaks; without
                ' them a "--" comment in the script would swallow the rest of the batch.
                sql &= line & vbLf
            End If
        Next
        ' Runs whatever follows the last GO, so the script need not end with one.
        If sql.Trim <> "" Then RunSqlAccessR(sql, -10, 0)

        ' Runs after the script so the menu tables exist before they are cleared and refilled.
        CreateMenuForWeb()
    End Sub

    Private Sub CreateMenuForWeb()
        Dim DT As New DataTable
        DT.Columns.Add("ParentMenuID", System.Type.GetType("System.Int32"))
        DT.Columns.Add("MenuTitle", System.Type.GetType("System.String"))
        DT.Columns.Add("DisplayOrder", System.Type.GetType("System.Int32"))
        DT.Columns.Add("MenuAction", System.Type.GetType("System.String"))
        ' Each row stores a whole Int32 array in this column. The insert loop at the end
        ' enumerates it to write one mapping row per privilege.
        DT.Columns.Add("PrivilegesMappings", System.Type.GetType("System.Int32[]"))
        Dim newRow As DataRow
        Dim DisplayOrder As Int32
        Dim PrivilegesMappings As Int32()
        ' Student items are numbered by incrementing before each row, so the seven of them take
        ' display orders 501 through 507 and sort after the teacher items.
        DisplayOrder = 500

        'student
        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Επερχόμενα Διαγωνίσματα"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Student/Tests"
        ' Student items map to privilege 6 only.
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Αποτελέσματα Διαγωνισμάτων"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Student/TestGrades"
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Ωρολόγιο Μαθητή"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Student/StudentWeeklyProgram"
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Απουσίες Εβδομάδας"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Student/StudentAbsence"
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Επιλογή Ομίλου"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Student/SelectClub"
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Καταγγελίες"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/StudentOffences/index"
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Πρόγραμμα Εξετάσεων"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Student/Exams"
        PrivilegesMappings = New Int32() {6}
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        'teachers
        DisplayOrder = 0
        ' Teacher numbering restarts at zero and is incremented first, which gives the four
        ' teacher items display orders 1 through 4.
        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Ωρολόγιο Καθηγητή"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Home/TeacherProgramPartial"
        ' VB array bounds are upper bounds, so New Int32(5) {} holds six slots. The loop fills
        ' them with privileges 0 through 5 and leaves privilege 6 out.
        PrivilegesMappings = New Int32(5) {}
        For i = 0 To 5
            PrivilegesMappings(i) = i
        Next
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Διδαχθείσα Ύλη"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Teachers/Ylh"
        PrivilegesMappings = New Int32(5) {}
        For i = 0 To 5
            PrivilegesMappings(i) = i
        Next
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Πρόγραμμα Επιτηρήσεων"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Teachers/Exams"
        PrivilegesMappings = New Int32(5) {}
        For i = 0 To 5
            PrivilegesMappings(i) = i
        Next
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        DisplayOrder = DisplayOrder + 1
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Απουσίες"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Teachers/Absence"
        PrivilegesMappings = New Int32(5) {}
        For i = 0 To 5
            PrivilegesMappings(i) = i
        Next
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)

        'sign-out
        DisplayOrder = 999
        ' Sign-out takes the fixed order 999 so it sorts last. It maps to privileges 0 through 6,
        ' seven entries, so every privilege used above sees it.
        newRow = DT.NewRow()
        newRow("ParentMenuID") = 0
        newRow("MenuTitle") = "Έξοδος"
        newRow("DisplayOrder") = DisplayOrder
        newRow("MenuAction") = "/Account/SignOut"
        PrivilegesMappings = New Int32(6) {}
        For i = 0 To 6
            PrivilegesMappings(i) = i
        Next
        newRow("PrivilegesMappings") = PrivilegesMappings
        DT.Rows.Add(newRow)


        Dim sql As String

        ' Both tables are emptied so each run rebuilds the menu from scratch. The CHECKIDENT
        ' reseeds restart identity numbering, so IDs do not keep growing from run to run.
        sql = "DELETE FROM tblStudentUsers_MenuItems"
        RunSqlAccessR(sql, -10, 0)
        sql = "DBCC CHECKIDENT(tblStudentUsers_MenuItems, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)
        sql = "DELETE FROM tblStudentUsers_MenuItems_PrivilegesMappings"
        RunSqlAccessR(sql, -10, 0)
        sql = "DBCC CHECKIDENT(tblStudentUsers_MenuItems_PrivilegesMappings, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)

        ' Passed to RunSqlAccessR with each item insert. Its value after that call is written as
        ' MenuItemsID for that item's mappings, and nothing resets it between rows.
        Dim LastInsertMenuItemsID As Int32

        For Each row As DataRow In DT.Rows
            ' Builds the insert by concatenation. Title and action are quoted as string literals,
            ' and the numeric fields go in unquoted.
            sql = "INSERT INTO tblStudentUsers_MenuItems (ParentMenuID, MenuTitle, DisplayOrder, MenuAction) VALUES (" & row("ParentMenuID") & ", '" & row("MenuTitle") & "', " & row("DisplayOrder") & ", '" & row("MenuAction") & "'" & ")"
            RunSqlAccessR(sql, LastInsertMenuItemsID, 0)
            ' Enumerates the array stored in the row through late binding. With the rows above,
            ' this writes 7 × 1 + 4 × 6 + 7 = 38 mapping rows for 12 menu items.
            For Each r As Int32 In row("PrivilegesMappings")
                sql = "INSERT INTO tblStudentUsers_MenuItems_PrivilegesMappings (UserPrivilege, MenuItemsID) VALUES (" & r & ", " & LastInsertMenuItemsID & ")"
                RunSqlAccessR(sql, -10, 0)
            Next
        Next

    End Sub

End Module
