' Reads lap statistics from a read-only SQLite file next to the executable and shows them on a
' paged board of 20 label rows. OpenDB must succeed first, because GetResult and FillClassTable
' both query the shared Connection. GetResult fills ResultTable with one aggregated row per
' transponder number, and the class queries fill ClassTable or ClassAllTable. UpdateBoard then
' shows ResultTable one page at a time through WriteBoard and moves CurDispRow forward on every
' call. SortOrder, TodayDataOnly and the My.Settings values set the SQL ordering, the date filter
' and the extra column shown on the board.
Imports System.Data.SQLite
Imports System.IO

Partial Public Class FormMain

    ''' <summary>
    ''' Opens Connection on the database file in the application folder, or exits the application if
    ''' that fails; CloseDB is its counterpart.
    ''' </summary>
    Public Sub OpenDB()
        ' The path is built from the executable's folder, not the working directory, so the
        ' database is found however the program was started.
        Dim dbFile As String = Path.Combine(My.Application.Info.DirectoryPath, "lap2.db")
        ' The check must come first because the connection string sets New=False, so the file is
        ' not created when it is missing.
        If Not File.Exists(dbFile) Then
            MsgBox("sytenix's Practiceと同じフォルダで起動してください")
            ' Application.Exit only asks the message loop to close and then returns, so Exit Sub
            ' is needed to stop Connection.Open from running against a missing file.
            Application.Exit()
            Exit Sub
        End If
        Try
            ' Read Only=True keeps this board from writing to data that another program owns, and
            ' Busy Timeout=3000 lets queries wait up to 3 seconds for a lock held by that writer
            ' before they fail.
            Connection.ConnectionString = "Version=3;New=False;Compress=True;Pooling=True;Busy Timeout=3000;Read Only=True;" & "Password=YOUR_DB_PASSWORD;Data Source=" & dbFile & ";"
            Connection.Open()
        Catch ex As Exception
            ' The error is logged before the message box, because the message box blocks until the
            ' user dismisses it.
            PostExceptionLog("OpenDB", ex.Message)
            MsgBox("計測データを開けませんでした。" & vbCrLf & ex.Message)
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the shared connection if it is open or broken; any error is only logged, so shutdown
    ''' goes on.
    ''' </summary>
    Public Sub CloseDB()
        Try
            ' The state check lets this be called more than once, or after OpenDB failed, without
            ' closing twice.
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
        Catch ex As Exception
            PostExceptionLog("CloseDB", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ResultTable with one row per transponder, optionally limited to one class and to
    ''' today's sessions, ordered by SortOrder; an empty pClassName means all classes.
    ''' </summary>
    Private Sub GetResult(pClassName As String)
        Dim sortExp As String = ""
        Dim todayCond As String
        ' todayCond adds an @since placeholder whose value is bound further down only under the
        ' same TodayDataOnly test, so the SQL text and its parameters always match.
        If TodayDataOnly = True Then
            todayCond = "and session_h.session_start_time > @since "
        Else
            todayCond = ""
        End If

        ' The ORDER BY uses the column aliases from the select list, so it sorts on the converted
        ' seconds values rather than the raw columns.
        Select Case SortOrder
            Case "best_lap"
                sortExp = "BestLap" 'use alias to sort
            Case "ave_lap"
                sortExp = "AveLap" 'use alias to sort
            Case "cont3"
                sortExp = "ContBest"
            ' Sorting by speed uses BestLap ascending: speed is track length divided by best lap,
            ' so the shortest lap is also the fastest and ascending order on BestLap puts it
            ' first.
            Case "speed"
                sortExp = "BestLap" 'use alias to sort
            Case "name"
                ' Name order sorts by driver, then by transponder number as a tiebreak; WriteBoard
                ' then hides the position numbers because they are not a ranking.
                sortExp = "Driver, TPNum" 'use alias to sort
        End Select

        Dim speedSql As String = ""
        ' Speed is TrackLength divided by the best lap in seconds, times 3600, and unit 0 also
        ' divides by 1000; for example TrackLength 1000 and a best lap of 60000 give 60 under unit
        ' 0 and 60000 under unit 1; any other setting leaves speedSql empty and no Speed column is
        ' returned.
        Select Case My.Settings.SpeedUnit
            Case 0
                ' TrackLength is concatenated as text with ToString, so the SQL depends on how the
                ' current culture writes that number.
                speedSql = My.Settings.TrackLength.ToString & "/(cast(min(session_h.best_lap) as real)/1000)*3600/1000 Speed, "
            Case 1
                speedSql = My.Settings.TrackLength.ToString & "/(cast(min(session_h.best_lap) as real)/1000)*3600 Speed, "
        End Select
        ' Each integer lap column is cast to real before dividing by 1000, so 61234 becomes 61.234
        ' instead of 61 from integer division; min picks the best value across all of a
        ' transponder's sessions, and Laps and Run add up over them.
        Dim sql As String = "select session_h.tp_no TPNum, m_tp.class Class, m_tp.driver_name Driver," &
            " m_tp.team Team, count(session_h.session_id) Run, sum(session_h.laps) Laps," &
            " cast(min(session_h.best_lap) as real)/1000 BestLap," &
            " cast(min(session_h.ave_lap) as real)/1000 AveLap," &
            " cast(min(session_h.cont_best_lap) as real)/1000 ContBest, " & speedSql &
            "case when sum(run_flg)=1 then 'R' else '' end R, m_tp.data_hide hide from session_h left join m_tp on session_h.tp_no=m_tp.tp_no "
        If pClassName = "" Then
            ' "where 1=1" lets todayCond, which starts with "and", be appended without a separate
            ' branch for the no-filter case.
            sql = sql & "where 1=1 " & todayCond & " group by session_h.tp_no order by " & sortExp
        Else
            ' The class name is passed as the @class parameter, not concatenated, so any text in a
            ' class name is matched literally.
            sql = sql & "where m_tp.class = @class " & todayCond & " group by session_h.tp_no order by " & sortExp
        End If

        Using command As New SQLiteCommand(sql, Connection)
            If TodayDataOnly = True Then
                ' TodayStr gives midnight of today as text, so the filter keeps sessions whose
                ' session_start_time string sorts after it; this relies on the stored times using
                ' the same yyyy-MM-dd HH:mm:ss layout.
                command.Parameters.AddWithValue("@since", TodayStr())
            End If
            If pClassName <> "" Then
                command.Parameters.AddWithValue("@class", pClassName)
            End If
            Dim adapter As New SQLiteDataAdapter(command)
            ' The rows are cleared before Fill so that a refresh replaces the previous result
            ' instead of adding to it; the table's columns are kept.
            ResultTable.Rows.Clear()
            adapter.Fill(ResultTable)
            adapter.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Gives the start of the current local day as text, in the same form as the stored start
    ''' times, for use with the &gt; comparison on session_start_time.
    ''' </summary>
    Private Function TodayStr() As String
        Return Now.ToString("yyyy-MM-dd") & " 00:00:00"
    End Function

    ''' <summary>
    ''' Fills ClassTable with only the classes that have sessions with run_flg '1', busiest class
    ''' first by session count.
    ''' </summary>
    Private Sub GetClass()
        FillClassTable(ClassTable, "and h.run_flg='1' ", "cnt desc")
    End Sub

    ''' <summary>
    ''' Fills ClassAllTable with every class that has any session, in alphabetical order.
    ''' </summary>
    Private Sub GetClassAll()
        FillClassTable(ClassAllTable, "", "class")
    End Sub

    ''' <summary>
    ''' Counts sessions per class by inner-joining m_tp and session_h, so transponders with no m_tp
    ''' entry are left out here, unlike in GetResult.
    ''' </summary>
    Private Sub FillClassTable(pTable As DataTable, pRunFlgCond As String, pOrderBy As String)
        Dim todayCond As String = ""
        If TodayDataOnly = True Then
            todayCond = "and h.session_start_time > @since "
        End If
        ' pRunFlgCond and pOrderBy are put straight into the SQL text, so callers must pass fixed
        ' SQL fragments; both callers here pass literals. The inner query groups and counts, and
        ' the outer query only sorts on the cnt or class alias.
        Dim sql As String = "select * from (" &
                "select m.class class, count(*) cnt from m_tp m, session_h h where m.tp_no=h.tp_no " &
                pRunFlgCond & todayCond & "group by m.class" &
                ") order by " & pOrderBy

        Using command As New SQLiteCommand(sql, Connection)

            ' The binding uses the same TodayDataOnly test as todayCond, so @since is present in
            ' the SQL exactly when it is bound.
            If TodayDataOnly = True Then
                command.Parameters.AddWithValue("@since", TodayStr())
            End If

            Dim adapter As New SQLiteDataAdapter(command)
            ' The rows are cleared before Fill so that repeated calls replace the class list
            ' rather than grow it.
            pTable.Rows.Clear()
            adapter.Fill(pTable)
            adapter.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Shows the next page of ResultTable, starting at CurDispRow, then moves CurDispRow forward
    ''' for the next call; any error is logged and shown as "error" in the group box title instead
    ''' of being thrown.
    ''' </summary>
    Private Sub UpdateBoard()
        Try
            ' Every row is cleared first, so a short last page does not leave rows from the
            ' previous page on screen.
            ClearAllRow()

            For row As Integer = 0 To DispRowCount - 1
                ' The loop stops at the end of the table. For example, with 25 rows and
                ' DispRowCount 20, the first call fills rows 0 to 19 and the second call fills 20
                ' to 24 and leaves the other 15 label rows blank.
                If row + CurDispRow <= ResultTable.Rows.Count - 1 Then
                    If ResultTable.Rows(row + CurDispRow).Item("Driver").ToString = "" Then
                        ' A null or empty driver name is replaced in ResultTable itself, so the
                        ' transponder number is shown and later passes find the name already set.
                        ResultTable.Rows(row + CurDispRow)("Driver") = ResultTable.Rows(row + CurDispRow)("TPNum")
                    End If
                    WriteBoard(row, row + CurDispRow, ResultTable)
                Else
                    Exit For
                End If
            Next
            ' Paging wraps around: in the 25-row case CurDispRow becomes 20 and then 40, and
            ' because 40 is past the last index 24 it goes back to 0.
            CurDispRow = CurDispRow + DispRowCount
            If CurDispRow > ResultTable.Rows.Count - 1 Then
                CurDispRow = 0
            End If

            ' When the results fill more than one page, the timer is set to 10 seconds so each
            ' page stays on screen that long; nothing in this method sets the interval back.
            If ResultTable.Rows.Count > DispRowCount Then
                TimerUpdate.Interval = 10000
            End If
        Catch ex As Exception
            PostExceptionLog("UpdateBoard ", ex.Message)
            GroupBoxTitle.Text = "error"
        End Try
    End Sub

    ''' <summary>
    ''' Shows a PNG next to fileName with the same base name, or hides the picture box and sets its
    ''' height to 0 so it takes no space in the layout.
    ''' </summary>
    Private Sub LoadPict()
        ' The last four characters are treated as the extension, so "board.csv" becomes
        ' "board.png"; this only gives the intended name for three-letter extensions.
        Dim imgfile As String = fileName.Substring(0, fileName.Length - 4) & ".png"
        If File.Exists(imgfile) = True Then
            With PictureBoxBar
                .Load(imgfile)
                .Visible = True
                .SizeMode = PictureBoxSizeMode.Zoom
            End With
        Else
            PictureBoxBar.Visible = False
            PictureBoxBar.Height = 0
        End If
    End Sub

    ''' <summary>
    ''' Writes data row pDataPos of ptable into label row pDispPos, where 0 to 19 map to the label
    ''' sets numbered 1 to 20; any other pDispPos writes nothing.
    ''' </summary>
    Private Sub WriteBoard(pDispPos As Integer, pDataPos As Integer, ptable As DataTable)
        Dim sortKey As String = ""
        ' AddInfo chooses which extra column goes in the LabelBestLap field: 0 is the best average
        ' lap, 1 is ContBest and 2 is Speed.
        Select Case My.Settings.AddInfo
            Case 0
                sortKey = "AveLap"
            Case 1
                sortKey = "ContBest"
            Case 2
                sortKey = "Speed"
        End Select
        ' Every case below follows the same pattern: the time labels show the value with three
        ' decimals, so 61.2 is shown as 61.200, and the lap count gets an "L" suffix.
        With ptable.Rows(pDataPos)
            Select Case pDispPos
                Case 0
                    If SortOrder = "name" Then
                        LabelPos1.Text = ""
                    Else
                        ' The position comes from the row's index in the whole sorted table, not
                        ' on the page, so data row 22 shown on the second page is labeled P23.
                        LabelPos1.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName1.Text = .Item("Driver").ToString
                    LabelTeam1.Text = .Item("Team").ToString
                    LabelClass1.Text = .Item("Class").ToString
                    LabelLap1.Text = .Item("Laps").ToString & "L"
                    ' The LabelLastLapTime field shows the best lap, not a last lap, because the
                    ' query returns no last-lap column.
                    LabelLastLapTime1.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap1.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 1
                    If SortOrder = "name" Then
                        LabelPos2.Text = ""
                    Else
                        LabelPos2.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName2.Text = .Item("Driver").ToString
                    LabelTeam2.Text = .Item("Team").ToString
                    LabelClass2.Text = .Item("Class").ToString
                    LabelLap2.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime2.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap2.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 2
                    If SortOrder = "name" Then
                        LabelPos3.Text = ""
                    Else
                        LabelPos3.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName3.Text = .Item("Driver").ToString
                    LabelTeam3.Text = .Item("Team").ToString
                    LabelClass3.Text = .Item("Class").ToString
                    LabelLap3.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime3.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap3.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 3
                    If SortOrder = "name" Then
                        LabelPos4.Text = ""
                    Else
                        LabelPos4.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName4.Text = .Item("Driver").ToString
                    LabelTeam4.Text = .Item("Team").ToString
                    LabelClass4.Text = .Item("Class").ToString
                    LabelLap4.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime4.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap4.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 4
                    If SortOrder = "name" Then
                        LabelPos5.Text = ""
                    Else
                        LabelPos5.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName5.Text = .Item("Driver").ToString
                    LabelTeam5.Text = .Item("Team").ToString
                    LabelClass5.Text = .Item("Class").ToString
                    LabelLap5.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime5.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap5.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 5
                    If SortOrder = "name" Then
                        LabelPos6.Text = ""
                    Else
                        LabelPos6.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName6.Text = .Item("Driver").ToString
                    LabelTeam6.Text = .Item("Team").ToString
                    LabelClass6.Text = .Item("Class").ToString
                    LabelLap6.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime6.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap6.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 6
                    If SortOrder = "name" Then
                        LabelPos7.Text = ""
                    Else
                        LabelPos7.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName7.Text = .Item("Driver").ToString
                    LabelTeam7.Text = .Item("Team").ToString
                    LabelClass7.Text = .Item("Class").ToString
                    LabelLap7.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime7.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap7.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 7
                    If SortOrder = "name" Then
                        LabelPos8.Text = ""
                    Else
                        LabelPos8.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName8.Text = .Item("Driver").ToString
                    LabelTeam8.Text = .Item("Team").ToString
                    LabelClass8.Text = .Item("Class").ToString
                    LabelLap8.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime8.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap8.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 8
                    If SortOrder = "name" Then
                        LabelPos9.Text = ""
                    Else
                        LabelPos9.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName9.Text = .Item("Driver").ToString
                    LabelTeam9.Text = .Item("Team").ToString
                    LabelClass9.Text = .Item("Class").ToString
                    LabelLap9.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime9.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap9.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 9
                    If SortOrder = "name" Then
                        LabelPos10.Text = ""
                    Else
                        LabelPos10.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName10.Text = .Item("Driver").ToString
                    LabelTeam10.Text = .Item("Team").ToString
                    LabelClass10.Text = .Item("Class").ToString
                    LabelLap10.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime10.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap10.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 10
                    If SortOrder = "name" Then
                        LabelPos11.Text = ""
                    Else
                        LabelPos11.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName11.Text = .Item("Driver").ToString
                    LabelTeam11.Text = .Item("Team").ToString
                    LabelClass11.Text = .Item("Class").ToString
                    LabelLap11.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime11.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap11.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 11
                    If SortOrder = "name" Then
                        LabelPos12.Text = ""
                    Else
                        LabelPos12.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName12.Text = .Item("Driver").ToString
                    LabelTeam12.Text = .Item("Team").ToString
                    LabelClass12.Text = .Item("Class").ToString
                    LabelLap12.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime12.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap12.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 12
                    If SortOrder = "name" Then
                        LabelPos13.Text = ""
                    Else
                        LabelPos13.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName13.Text = .Item("Driver").ToString
                    LabelTeam13.Text = .Item("Team").ToString
                    LabelClass13.Text = .Item("Class").ToString
                    LabelLap13.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime13.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap13.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 13
                    If SortOrder = "name" Then
                        LabelPos14.Text = ""
                    Else
                        LabelPos14.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName14.Text = .Item("Driver").ToString
                    LabelTeam14.Text = .Item("Team").ToString
                    LabelClass14.Text = .Item("Class").ToString
                    LabelLap14.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime14.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap14.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 14
                    If SortOrder = "name" Then
                        LabelPos15.Text = ""
                    Else
                        LabelPos15.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName15.Text = .Item("Driver").ToString
                    LabelTeam15.Text = .Item("Team").ToString
                    LabelClass15.Text = .Item("Class").ToString
                    LabelLap15.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime15.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap15.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 15
                    If SortOrder = "name" Then
                        LabelPos16.Text = ""
                    Else
                        LabelPos16.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName16.Text = .Item("Driver").ToString
                    LabelTeam16.Text = .Item("Team").ToString
                    LabelClass16.Text = .Item("Class").ToString
                    LabelLap16.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime16.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap16.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 16
                    If SortOrder = "name" Then
                        LabelPos17.Text = ""
                    Else
                        LabelPos17.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName17.Text = .Item("Driver").ToString
                    LabelTeam17.Text = .Item("Team").ToString
                    LabelClass17.Text = .Item("Class").ToString
                    LabelLap17.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime17.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap17.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 17
                    If SortOrder = "name" Then
                        LabelPos18.Text = ""
                    Else
                        LabelPos18.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName18.Text = .Item("Driver").ToString
                    LabelTeam18.Text = .Item("Team").ToString
                    LabelClass18.Text = .Item("Class").ToString
                    LabelLap18.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime18.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap18.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 18
                    If SortOrder = "name" Then
                        LabelPos19.Text = ""
                    Else
                        LabelPos19.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName19.Text = .Item("Driver").ToString
                    LabelTeam19.Text = .Item("Team").ToString
                    LabelClass19.Text = .Item("Class").ToString
                    LabelLap19.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime19.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap19.Text = String.Format("{0:0.000}", .Item(sortKey))
                Case 19
                    If SortOrder = "name" Then
                        LabelPos20.Text = ""
                    Else
                        LabelPos20.Text = "P" & (pDataPos + 1).ToString
                    End If
                    LabelName20.Text = .Item("Driver").ToString
                    LabelTeam20.Text = .Item("Team").ToString
                    LabelClass20.Text = .Item("Class").ToString
                    LabelLap20.Text = .Item("Laps").ToString & "L"
                    LabelLastLapTime20.Text = String.Format("{0:0.000}", .Item("BestLap"))
                    LabelBestLap20.Text = String.Format("{0:0.000}", .Item(sortKey))
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Blanks all 20 label rows, which covers DispRowCount values up to 20.
    ''' </summary>
    Private Sub ClearAllRow()
        For i As Integer = 0 To 19
            ClearBoard(i)
        Next
    End Sub

    ''' <summary>
    ''' Sets every text field of one label row to empty; pPos uses the same 0 to 19 mapping as
    ''' WriteBoard, and any other value does nothing.
    ''' </summary>
    Private Sub ClearBoard(pPos As Integer)
        Select Case pPos
            Case 0
                LabelPos1.Text = "" : LabelName1.Text = ""
                LabelTeam1.Text = "" : LabelClass1.Text = ""
                LabelLap1.Text = "" : LabelLastLapTime1.Text = ""
                LabelBestLap1.Text = ""
            Case 1
                LabelPos2.Text = "" : LabelName2.Text = ""
                LabelTeam2.Text = "" : LabelClass2.Text = ""
                LabelLap2.Text = "" : LabelLastLapTime2.Text = ""
                LabelBestLap2.Text = ""
            Case 2
                LabelPos3.Text = "" : LabelName3.Text = ""
                LabelTeam3.Text = "" : LabelClass3.Text = ""
                LabelLap3.Text = "" : LabelLastLapTime3.Text = ""
                LabelBestLap3.Text = ""
            Case 3
                LabelPos4.Text = "" : LabelName4.Text = ""
                LabelTeam4.Text = "" : LabelClass4.Text = ""
                LabelLap4.Text = "" : LabelLastLapTime4.Text = ""
                LabelBestLap4.Text = ""
            Case 4
                LabelPos5.Text = "" : LabelName5.Text = ""
                LabelTeam5.Text = "" : LabelClass5.Text = ""
                LabelLap5.Text = "" : LabelLastLapTime5.Text = ""
                LabelBestLap5.Text = ""
            Case 5
                LabelPos6.Text = "" : LabelName6.Text = ""
                LabelTeam6.Text = "" : LabelClass6.Text = ""
                LabelLap6.Text = "" : LabelLastLapTime6.Text = ""
                LabelBestLap6.Text = ""
            Case 6
                LabelPos7.Text = "" : LabelName7.Text = ""
                LabelTeam7.Text = "" : LabelClass7.Text = ""
                LabelLap7.Text = "" : LabelLastLapTime7.Text = ""
                LabelBestLap7.Text = ""
            Case 7
                LabelPos8.Text = "" : LabelName8.Text = ""
                LabelTeam8.Text = "" : LabelClass8.Text = ""
                LabelLap8.Text = "" : LabelLastLapTime8.Text = ""
                LabelBestLap8.Text = ""
            Case 8
                LabelPos9.Text = "" : LabelName9.Text = ""
                LabelTeam9.Text = "" : LabelClass9.Text = ""
                LabelLap9.Text = "" : LabelLastLapTime9.Text = ""
                LabelBestLap9.Text = ""
            Case 9
                LabelPos10.Text = "" : LabelName10.Text = ""
                LabelTeam10.Text = "" : LabelClass10.Text = ""
                LabelLap10.Text = "" : LabelLastLapTime10.Text = ""
                LabelBestLap10.Text = ""
            Case 10
                LabelPos11.Text = "" : LabelName11.Text = ""
                LabelTeam11.Text = "" : LabelClass11.Text = ""
                LabelLap11.Text = "" : LabelLastLapTime11.Text = ""
                LabelBestLap11.Text = ""
            Case 11
                LabelPos12.Text = "" : LabelName12.Text = ""
                LabelTeam12.Text = "" : LabelClass12.Text = ""
                LabelLap12.Text = "" : LabelLastLapTime12.Text = ""
                LabelBestLap12.Text = ""
            Case 12
                LabelPos13.Text = "" : LabelName13.Text = ""
                LabelTeam13.Text = "" : LabelClass13.Text = ""
                LabelLap13.Text = "" : LabelLastLapTime13.Text = ""
                LabelBestLap13.Text = ""
            Case 13
                LabelPos14.Text = "" : LabelName14.Text = ""
                LabelTeam14.Text = "" : LabelClass14.Text = ""
                LabelLap14.Text = "" : LabelLastLapTime14.Text = ""
                LabelBestLap14.Text = ""
            Case 14
                LabelPos15.Text = "" : LabelName15.Text = ""
                LabelTeam15.Text = "" : LabelClass15.Text = ""
                LabelLap15.Text = "" : LabelLastLapTime15.Text = ""
                LabelBestLap15.Text = ""
            Case 15
                LabelPos16.Text = "" : LabelName16.Text = ""
                LabelTeam16.Text = "" : LabelClass16.Text = ""
                LabelLap16.Text = "" : LabelLastLapTime16.Text = ""
                LabelBestLap16.Text = ""
            Case 16
                LabelPos17.Text = "" : LabelName17.Text = ""
                LabelTeam17.Text = "" : LabelClass17.Text = ""
                LabelLap17.Text = "" : LabelLastLapTime17.Text = ""
                LabelBestLap17.Text = ""
            Case 17
                LabelPos18.Text = "" : LabelName18.Text = ""
                LabelTeam18.Text = "" : LabelClass18.Text = ""
                LabelLap18.Text = "" : LabelLastLapTime18.Text = ""
                LabelBestLap18.Text = ""
            Case 18
                LabelPos19.Text = "" : LabelName19.Text = ""
                LabelTeam19.Text = "" : LabelClass19.Text = ""
                LabelLap19.Text = "" : LabelLastLapTime19.Text = ""
                LabelBestLap19.Text = ""
            Case 19
                LabelPos20.Text = "" : LabelName20.Text = ""
                LabelTeam20.Text = "" : LabelClass20.Text = ""
                LabelLap20.Text = "" : LabelLastLapTime20.Text = ""
                LabelBestLap20.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Puts the class heading back to its "Class Name" placeholder and blanks every row.
    ''' </summary>
    Private Sub BoardAllClear()
        LabelClassName.Text = "Class Name"
        ClearAllRow()
    End Sub

    ''' <summary>
    ''' Each tick of TimerUpdate runs TimerUpdateDo, so the page interval set in UpdateBoard
    ''' controls how often that happens.
    ''' </summary>
    Private Sub TimerUpdate_Tick(sender As Object, e As EventArgs) Handles TimerUpdate.Tick
        TimerUpdateDo()
    End Sub

End Class
