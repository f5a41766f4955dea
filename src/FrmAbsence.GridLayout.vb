' Lays out and colours the per-period controls of the absence form. Each DataGridViewN, with its
' labelN, TextBoxN, TextBoxNN and LinkLabelNN, belongs to period N and is found by building its
' name and looking it up in Me.Controls. DataGridView_DataSourceChanged sizes columns whenever a
' grid gets new data, and ColourDataGridView paints each grid's background from the day's
' timetable and from TeacherName's substitutions on the picked date. SetControlsPositionAndSize,
' and a variant ending in 1 that moves only labelN and TextBoxN, stacks the grids so the sender's
' grid is tall and the rest short, then fits widths to the form.
' ShowPrevTaughtMaterial_LinkClicked calls it and then splits the expanded period's height between
' the two text boxes. All of this relies on NoOfPer matching the numbered controls that exist and
' on the period being the last character of a control's name.
Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DataSourceChanged, _
                                                                            DataGridView3.DataSourceChanged, _
                                                                            DataGridView4.DataSourceChanged, _
                                                                            DataGridView2.DataSourceChanged, _
                                                                            DataGridView8.DataSourceChanged, _
                                                                            DataGridView5.DataSourceChanged, _
                                                                            DataGridView6.DataSourceChanged, _
                                                                            DataGridView7.DataSourceChanged
        ' When any of the three extra columns is shown, widths are fixed per column header name
        ' and only the Επεξεργασία column stretches to take the rest. Otherwise the whole grid
        ' fills evenly. Headers that are not listed keep their default width.
        If (ShowExcusePermit Or ShowUniform Or ShowDisturb) Then 'formating columns
            For Each dgvc As DataGridViewColumn In sender.columns
                Select Case dgvc.Name
                    Case "AM"
                        dgvc.Width = 55
                        dgvc.MinimumWidth = 50
                    Case "Όνομα"
                        dgvc.Width = 160
                        dgvc.MinimumWidth = 155
                    Case "Επίθετο"
                        dgvc.Width = 160
                        dgvc.MinimumWidth = 155
                    Case "Τμήμα"
                        dgvc.Width = 70
                        dgvc.MinimumWidth = 65
                    Case "Καθυστέρηση"
                        dgvc.Width = 120
                        dgvc.MinimumWidth = 115
                    Case "Άδ. Εξ."
                        dgvc.Width = 70
                        dgvc.MinimumWidth = 65
                    Case "Στολή"
                        dgvc.Width = 70
                        dgvc.MinimumWidth = 65
                    Case "Ενόχληση"
                        dgvc.Width = 90
                        dgvc.MinimumWidth = 85
                    Case "Δραστ."
                        dgvc.Width = 70
                        dgvc.MinimumWidth = 65
                    Case "Επεξεργασία"
                        dgvc.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End Select
            Next
        Else
            sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If
    End Sub

    Private Sub ColourDataGridView()

        Dim dayName As String = GetDayNameByDate(DateTimePicker1.Value)

        ' Collects the periods that TimeTable_ holds for the weekday of the picked date, in period
        ' order. The loop below copies them into an Int32 column.
        Dim TimeTablePeriods = From TimeTable In TimeTable_
                        Where TimeTable.Field(Of String)("Day") = dayName
                        Order By TimeTable("Period")
                        Select TimeTable("Period")


        Dim dtTimeTable As DataTable

        dtTimeTable = New DataTable
        dtTimeTable.Columns.Add("Period", Type.GetType("System.Int32"))
        For Each row In TimeTablePeriods
            Dim dr As DataRow
            dr = dtTimeTable.NewRow
            dr("Period") = row
            dtTimeTable.Rows.Add(dr)
        Next

        ' Colours are applied in layers, and later ones overwrite earlier ones. Every grid starts
        ' orange, timetabled periods become light green, substituted periods become green, and a
        ' replaced period becomes orange-red. For example, with periods 2 and 5 timetabled, grids
        ' 2 and 5 turn light green and the others stay orange.
        For i As Integer = 1 To NoOfPer
            Dim DataGridView As DataGridView = Me.Controls("DataGridView" & i)
            DataGridView.BackgroundColor = Color.Orange
        Next

        For Each row As DataRow In dtTimeTable.Rows
            ' A period in the timetable greater than NoOfPer finds no control with that name.
            Me.Controls.Item("DataGridView" & row("Period")).BackgroundColor = Color.LightGreen
        Next

        ' Formatting with "yyyy/MM/dd" and converting back drops the time part. The date
        ' comparison below is therefore by day only. Substitutions stay hidden for dates after the
        ' server's today, unless Settings gives a later limit.
        Dim dteMaxDateToViewSubstitutes As Date = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")

        Dim Sql = "SELECT maxDateToViewSubstitutes FROM Settings"
        ' Only the first Settings row is read, and a missing row or a NULL value keeps the server
        ' date.
        Dim dtSQL As DataTable = RunSqlAccessR(Sql, -10, 0)
        If dtSQL.Rows.Count > 0 Then
            If Not (IsDBNull(dtSQL.Rows(0)("maxDateToViewSubstitutes"))) Then
                dteMaxDateToViewSubstitutes = CDate(CDate(dtSQL.Rows(0)("maxDateToViewSubstitutes")).ToString("yyyy/MM/dd"))
            End If
        End If

        If dteMaxDateToViewSubstitutes >= CDate(DateTimePicker1.Value.ToString("yyyy/MM/dd")) Then
            ' Matches rows whose whole FullName is TeacherName, or whose text up to " Αντί" is
            ' TeacherName. When " Αντί" is absent, CHARINDEX gives 0 and LEFT returns an empty
            ' string, so only the whole-name test can match. Single quotes in the name are doubled
            ' to keep the literal intact. The join also requires a TimeTable row for the same
            ' period and weekday.
            Dim sSql As String = "SELECT Substitutes.Period, TmSynd, FullName FROM [Substitutes] JOIN TimeTable on (TmSynd=SubToWho OR TeacherName=SubToWho) AND TimeTable.Period=Substitutes.Period WHERE " & _
                "(left(FullName,CHARINDEX(' Αντί',FullName))='" & Replace(TeacherName, "'", "''") & "' OR FullName='" & Replace(TeacherName, "'", "''") & "') AND dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Day='" & GetDayNameByDate(DateTimePicker1.Value) & "'"
            dtTimeTable = RunSqlAccessR(sSql, -10, 0)

            If dtTimeTable.Rows.Count > 0 Then
                For Each row As DataRow In dtTimeTable.Rows
                    Dim sPeriod As String = row("Period")
                    Dim sTeacher As String = row("FullName")

                    Me.Controls.Item("DataGridView" & row("Period")).BackgroundColor = Color.Green

                    ' A name such as "X Αντί ... 5" marks grid 5 orange-red. Only one trailing
                    ' digit is read, so names ending in a non-digit are skipped.
                    If sTeacher.Contains("Αντί") Then
                        If IsNumeric(Strings.Right(sTeacher, 1)) Then
                            Dim DataGridView As DataGridView = Me.Controls("DataGridView" & Strings.Right(sTeacher, 1))
                            DataGridView.BackgroundColor = Color.OrangeRed
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub SetControlsPositionAndSize1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) 'set position and size of textboxes for prev taught material

        ' The point is built as (mTop, mLeft), so the first control sits at X=40, Y=10. The grids
        ' start one cmdPrint height plus VS below that. Eight-period days use shorter heights so
        ' that all grids still fit.
        Dim mTop As Integer = 40
        Dim mLeft As Integer = 10
        Dim H1 As Integer = 200 'height of record
        If NoOfPer = 8 Then H1 = 180
        Dim H2 As Integer = 60 'height of record
        If NoOfPer = 8 Then H2 = 50
        Dim VS As Integer = 6 'vertical space between objects

        Dim IsNormal As Boolean = False

        ' The layout is skipped when the active control is a period text box that already has the
        ' expanded height H1. Clicks inside an already expanded period therefore do not rebuild
        ' the layout.
        For i As Integer = 1 To NoOfPer
            If Me.Controls("TextBox" & i) Is Me.ActiveControl Then
                IsNormal = True
                IsNormal = IsNormal And Me.Controls("TextBox" & i).Height = H1
            End If
        Next


        If Not IsNormal Then
            Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12)
            'menu buttons
            Dim pnt As New Point(mTop, mLeft)
            cmdPrint.Location = pnt
            'time table
            pnt = New Point(pnt.X, (pnt.Y + cmdPrint.Height + VS))
            ' The period is the last character of the sender's name, so this works only for
            ' single-digit periods.
            Dim ch As Integer = Strings.Right(sender.name, 1)
            For i As Integer = 1 To NoOfPer
                If i = ch Then
                    ' Grids above the chosen one are stacked at H2+VS steps, the chosen one gets
                    ' height H1, and those below are pushed down by one H1+VS slot instead of
                    ' H2+VS. For example, with H2=60, VS=6 and ch=3, grid 3 sits at base+132 and
                    ' grid 4 at base+2*66+206 = base+338, which is 132+200+6.
                    Me.Controls("DataGridView" & i).Location = New Point(pnt.X, pnt.Y + ((i - 1) * (H2 + VS)))
                    Me.Controls("DataGridView" & i).Height = H1
                ElseIf i > ch Then
                    Me.Controls("DataGridView" & i).Location = New Point(pnt.X, pnt.Y + ((i - 2) * (H2 + VS)) + (H1 + VS))
                    Me.Controls("DataGridView" & i).Height = H2
                Else
                    Me.Controls("DataGridView" & i).Location = New Point(pnt.X, pnt.Y + ((i - 1) * (H2 + VS)))
                    Me.Controls("DataGridView" & i).Height = H2
                End If
                Me.Controls("label" & i).Top = Me.Controls("DataGridView" & i).Top
                Me.Controls("TextBox" & i).Top = Me.Controls("DataGridView" & i).Top
                Me.Controls("TextBox" & i).Height = Me.Controls("DataGridView" & i).Height
            Next
        End If

    End Sub

    Private Sub SetControlsPositionAndSize(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) 'set position and size of textboxes for prev taught material

        Dim mTop As Integer = 40
        Dim mLeft As Integer = 10
        Dim H1 As Integer = 200 'height of record
        If NoOfPer = 8 Then H1 = 180
        Dim H2 As Integer = 60 'height of record
        If NoOfPer = 8 Then H2 = 50
        Dim VS As Integer = 6 'vertical space between objects

        Dim IsNormal As Boolean = False

        For i As Integer = 1 To NoOfPer
            ' The layout is skipped when the focused period's TextBoxN already has one of the two
            ' heights this file gives it. H1-35 is the collapsed height and H1/2-5 the split
            ' height. In VB, And binds tighter than Or, so each height test is paired with
            ' IsNormal.
            If Me.Controls("TextBox" & i) Is Me.ActiveControl Or Me.Controls("TextBox" & i & i) Is Me.ActiveControl Then
                IsNormal = True
                IsNormal = IsNormal And Me.Controls("TextBox" & i).Height = (H1 - 35) Or IsNormal And Me.Controls("TextBox" & i).Height = CInt(H1 / 2) - 5
            End If
        Next


        If Not IsNormal Then
            Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12)
            'menu buttons
            Dim pnt As New Point(mTop, mLeft)
            'time table
            pnt = New Point(pnt.X, (pnt.Y + cmdPrint.Height + VS))
            Dim ch As Integer = Strings.Right(sender.name, 1)
            For i As Integer = 1 To NoOfPer
                ' Locations are measured from the visible client area, so the current scroll
                ' offsets are subtracted. Without this, the stack would be placed relative to the
                ' scrolled view rather than the form's content origin.
                Dim HS = Me.HorizontalScroll.Value
                Dim VS1 = Me.VerticalScroll.Value

                If i = ch Then
                    Dim point1 As New Point(pnt.X - HS, (pnt.Y + ((i - 1) * (H2 + VS)) - VS1))
                    Me.Controls("DataGridView" & i).Location = point1
                    Me.Controls("DataGridView" & i).Height = H1
                ElseIf i > ch Then
                    Dim point1 As New Point(pnt.X - HS, (pnt.Y + ((i - 2) * (H2 + VS)) + (H1 + VS) - VS1))
                    Me.Controls("DataGridView" & i).Location = point1
                    Me.Controls("DataGridView" & i).Height = H2
                Else
                    Dim point1 As New Point(pnt.X - HS, (pnt.Y + ((i - 1) * (H2 + VS)) - VS1))
                    Me.Controls("DataGridView" & i).Location = point1
                    Me.Controls("DataGridView" & i).Height = H2
                End If
                Me.Controls("label" & i).Top = Me.Controls("DataGridView" & i).Top
                ' In the collapsed state, TextBoxNN is a 30-pixel strip at the grid's top with the
                ' link 8 pixels below. TextBoxN starts 35 below the top and fills the rest.
                ' ShowPrevTaughtMaterial_LinkClicked looks for "Εμφάνιση" in this caption to
                ' choose which layout to build.
                Me.Controls("TextBox" & i).Top = Me.Controls("DataGridView" & i).Top + 35
                Me.Controls("TextBox" & i & i).Top = Me.Controls("DataGridView" & i).Top
                Me.Controls("TextBox" & i & i).Height = 30
                Me.Controls("LinkLabel" & i & i).Top = Me.Controls("TextBox" & i & i).Top + 8
                Me.Controls("LinkLabel" & i & i).Text = "Εμφάνιση προηγούμενης ύλης"
                Me.Controls("TextBox" & i).Height = Me.Controls("DataGridView" & i).Height - 35
            Next
        End If


        ' FrmAbsence_ResizeEnd is detached while widths and positions change and reattached at the
        ' end. That keeps it from running partway through the adjustment.
        RemoveHandler Me.Resize, AddressOf FrmAbsence_ResizeEnd
        ' Both branches move TextBox1's right edge to exactly Width-60, and shift every period's
        ' boxes by the same amount. For example, with Left 700, Width 300 and form Width 950, the
        ' right edge of 1000 exceeds 890 by 110. The boxes then move 110 left, and every grid
        ' loses 110 of width.
        If ((Me.Controls("TextBox1").Left + Me.Controls("TextBox1").Width) > (Me.Width - 60)) Then
            Dim over As Integer = Me.Controls("TextBox1").Left + Me.Controls("TextBox1").Width - Me.Width + 60
            For i As Integer = 1 To NoOfPer
                Me.Controls("DataGridView" & i).Width -= over
                Me.Controls("TextBox" & i).Left -= over
                Me.Controls("TextBox" & i & i).Left -= over
                Me.Controls("LinkLabel" & i & i).Left -= over
            Next
            DateTimePicker1.Left -= over
            Label8Ylh.Left -= over
        End If

        If ((Me.Controls("TextBox1").Left + Me.Controls("TextBox1").Width) < (Me.Width - 60)) Then
            Dim over As Integer = 0 - Me.Controls("TextBox1").Left - Me.Controls("TextBox1").Width + Me.Width - 60
            For i As Integer = 1 To NoOfPer
                Me.Controls("DataGridView" & i).Width += over
                Me.Controls("TextBox" & i).Left += over
                Me.Controls("TextBox" & i & i).Left += over
                Me.Controls("LinkLabel" & i & i).Left += over
            Next
            DateTimePicker1.Left += over
            Label8Ylh.Left += over
        End If

        ' After the shift, the grids are narrowed if they would come within 10 pixels of TextBox1.
        If ((Me.Controls("DataGridView1").Left + Me.Controls("DataGridView1").Width) > (Me.Controls("TextBox1").Left - 10)) Then
            Dim over As Integer = (Me.Controls("DataGridView1").Left + Me.Controls("DataGridView1").Width) - Me.Controls("TextBox1").Left + 10
            For i As Integer = 1 To NoOfPer
                Me.Controls("DataGridView" & i).Width -= over
            Next
        End If

        ' The loops only reach NoOfPer, so the eighth-period controls are copied from the first
        ' ones. That keeps them aligned even when they were skipped.
        DataGridView8.Width = DataGridView1.Width
        TextBox8.Left = TextBox1.Left
        TextBox88.Left = TextBox11.Left
        LinkLabel88.Left = LinkLabel11.Left

        AddHandler Me.Resize, AddressOf FrmAbsence_ResizeEnd
    End Sub

    Private Sub ShowPrevTaughtMaterial_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Me.Cursor = Cursors.WaitCursor
        ' The period comes from the last character of the link's name; for example, LinkLabel33
        ' gives 3.
        Dim ch As Integer = Strings.Right(sender.name, 1)
        If Me.Controls("LinkLabel" & ch & ch).Text.Contains("Εμφάνιση") Then
            ' Focusing TextBoxN first makes it the active control that SetControlsPositionAndSize
            ' checks. If that call skips the layout, the explicit settings that follow still
            ' apply.
            Me.Controls("TextBox" & ch).Focus()
            SetControlsPositionAndSize(Me.Controls("Datagridview" & ch), Nothing)
            ' Splits the expanded grid's height in two. With H1=200, TextBoxNN gets the top 100
            ' pixels and TextBoxN starts 105 down with height 95. That 95 is the H1/2-5 the layout
            ' check recognises.
            Me.Controls("TextBox" & ch).Top = Me.Controls("DataGridView" & ch).Top + CInt(Me.Controls("DataGridView" & ch).Height / 2) + 5
            Me.Controls("TextBox" & ch & ch).Height = (Me.Controls("DataGridView" & ch).Height / 2)
            Me.Controls("LinkLabel" & ch & ch).Top = Me.Controls("TextBox" & ch & ch).Top + Me.Controls("TextBox" & ch & ch).Height - 27
            Me.Controls("LinkLabel" & ch & ch).Text = "Απόκρυψη προηγούμενης ύλης"
            Me.Controls("TextBox" & ch).Height = CInt(Me.Controls("DataGridView" & ch).Height / 2) - 5
        Else
            Me.Controls("TextBox" & ch).Focus()
            SetControlsPositionAndSize(Me.Controls("Datagridview" & ch), Nothing)
            ' Restores the collapsed arrangement that SetControlsPositionAndSize builds. It is
            ' repeated here because that call may skip the layout when the heights already match.
            Me.Controls("TextBox" & ch).Top = Me.Controls("DataGridView" & ch).Top + 35
            Me.Controls("TextBox" & ch & ch).Top = Me.Controls("DataGridView" & ch).Top
            Me.Controls("TextBox" & ch & ch).Height = 30
            Me.Controls("LinkLabel" & ch & ch).Top = Me.Controls("TextBox" & ch & ch).Top + 8
            Me.Controls("LinkLabel" & ch & ch).Text = "Εμφάνιση προηγούμενης ύλης"
            Me.Controls("TextBox" & ch).Height = (Me.Controls("DataGridView" & ch).Height - 35)
        End If
        Me.Cursor = Cursors.Default
    End Sub

End Class
