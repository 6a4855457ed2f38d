' Reads race and practice timing data from a local SQLite database opened read-only, and picks the
' database file from the application mode given to the constructor. Most query methods build an
' SQLiteCommand on one shared connection and bind their filters as parameters. They then pass the
' command to FillDataTable, which returns a new DataTable, or to FillDataTableInto, which refills
' a table the caller owns; both helpers open the connection first. Scalar lookups open the
' connection and run ExecuteScalar themselves. Lap and session times are stored as integer
' milliseconds, and the SQL turns them into seconds or HH:MM:SS.mmm text. The mail-text builders
' near the end combine several lookups into plain text for one practice session, and Shutdown
' closes the connection.
Imports System.Data.SQLite
Imports System.IO
Imports Practice2.CDecoder_Base

Public Class CDatabaseRead
    ''' <summary>
    ''' Holds -1 until the constructor stores the mode. The constructor and the three mail builders
    ''' branch on it through AppMode.
    ''' </summary>
    Private _appMode As Integer = -1
    Public ReadOnly Property AppMode As Integer
        Get
            Return _appMode
        End Get
    End Property
    ''' <summary>
    ''' Base name of the database file, without the .db extension that OpenDBReadOnly appends. It is
    ''' set only for the practice and race modes.
    ''' </summary>
    Private DBFileName As String

    ''' <summary>
    ''' The single connection used by every command in this class. OpenDBReadOnly opens it lazily,
    ''' it stays open between queries, and only Shutdown closes it, so commands can be created on it
    ''' before it is open.
    ''' </summary>
    Private ReadOnly _connection As New SQLiteConnection()
    Private ReadOnly Property Connection As SQLiteConnection
        Get
            Return _connection
        End Get
    End Property

    ''' <summary>
    ''' The mode is fixed for the lifetime of the object: practice reads lap2.db, race reads
    ''' race2.db, and any other mode leaves DBFileName unset.
    ''' </summary>
    Public Sub New(pMode As Integer)
        _appMode = pMode
        Select Case AppMode
            Case AppModeType.amPractice
                DBFileName = "lap2"
            Case AppModeType.amRace
                DBFileName = "race2"
        End Select
    End Sub

    ''' <summary>
    ''' Appends one ASCII line of the form 'timestamp function message' to a log file in the working
    ''' directory. The True argument makes each call add to the file instead of replacing it.
    ''' </summary>
    Public Sub PostExceptionLog(pFunctionName As String, pErrorMsg As String)
        My.Computer.FileSystem.WriteAllText("Exception-mDB_UI_RO.log", Now.ToString() & " " & pFunctionName & " " & pErrorMsg & vbNewLine, True, System.Text.Encoding.ASCII)
    End Sub

    ''' <summary>
    ''' Builds a read-only connection string and opens the shared connection if needed; Busy Timeout
    ''' makes a locked database wait up to 3000 ms before raising an error. Errors go to the
    ''' exception log and are not rethrown, so callers carry on with whatever state the connection
    ''' has.
    ''' </summary>
    Public Sub OpenDBReadOnly()
        Dim connStr1 As String = "Version=3;Compress=True;Pooling=True;JournalMode=Persist;Busy Timeout=3000;Read Only=True;" &
                                 "Password=" & "YOUR_DB_PASSWORD" & ";" &
                                 "Data Source=" & DBFileName & ".db;"
        Try
            ' Opening is skipped when the connection is already open, which keeps the call cheap
            ' before every query. It is also skipped when the database file does not exist, and in
            ' that case nothing is logged.
            If _connection.State <> ConnectionState.Open AndAlso IO.File.Exists(DBFileName & ".db") Then
                ' New=False stops the library from creating an empty database file. The encryption
                ' key is then applied before Open.
                _connection.ConnectionString = connStr1 & "New=False"
                _connection.SetPassword("YOUR_DB_PASSWORD")
                _connection.Open()
            End If
        Catch ex As Exception
            ' The log entry names the database file, so a missing or unreadable file can be told
            ' apart from a SQL error.
            PostExceptionLog("CDatabase_UI_RO.OpenDBReadOnly()", ex.Message & " " & DBFileName & ".db")
        End Try
    End Sub

    Public Sub CloseDBReadOnly()
    End Sub

    ''' <summary>
    ''' Closes the shared connection only if it is open. A failure to close is logged rather than
    ''' thrown, so shutdown can continue.
    ''' </summary>
    Public Sub Shutdown()
        Try
            If _connection.State = ConnectionState.Open Then _connection.Close()
        Catch except As Exception
            PostExceptionLog("CDatabaseRead.Shutdown()", except.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the connection, fills a new DataTable with the command's result set and returns it.
    ''' The caller gets a fresh table each time, with columns named by the query's aliases.
    ''' </summary>
    Private Function FillDataTable(pCommand As SQLiteCommand) As DataTable
        OpenDBReadOnly()
        Dim resultDataTable As DataTable = New DataTable
        ' The Using block disposes the caller's command after the fill, so a command passed here
        ' cannot be used again.
        Using pCommand
            Using da As New SQLiteDataAdapter(pCommand)
                da.Fill(resultDataTable)
            End Using
        End Using
        Return resultDataTable
    End Function

    ''' <summary>
    ''' Refills a DataTable that the caller keeps between refreshes, so the same instance and its
    ''' columns survive. The command is disposed at the end, as in FillDataTable.
    ''' </summary>
    Private Sub FillDataTableInto(pCommand As SQLiteCommand, pDataTable As DataTable)
        OpenDBReadOnly()
        Using da As New SQLiteDataAdapter(pCommand)
            ' Clear removes the old rows but keeps the columns, so the fill only adds rows; the
            ' adapter adds any column the table does not have yet.
            pDataTable.Clear()
            da.Fill(pDataTable)
        End Using
        pCommand.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the live timing board for one heat into the caller's table. pRaceTime is the race
    ''' length in minutes and feeds the forecast columns, and pSortKind picks the ordering.
    ''' </summary>
    Public Sub FillTimingBoardMain(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pRoundNum As Integer, ByVal pHeat As String, pRaceTime As Integer, pSortKind As Integer)

        ' Sort kinds 0 to 2 order by a lap time in seconds, ascending, so the fastest comes first.
        ' Kinds 3 and 4 order by lap count descending and then by the HH:MM:SS.mmm text, which
        ' sorts correctly as text because every value has the same fixed width.
        Dim L_OrderBy As String = ""
        Select Case pSortKind
            Case 0  ' BestLap
                L_OrderBy = "h.BestLap"
            Case 1  ' Cont3
                L_OrderBy = "h.Cont3"
            Case 2  ' GLap
                L_OrderBy = "h.glap"
            Case 3  ' FLaps desc, FTime
                L_OrderBy = "h.FLaps desc, h.FRunTime"
            Case 4  ' Laps desc, Time
                L_OrderBy = "h.Laps desc, h.RunTime"
        End Select

        ' The race length is written into the SQL as digits. FLaps is the lap count the driver
        ' would reach at the current average: cast(minutes*60 / ave_lap * 1000 + 1 as int). For a
        ' 5 minute race and ave_lap 20000 ms that is 300/20000*1000+1 = 16 laps, and FTime is 16 *
        ' 20000 = 320000 ms, shown as 00:05:20.000.
        Dim s_RaceTime As String = pRaceTime.ToString()
        Dim command As SQLiteCommand = _connection.CreateCommand
        ' The query works outward in layers. The innermost reads the heat's non-deleted session_h
        ' rows, adds lap_adjust to laps and time_adjust (in seconds) to the run time, converts
        ' millisecond lap times to seconds and computes the forecast. The next layer formats FTime
        ' and joins the car number from m_car_no for the same heat. The third shows FLaps and
        ' FRunTime as forecast only while the row is R (run_flg 1), otherwise the real laps and
        ' time. The outer layer joins the driver from m_entry and applies the chosen order.
        command.CommandText _
            = "select h.TPNum TPNum, car_no ""Car#"", h.G G, h.R R, m.driver_name Name, m.driver_memo Memo, m.driver_team Team, h.Laps Laps," &
                " h.RunTime ""Race Time"", '' Diff, '' Gap, h.LastLap ""Last Lap"", h.BestLap ""Best Lap"", '' DiffB, '' GapB," &
                " h.Cont3 Cont3, '' DiffC, '' GapC, h.GLap ""G Lap"", '' DiffG, '' GapG, h.Heat Heat, h.AveLap AveLap, h.FLaps FLaps," &
                " h.FRunTime FRunTime, '' Pos, '' PosA, '' NPosB, '' NPosA, '' NPos, session_id, h.event_id," &
                " lap_adjust, time_adjust, best_lap_at, cont_best_lap_at, cont2_best_lap_at, pass_time" &
                "  from" &
                "(select TPNum, Laps, RunTime, LastLap, BestLap, Cont3, GLap, AveLap, case when R='R' then FLaps else Laps end FLaps" &
                        ", case when R='R' then FRunTime else RunTime end FRunTime, R, G, Heat, session_id, class_id, event_id, car_no" &
                        ", lap_adjust, time_adjust, best_lap_at, cont_best_lap_at, cont2_best_lap_at, pass_time" &
                        " from (select TPNum, Laps, RunTime, LastLap, BestLap, Cont3, GLap, AveLap," &
                                "  FLaps," &
                                " substr(datetime(FTime/1000,'unixepoch'), -8,8)|| '.' || substr(substr(FTime, -3,3)||'00', 1,3) FRunTime" &
                                ", R, G, heat Heat, session_id, class_id, event_id, tp_no, car_no" &
                                ", lap_adjust, time_adjust, best_lap_at, cont_best_lap_at, cont2_best_lap_at, pass_time" &
                                " from( select h.tp_no TPNum" &
                                    ", (h.laps + h.lap_adjust) Laps" &
                                    ", substr(datetime((h.session_time/1000 + h.time_adjust),'unixepoch'), -8,8)|| '.' || substr(substr((h.session_time + h.time_adjust/1000), -3,3)||'00', 1,3) RunTime" &
                                    ", cast(h.last_lap as real) /1000 LastLap" &
                                    ", cast(h.best_lap as real) /1000 BestLap" &
                                    ", cast(h.cont_best_lap as real) /1000 Cont3" &
                                    ", cast(h.cont2_best_lap as real) /1000 GLap" &
                                    ", cast(h.ave_lap as real) /1000 AveLap" &
                                    ", case when h.run_flg=1 then 'R' else '' end R" &
                                    ", case when h.goal_flg=1 then 'G' else '' end G" &
                                    ", cast(" & s_RaceTime & "*60/ cast(h.ave_lap as real) *1000+1 as int) FLaps" &
                                    ",  cast(cast(" & s_RaceTime & "*60/ cast(h.ave_lap as real) *1000+1 as int) * cast(h.ave_lap as real) as int)" &
                                               " FTime" &
                                    ", heat, session_id, class_id, event_id, cast(h.lap_adjust as int) lap_adjust, cast(h.time_adjust as int) time_adjust" &
                                    ", best_lap_at, cont_best_lap_at, cont2_best_lap_at" &
                                    ", substr(session_start_time, 12, 2) * 3600 + substr(session_start_time, 15, 2) * 60 + substr(session_start_time, 18, 2) + (cast(substr(session_start_time, 21, 4) as real ) / 1000) + (cast(session_time as real ) / 1000) pass_time" &
                                    " from session_h h" &
                                    " where delete_flg = 0 and event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @round_num and heat = @heat" &
                                    " order by h.ave_lap asc, h.laps desc, h.session_time asc" &
                                " )h" &
                                " left join" &
                                " (select tp_no, car_no from m_car_no" &
                                    " where event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @round_num and heat = @heat" &
                                ") n on h.TPNum = n.tp_no" &
                            " )" &
                ") h" &
                " left join m_entry m on h.event_id = m.event_id and h.TPNum = m.tp_no and h.class_id = m.class_id" &
                " order by " & L_OrderBy
        ' In the result, RunTime is built from the whole seconds plus the last three digits of the
        ' millisecond value: session_time 125345 becomes datetime(125, 'unixepoch'), trimmed to
        ' 00:02:05, then '.345'. pass_time reads the hour, minute, second and fraction from fixed
        ' positions of session_start_time and adds session_time, giving seconds since midnight.
        ' For example, a start of 10:00:05.250 with session_time 62000 gives 36005.25 + 62 =
        ' 36067.25.
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        command.Parameters.AddWithValue("@heat", pHeat)
        ' Each named parameter is bound once but used in both the session_h and the m_car_no
        ' filters, so the car numbers come from the same event, class, round and heat.
        FillDataTableInto(command, pDataTable)
    End Sub


    ''' <summary>
    ''' Loads the comparison of best results for one round type. pKind 0, 1, 2 and 4 read the
    ''' per-driver summary in result_best, ordered by fastest lap, cont_best_lap, total laps and
    ''' time, or cont2_best_lap. pKind 3 reads the raw session_h rows instead.
    ''' </summary>
    Public Sub FillResultCompareBest(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pKind As Integer)

        Dim sort_col As String = ""
        Dim sort_col2 As String = ""
        Dim src_tbl As String = ""
        Select Case pKind
            Case 0 ' fastest
                sort_col = "best_lap"
                src_tbl = "result_best"
            Case 1 ' cont3
                sort_col = "cont_best_lap"
                src_tbl = "result_best"
            Case 2 ' total
                sort_col = "best_time_laps desc, best_time"
                src_tbl = "result_best"
            Case 3 ' final
                ' For the final, rows are grouped by heat, then ranked by adjusted laps, most
                ' first, then by adjusted time. time_adjust is in seconds and is multiplied by
                ' 1000 to match session_time in milliseconds.
                sort_col = " heat, (laps + lap_adjust) desc, (session_time + time_adjust * 1000)"
                src_tbl = "session_h"
                sort_col2 = " And round_cd ='" & pRoundCd.ToString() & "'"
            Case 4 ' G Laps
                sort_col = "cont2_best_lap"
                src_tbl = "result_best"
        End Select

        Dim command As SQLiteCommand = _connection.CreateCommand
        ' m_entry is left-joined, so rows without an entry stay in the result, and m.id breaks
        ' ties in every ordering.
        command.CommandText = "select * from " & src_tbl & " s left join m_entry m on s.tp_no = m.tp_no and s.class_id = m.class_id and s.event_id = m.event_id where round_cd = @round_cd and s.class_id = @class_id and s.event_id = @event_id  " & sort_col2 & " order by " & sort_col & ", m.id"
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@event_id", pEventId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Works like FillResultCompareBest, but reads only session_h and is limited to one round
    ''' number, so it compares the sessions of a single round. pKind 1 and 3 rank by adjusted laps
    ''' and time, and kind 3 does so per heat.
    ''' </summary>
    Public Sub FillResultComparePoint(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pRoundNum As Integer, ByVal pKind As Integer)

        Dim sort_col As String = ""
        Dim sort_col2 As String = ""
        Select Case pKind
            Case 0 ' fastest
                sort_col = "best_lap"
            Case 1 ' total
                sort_col = "(laps + lap_adjust) desc, (session_time + time_adjust * 1000)"
            Case 2 ' G Lap
                sort_col = "cont2_best_lap"
            Case 3 ' final
                sort_col = " heat, (laps + lap_adjust) desc, (session_time + time_adjust * 1000)"
                sort_col2 = " and round_cd ='" & pRoundCd.ToString() & "'"
        End Select

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from session_h s left join m_entry m on s.tp_no = m.tp_no and s.class_id = m.class_id and s.event_id = m.event_id where round_cd = @round_cd and s.class_id = @class_id and s.event_id = @event_id and s.round_num = @round_num  " & sort_col2 & " order by " & sort_col & ", m.id"
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Loads every passing record of one session in lap order, including those with error_flg set.
    ''' </summary>
    Public Sub FillSessionLaps(ByVal pDataTable As DataTable, ByVal pSessionId As Integer)

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from session_d where session_id = @session_id order by lap"
        command.Parameters.AddWithValue("@session_id", pSessionId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Returns the highest lap number recorded in session_d for any session of the given heat, or 0
    ''' when the heat has no laps yet.
    ''' </summary>
    Public Function GetMaxLaps(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pRoundNum As Integer, ByVal pHeat As String) As Integer
        OpenDBReadOnly()
        Dim max_laps As Object
        Using command As SQLiteCommand = _connection.CreateCommand
            command.CommandText = "select max(d.lap) from session_d d, session_h h where h.session_id = " & _
                "d.session_id and h.event_id = @event_id and h.class_id = @class_id and h.round_cd = @round_cd and h.round_num = @round_num and h.heat = @heat"
            command.Parameters.AddWithValue("@event_id", pEventId)
            command.Parameters.AddWithValue("@class_id", pClassId)
            command.Parameters.AddWithValue("@round_cd", pRoundCd)
            command.Parameters.AddWithValue("@round_num", pRoundNum)
            command.Parameters.AddWithValue("@heat", pHeat)
            max_laps = command.ExecuteScalar()
            ' max() over no rows yields NULL, which arrives as DBNull; the Nothing test covers an
            ' empty result.
            If max_laps Is Nothing OrElse IsDBNull(max_laps) Then
                Return 0
            End If
            ' SQLite returns the integer as a 64-bit value, and CType narrows it to Integer.
            Return CType(max_laps, Integer)
        End Using
    End Function

    ''' <summary>
    ''' Lists the drivers assigned to a heat with their car numbers, ordered by car number. Check,
    ''' Hit and Strength are returned as empty columns so the table already has them. A transponder
    ''' appears only if it is in both m_entry and m_car_no.
    ''' </summary>
    Public Function SelectStartListByCarNo(pEventId As Integer, pClassId As Integer, pRoundCd As Integer, pRoundNum As Integer, pHeat As String) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText =
            "select c.tp_no tp_no, c.car_no CarNo, e.driver_name Name, e.driver_memo Memo, e.driver_team Team" & _
                ", '' ""Check"", '' ""Hit"", '' ""Strength""" & _
                " from m_entry e, m_car_no c" & _
                " where e.event_id = c.event_id and e.class_id = c.class_id and e.tp_no = c.tp_no" & _
                " and c.event_id = @event_id and c.class_id = @class_id and c.round_cd = @round_cd and round_num = @round_num and c.heat = @heat" & _
                " order by c.car_no"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        command.Parameters.AddWithValue("@heat", pHeat)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Builds a start list for a heat ordered by each driver's result in the previous round number
    ''' of the same round type, then by car number. pSortKind 0, 1 and 3 use the lap columns, and 2
    ''' uses laps and time.
    ''' </summary>
    Public Function SelectStartListByLastRound(pEventId As Integer, pClassId As Integer, pRoundCd As Integer, pRoundNum As Integer, pHeat As String, pSortKind As Integer) As DataTable

        Dim sort_col As String = ""
        Select Case pSortKind
            Case 0 ' fastest
                sort_col = "best_lap, "
            Case 1 ' cont3
                sort_col = "cont_best_lap, "
            Case 2 ' total
                sort_col = "laps desc, session_time, "
            Case 3 ' cont2_best_time
                sort_col = "cont2_best_lap, "
        End Select

        Dim command As SQLiteCommand = _connection.CreateCommand
        ' Drivers with no session in the previous round get 99999 for the lap columns and -1 for
        ' laps. Ascending lap order and descending lap-count order therefore both put them after
        ' drivers with a result, rather than first, which is where SQLite places NULL in ascending
        ' order.
        command.CommandText =
            "select * from (select m.tp_no tp_no, CarNo CarNo, Name Name, Memo Memo, Team Team, '' ""Check"", '' ""Hit"", '' ""Strength""" & _
                ", m.class_id" & _
                ", case when best_lap is null then 99999 else best_lap end best_lap, case when cont_best_lap is null then 99999 else cont_best_lap end cont_best_lap" & _
                ", case when cont2_best_lap is null then 99999 else cont2_best_lap end cont2_best_lap, case when laps is null then -1 else laps end laps" & _
                ", session_time" & _
                " from (select c.tp_no tp_no, c.car_no CarNo, e.driver_name Name, e.driver_memo Memo, e.driver_team Team, e.class_id" & _
                            " from m_entry e, m_car_no c" & _
                            " where e.event_id = c.event_id and e.class_id = c.class_id and e.tp_no = c.tp_no" & _
                            " and c.event_id = @event_id and c.class_id = @class_id and c.round_cd = @round_cd and round_num = @round_num and c.heat = @heat) m" & _
                " left join" & _
                " (select tp_no, class_id, best_lap, cont_best_lap, cont2_best_lap, (laps + lap_adjust) laps, (session_time + (time_adjust * 1000)) session_time" & _
                " from session_h where delete_flg = 0 and event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @prev_round_num) h" & _
                " on h.tp_no = m.tp_no and h.class_id = m.class_id" & _
            ")" & _
            " order by " & sort_col & " CarNo"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        ' The previous round is pRoundNum - 1, across all heats of that round: for round 2 the
        ' ranking comes from round 1, and for round 1 it looks up round 0.
        command.Parameters.AddWithValue("@prev_round_num", pRoundNum - 1)
        command.Parameters.AddWithValue("@heat", pHeat)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Returns a class's entries in id order as a new table.
    ''' </summary>
    Public Function SelectEntries(ByVal pEventId As Integer, ByVal pClassId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from m_entry where event_id = @event_id and class_id = @class_id order by id"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Returns the non-deleted sessions of one round, all heats, ordered by fastest lap, by
    ''' cont2_best_lap, or by adjusted laps and time.
    ''' </summary>
    Public Function SelectSessionsByRound(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pRoundNum As Integer, ByVal pOrderKind As Integer) As DataTable

        Dim sort_col As String = ""
        Select Case pOrderKind
            Case 0 ' fastest
                sort_col = "best_lap"
            Case 1 ' G Laps
                sort_col = "cont2_best_lap"
            Case 2 ' total
                sort_col = "(laps + lap_adjust) desc, (session_time + (time_adjust * 1000))"
        End Select
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from session_h where delete_flg = 0 and event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @round_num order by " & sort_col
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Builds the result sheet for one round, with one row per entry of the class. Laps and Race
    ''' Time include the manual adjustments, lap times are in seconds, and Pos and the Diff columns
    ''' are returned empty.
    ''' </summary>
    Public Function SelectResultByRound(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pRoundNum As Integer, ByVal pSortKind As Integer) As DataTable

        Dim sort_col As String = ""
        ' For round_cd 2, rows are grouped by heat first. 'x is null asc' sorts false (0) before
        ' true (1), so rows with a value come before rows with NULL, which SQLite would otherwise
        ' put first.
        If pRoundCd = 2 Then
            sort_col = "heat is null asc, heat, "
        End If
        Select Case pSortKind
            Case 0 ' fastest
                sort_col &= "best_lap is null asc, best_lap asc, "
            Case 1 ' cont3
                sort_col &= "cont_best_lap is null asc, cont_best_lap asc, "
            Case 2 ' g laps
                sort_col &= "cont2_best_lap is null asc, cont2_best_lap asc, "
            Case 3 ' total
                sort_col &= " (laps + lap_adjust) desc, (session_time+(time_adjust * 1000)), "
        End Select
        Dim command As SQLiteCommand = _connection.CreateCommand
        ' The round filter sits inside the joined subquery, not in the outer where clause. That
        ' keeps entries without a session in this round as rows with NULL results, and the
        ' null-last ordering then places them at the bottom.
        command.CommandText =
            "select '' Pos, e.driver_name Name, e.tp_no TpNo, e.driver_team Team" &
                ", (laps + lap_adjust) Laps, substr(datetime((session_time + time_adjust * 1000)/1000,'unixepoch'), -8,8)|| '.' || substr(substr((session_time + time_adjust * 1000), -3,3)||'00', 1,3) ""Race Time""" &
                ", cast(h.best_lap as real) /1000 ""Best Lap"", '' DiffB, cast(h.cont_best_lap as real) /1000 ""Cont3"", '' DiffC, cast(h.cont2_best_lap as real) /1000 ""GLap"", '' DiffG, heat" &
                " from m_entry e left join (select * from session_h" &
                " where delete_flg = 0 and round_cd = @round_cd and round_num = @round_num) h on e.event_id = h.event_id" &
                                                                                              " and e.class_id = h.class_id" &
                                                                                              " and e.tp_no = h.tp_no" &
                " where e.event_id = @event_id and e.class_id = @class_id" &
                " order by " & sort_col & " e.id"
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Builds the overall table for a round type from result_best, with one row per entry of the
    ''' class. RT, RB, RC and RG hold the round number in which each best was set.
    ''' </summary>
    Public Function SelectResultTotal(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pSortKind As Integer) As DataTable

        Dim sort_col As String = ""
        ' For round_cd 2, rows are grouped by final_heat first. The chosen ranking then applies
        ' within each group, with e.id as the last tie-breaker.
        If pRoundCd = 2 Then
            sort_col = "final_heat, "
        End If
        Select Case pSortKind
            Case 0 ' fastest
                sort_col &= "best_lap is null asc, best_lap asc, "
            Case 1 ' cont3
                sort_col &= "cont_best_lap is null asc, cont_best_lap asc, "
            Case 2 ' g laps
                sort_col &= "cont2_best_lap is null asc, cont2_best_lap asc, "
            Case 3 ' total
                sort_col &= "best_time_laps desc, best_time, "
        End Select
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select '' Pos, driver_name Name, e.tp_no TpNo, driver_team Team" & _
            ", best_time_laps Laps, substr(datetime(best_time/1000,'unixepoch'), -8,8)|| '.' || substr(substr(best_time, -3,3)||'00', 1,3) ""Race Time""" & _
            ", best_time_round_num RT, cast(best_lap as real) /1000 ""Best Lap"", '' DiffB, best_lap_round_num RB, cast(cont_best_lap as real) /1000 ""Cont3"", '' DiffC, cont_best_lap_round_num RC" & _
            ", cast(cont2_best_lap as real) /1000 ""GLap"", '' DiffG, cont2_best_lap_round_num RG" & _
            " from m_entry e left join (select * from result_best" & _
                " where event_id = @event_id and class_id = @class_id and round_cd = @round_cd) r on e.event_id = r.event_id and e.class_id = r.class_id and e.tp_no = r.tp_no" & _
                " where e.event_id = @event_id and e.class_id = @class_id order by " & sort_col & " e.id"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Loads the points table for one round id. pERoundCount is the number of rounds counted so far
    ''' and decides the sort keys, while the selected columns cover ten rounds whatever its value.
    ''' </summary>
    Public Function SelectResultPoint(pEventId As Integer, pClassId As Integer, pRoundId As Integer, pERoundCount As Integer, pKind As Integer) As DataTable
        Dim command As SQLiteCommand
        Dim i As Integer

        ' The ranking starts with the running total after the latest round, then each earlier
        ' running total in turn. With pERoundCount 3 the clause begins 'total_point3 desc,
        ' total_point1 desc, total_point2 desc, total_point3 desc,'.
        Dim sort_col As String = "total_point" & pERoundCount.ToString & " desc, "
        For i = 1 To pERoundCount
            sort_col &= " total_point" & i.ToString & " desc,"
        Next i

        Dim sec_sort_col As String = ""
        Dim best_time As String
        ' Remaining ties go to each round's best result in turn. pKind 2 compares laps first, most
        ' wins, then time; other kinds compare time only. The case expression sorts a best_time of
        ' 0 after real times, and d.id settles anything still equal.
        If pKind = 2 Then
            best_time = "substr(datetime(p.best_time1/1000,'unixepoch'), -8,8)"
            For i = 1 To pERoundCount
                sec_sort_col &= " p.best_laps" & i.ToString & " desc, case when p.best_time" & i.ToString & " = 0 then 1 else 0 end, p.best_time" & i.ToString & ","
            Next i
        Else
            ' The display of best_time1 depends on pKind. Kind 2 shows the clock form, so 83456 ms
            ' reads 00:01:23.456; other kinds use the whole-second count from strftime('%s'), so
            ' the same value reads 83.456.
            best_time = "strftime('%s', datetime(p.best_time1/1000,'unixepoch'))"
            For i = 1 To pERoundCount
                sec_sort_col &= " case when p.best_time" & i.ToString & " = 0 then 1 else 0 end, p.best_time" & i.ToString & ","
            Next i
        End If
        sec_sort_col &= " d.id"

        command = _connection.CreateCommand
        command.CommandText = "select 0 Pos, d.id, d.tp_no TPNo, d.driver_name Name, d.driver_team Team" & _
            ", p.total_point1 Total1, p.total_point2 Total2, p.total_point3 Total3, p.total_point4 Total4, p.total_point5 Total5, p.total_point6 Total6, p.total_point7 Total7, p.total_point8 Total8, p.total_point9 Total9, p.total_point10 Total10" & _
            ", p.point1 Point1, p.point2 Point2, p.point3 Point3, p.point4 Point4, p.point5 Point5, p.point6 Point6, p.point7 Point7, p.point8 Point8, p.point9 Point9, p.point10 Point10" & _
            ", p.valid_point1, p.valid_point2, p.valid_point3, p.valid_point4, p.valid_point5, p.valid_point6, p.valid_point7, p.valid_point8, p.valid_point9, p.valid_point10" & _
            ", p.best_laps1 Laps, " & _
                     best_time & " || '.' || substr(substr(p.best_time1, -3,3)||'00', 1,3) BestTime, p.best_round1 Rnd" & _
            " from result_point p, m_entry d" & _
            " where(p.tp_no = d.tp_no And p.event_id = d.event_id And p.class_id = d.class_id) and p.event_id = @event_id and p.class_id = @class_id and p.round_id = @round_id" & _
            " order by " & sort_col & sec_sort_col
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_id", pRoundId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Counts sessions per calendar date, in local time, for dates after today minus pDays. With
    ''' pDays 7 that covers today and the six days before it.
    ''' </summary>
    Public Function SelectSessionDates(ByVal pDays As Integer) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select date(session_start_time) s_date, count(*) from session_h where date(session_start_time) > date('now','localtime', '-" & pDays.ToString & " days') group by date(session_start_time)"
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists each class name that has at least one session in the event, once each, in alphabetical
    ''' order.
    ''' </summary>
    Public Function SelectSessionClassNames(ByVal pEventId As Integer) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select c.class_name class from session_h h, m_entry e, m_class c" & _
            " where h.tp_no = e.tp_no And h.event_id = e.event_id and e.class_id = c.id and e.event_id = c.event_id" & _
            " and h.event_id = @event_id" & _
            " group by c.class_name order by class_name"
        command.Parameters.AddWithValue("@event_id", pEventId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' One row per transponder, ordered by its fastest best_lap in the event. Class and Driver
    ''' come from one of the grouped rows. An empty pClassName means all classes. Secret mode
    ''' leaves out the entries whose timing data is hidden (m_suggest_hide).
    ''' </summary>
    Public Function SelectBestLapDrivers(ByVal pEventId As Integer, ByVal pClassName As String, ByVal pSecretMode As Boolean) As DataTable
        ' The class filter clause and its @class_name parameter are added under the same test,
        ' which keeps the clause and its parameter paired.
        Dim className As String = ""
        If pClassName <> "" Then className = " and c.class_name = @class_name "
        Dim secret As String = ""
        If pSecretMode Then secret = " and not exists (select 1 from m_suggest_hide s where s.tp_no = e.tp_no and s.driver_name = e.driver_name and s.driver_memo = e.driver_memo and s.driver_team = e.driver_team)"
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select h.tp_no TPNum, c.class_name Class, e.driver_name Driver from session_h h, m_entry e, m_class c " & _
            " where h.tp_no = e.tp_no And h.event_id = e.event_id and e.class_id = c.id and e.event_id = c.event_id " & _
            " and h.event_id = @event_id" & className & secret & " group by h.tp_no order by min(best_lap)"
        command.Parameters.AddWithValue("@event_id", pEventId)
        If pClassName <> "" Then command.Parameters.AddWithValue("@class_name", pClassName)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists a transponder's sessions in an event in session order. StartTime keeps the date and
    ''' the time to whole seconds. AveLap is total time over laps in seconds, rounded to three
    ''' places, and with laps 0 SQLite returns NULL for it.
    ''' </summary>
    Public Function SelectDriverSessionHistory(ByVal pTpNo As String, ByVal pEventId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select substr(session_start_time, 0, 20) StartTime, cast(best_lap as real)/1000 BestLap, best_lap_at at" &
                                   ", round(cast(session_time as real)/1000/laps, 3) AveLap" & _
                               " from session_h where tp_no = @tp_no and session_h.event_id = @event_id order by session_id"
        command.Parameters.AddWithValue("@tp_no", pTpNo)
        command.Parameters.AddWithValue("@event_id", pEventId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Returns the signal strength and hit values of each passing on one date, in time order.
    ''' </summary>
    Public Function SelectSignalStrength(ByVal pDate As String) As DataTable

        Dim command As SQLiteCommand
        command = _connection.CreateCommand
        ' An empty pDate means today: a rec_time from today compares greater than today's bare
        ' date string, so only today's records pass.
        If pDate = "" Then
            command.CommandText = "select strength, hit, substr(rec_time, 0, 20) rec_time from session_d where rec_time > date('now', 'localtime') order by rec_time"
        Else
            command.CommandText = "select strength, hit, substr(rec_time, 0, 20) rec_time from session_d where date(rec_time) = @rec_date order by rec_time"
            command.Parameters.AddWithValue("@rec_date", pDate)
        End If
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists the sessions of one heat for a lap chart, one row per session with its driver and car
    ''' number. Rows follow the chosen order, with car number as the tie-breaker.
    ''' </summary>
    Public Function SelectLapChartDrivers(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As Integer, ByVal pRoundNum As Integer, ByVal pHeat As String, ByVal pOrderKind As Integer, ByVal pWithAveLap As Boolean) As DataTable

        Dim order_by As String = ""
        Select Case pOrderKind
            Case 0  ' Best Lap
                order_by = " h.best_lap, "
            Case 1  ' Cont3
                order_by = " h.cont_best_lap, "
            Case 2  ' G Lap
                order_by = " h.cont2_best_lap, "
            Case 3  ' Final
                order_by = " (h.laps + h.lap_adjust) desc, (h.session_time + h.time_adjust * 1000), "
        End Select

        Dim query1 As String = "select h.tp_no TPNum, e.driver_name Driver, cn.car_no CarNo, " &
                      " h.session_id session_id"
        ' With pWithAveLap, each row also carries the average lap in seconds and the raw lap
        ' count. The whole select list is replaced, and both forms start with the same four
        ' columns.
        If pWithAveLap Then
            query1 = "select h.tp_no TPNum, e.driver_name Driver, cn.car_no CarNo, h.session_id session_id, cast(ave_lap as real)/1000 ave_lap, laps"
        End If
        Dim command As SQLiteCommand = _connection.CreateCommand
        ' All three joins are left joins, so a session still appears when its car number, entry or
        ' class row is missing; those columns are then NULL.
        command.CommandText = query1 & " from session_h h " &
            " left join m_car_no cn on (h.tp_no = cn.tp_no and h.event_id = cn.event_id and h.class_id = cn.class_id" & _
                    " and h.round_cd = cn.round_cd and h.round_num = cn.round_num and h.heat = cn.heat) " &
                    " left join m_entry e on (h.tp_no = e.tp_no and h.event_id = e.event_id and h.class_id = e.class_id)" & _
                    " left join m_class c on (h.class_id = c.id and h.event_id = c.event_id)" & _
                    " where h.event_id = @event_id and h.class_id = @class_id and h.round_cd = @round_cd and h.round_num = @round_num and h.heat = @heat" & _
                    " order by " & order_by & "cn.car_no"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pRoundCd)
        command.Parameters.AddWithValue("@round_num", pRoundNum)
        command.Parameters.AddWithValue("@heat", pHeat)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Returns lap times in seconds for one session, leaving out passings with error_flg set.
    ''' </summary>
    Public Function SelectSessionLapTimes(ByVal pSessionId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select cast(lap_time as real)/1000 lap_time, lap from session_d where session_id = @session_id and error_flg = 0 order by lap"
        command.Parameters.AddWithValue("@session_id", pSessionId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Reads one value from m_param as text. A missing key and a NULL value both return an empty
    ''' string.
    ''' </summary>
    Public Function GetParam(ByVal pKey As String) As String
        OpenDBReadOnly()
        Dim value As Object
        Using command As SQLiteCommand = _connection.CreateCommand()
            command.CommandText = "select value from m_param where key = @key"
            command.Parameters.AddWithValue("@key", pKey)
            value = command.ExecuteScalar()
            If value Is Nothing OrElse IsDBNull(value) Then
                Return ""
            End If
            Return value.ToString
        End Using
    End Function

    ''' <summary>
    ''' Returns the session_d row for one lap of one session, or an empty table.
    ''' </summary>
    Public Function SelectLapData(ByVal pSessionId As Integer, ByVal pLap As Integer) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select * from session_d where session_id = @session_id and lap = @lap"
        command.Parameters.AddWithValue("@session_id", pSessionId)
        command.Parameters.AddWithValue("@lap", pLap)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Counts the distinct transponders with a session started today. The inner query yields one
    ''' row per tp_no, and the outer count(*) counts those rows.
    ''' </summary>
    Public Function GetTodayDriverCount() As Integer
        OpenDBReadOnly()
        Using command As SQLiteCommand = _connection.CreateCommand()
            command.CommandText = "select count(*) cnt from (select count(*) from session_h where session_start_time > date('now','localtime') group by tp_no)"

            ' count(*) arrives from SQLite as a 64-bit integer, and CType narrows it to Integer.
            Return CType(command.ExecuteScalar(), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Counts sessions whose start time is later than today's date string in local time, which
    ''' includes every session started today.
    ''' </summary>
    Public Function GetTodaySessionCount() As Integer
        OpenDBReadOnly()
        Using command As SQLiteCommand = _connection.CreateCommand()
            command.CommandText = "select count(*) cnt from session_h where session_start_time > date('now','localtime');"
            Return CType(command.ExecuteScalar(), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Counts today's passing records in session_d, using the same date-string comparison on
    ''' rec_time.
    ''' </summary>
    Public Function GetTodayLapCount() As Integer
        OpenDBReadOnly()
        Using command As SQLiteCommand = _connection.CreateCommand()
            command.CommandText = "select count(*) cnt from session_d where rec_time > date('now','localtime')"
            Return CType(command.ExecuteScalar(), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Loads the practice overview with one row per transponder. Each row holds the session count,
    ''' total laps, and the lowest best, three-lap and average lap across its sessions in seconds. R
    ''' is set when any session has run_flg 1, and hide carries m_tp.data_hide.
    ''' </summary>
    Public Sub FillPracticeMainList(ByVal pDataTable As DataTable, ByVal pFilterKind As Integer, ByVal pClassName As String, ByVal pSince As String, ByVal pSecretMode As Boolean)

        Dim source_string = "select session_h.tp_no TPNum, m_tp.class Class, m_tp.driver_name Driver, m_tp.driver_name_sub driver_name_sub, m_tp.team Team" & _
            ", count(session_h.session_id) Run" & _
            ", sum(session_h.laps) Laps, cast(min( session_h.best_lap) as real)/1000 BestLap, cast(min( session_h.cont_best_lap) as real)/1000 Cont3" & _
            ", cast(min( session_h.ave_lap) as real)/1000 AveLap, case when max(run_flg)=1 then 'R' else '' end R, m_tp.data_hide hide" & _
            " from session_h left join m_tp on session_h.tp_no=m_tp.tp_no"
        Dim command As SQLiteCommand = _connection.CreateCommand

        Dim conditions As New List(Of String)
        ' pFilterKind 1 keeps only sessions with run_flg 1, and 2 keeps one class; pSince adds a
        ' lower bound on start time. Each condition binds its own parameter, and the list is
        ' joined with 'and' only when it is not empty.
        Select Case pFilterKind
            Case 1 ' R
                conditions.Add("session_h.run_flg = 1")
            Case 2 ' class
                conditions.Add("m_tp.class = @class_name")
                command.Parameters.AddWithValue("@class_name", pClassName)
        End Select

        If pSince <> "" Then
            conditions.Add("session_h.session_start_time > @since")
            command.Parameters.AddWithValue("@since", pSince)
        End If

        Dim where_string As String = ""
        If 0 < conditions.Count Then where_string = " where " & String.Join(" and ", conditions)

        Dim result_string As String = source_string & where_string & " group by session_h.tp_no order by BestLap"
        ' Secret mode wraps the grouped query and drops rows whose hide flag is set. A NULL flag,
        ' as for a transponder without an m_tp row, counts as visible.
        If pSecretMode Then
            result_string = "select * from (" & result_string & ") where hide = 0 or hide is null"
        End If
        command.CommandText = result_string

        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Loads one transponder's practice sessions, optionally only those started after pSince. Times
    ''' are in seconds and RunTime is HH:MM:SS.
    ''' </summary>
    Public Sub FillPracticeSessions(ByVal pDataTable As DataTable, ByVal pTpNo As String, ByVal pSince As String)

        Dim command = _connection.CreateCommand
        Dim query As String = "select session_id, substr(session_start_time, 1,19) StartTime, laps Laps" & _
                ", substr(datetime(session_time/1000,'unixepoch'), -8,8) RunTime" & _
                ", cast(best_lap as real)/1000 BestLap, best_lap_at at" & _
                ", cast(cont_best_lap as real)/1000 Cont3, cast(ave_lap as real)/1000 AveLap, run_flg R" & _
                " from session_h where tp_no = @tp_no"
        command.Parameters.AddWithValue("@tp_no", pTpNo)
        If pSince <> "" Then
            query &= " and session_start_time > @since"
            command.Parameters.AddWithValue("@since", pSince)
        End If

        command.CommandText = query & " order by session_id"

        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Loads every passing of one practice session. Diff is the lap's gap to the session best in
    ''' seconds, so the best lap shows 0 and a lap_time of 0 gives NULL. AveLap and Cont3 are empty
    ''' columns.
    ''' </summary>
    Public Sub FillPracticeLaps(ByVal pDataTable As DataTable, ByVal pSessionId As Integer)

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select substr(datetime(d.pass_time/1000,'unixepoch'), -8,8) PassTime, d.lap Lap" & _
                ", substr(datetime(d.session_time/1000,'unixepoch'), -8,8) Time, cast(d.lap_time as real)/1000 LapTime" & _
                ", case when d.lap_time = 0 then null else cast(d.lap_time - h.best_lap as real)/1000 end Diff" & _
                ", d.hit Hit, d.strength Strength, case when d.error_flg=0 then 'OK' else 'NG' end Stat, '' AveLap, '' Cont3" & _
                " from session_d d, session_h h" & _
                " where d.session_id=h.session_id and d.session_id = @session_id" & _
                " order by lap"
        command.Parameters.AddWithValue("@session_id", pSessionId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Counts sessions per m_tp class, optionally leaving out sessions without a class.
    ''' </summary>
    Public Function SelectPracticeClassCounts(ByVal pSince As String, ByVal pDate As String, ByVal pExcludeEmpty As Boolean) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        Dim conditions As New List(Of String)
        If pExcludeEmpty Then conditions.Add("m_tp.class not null and m_tp.class<>''")
        ' A date in pDate takes precedence. pSince is used only when pDate is empty, and with both
        ' empty every session is counted.
        If pDate <> "" Then
            conditions.Add("date(session_h.session_start_time) = @sel_date")
            command.Parameters.AddWithValue("@sel_date", pDate)
        Else
            If pSince <> "" Then
                conditions.Add("session_start_time > @since")
                command.Parameters.AddWithValue("@since", pSince)
            End If
        End If
        Dim where_string As String = ""
        If 0 < conditions.Count Then where_string = " where " & String.Join(" and ", conditions)

        command.CommandText = "select m_tp.class, count(*) from session_h" & _
            " left join m_tp on session_h.tp_no=m_tp.tp_no" & _
            where_string & _
                " group by m_tp.class"
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Ranks practice drivers by best lap, one row per transponder. It uses the same
    ''' date-over-since precedence as SelectPracticeClassCounts, plus optional class and secret
    ''' filters. Here the secret filter runs before grouping, on the joined m_tp row.
    ''' </summary>
    Public Function SelectPracticeBestList(ByVal pSince As String, ByVal pDate As String, ByVal pClassName As String, ByVal pSecretMode As Boolean) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        Dim conditions As New List(Of String)
        If pDate <> "" Then
            conditions.Add("date(session_h.session_start_time) = @sel_date")
            command.Parameters.AddWithValue("@sel_date", pDate)
        Else
            If pSince <> "" Then
                conditions.Add("session_h.session_start_time > @since")
                command.Parameters.AddWithValue("@since", pSince)
            End If
        End If
        If pClassName <> "" Then
            conditions.Add("m_tp.class = @class_name")
            command.Parameters.AddWithValue("@class_name", pClassName)
        End If
        If pSecretMode Then
            conditions.Add("(m_tp.data_hide = 0 or m_tp.data_hide is null)")
        End If
        Dim where_string As String = ""
        If 0 < conditions.Count Then where_string = "where " & String.Join(" and ", conditions) & " "

        ' Sessions with zero laps become NULL before min(), so they cannot supply the best lap.
        command.CommandText = "select session_h.tp_no TPNum, m_tp.class Class" & _
                ", m_tp.driver_name Driver, count(session_h.session_id) Run" & _
                ", sum(session_h.laps) Laps" & _
                ", cast(min(case when session_h.laps=0 then null else session_h.best_lap end) as real)/1000 BestLap" & _
                ", case when max(run_flg)=1 then 'R' else '' end R" & _
                " from session_h" & _
                " left join m_tp on session_h.tp_no=m_tp.tp_no " & where_string & _
                "group by session_h.tp_no order by BestLap"
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists one transponder's sessions, with pDate taking precedence over pSince as in the other
    ''' practice queries. AveLap divides total time by laps, as in SelectDriverSessionHistory.
    ''' </summary>
    Public Function SelectPracticeDriverHistory(ByVal pTpNo As String, ByVal pSince As String, ByVal pDate As String) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        Dim query As String = "select session_start_time StartTime, cast(best_lap as real)/1000 BestLap" & _
                ", best_lap_at at, round(cast(session_time as real)/1000/laps, 3) AveLap from session_h" & _
                " where tp_no = @tp_no"
        command.Parameters.AddWithValue("@tp_no", pTpNo)
        If pDate <> "" Then
            query &= " and date(session_h.session_start_time) = @sel_date"
            command.Parameters.AddWithValue("@sel_date", pDate)
        Else
            If pSince <> "" Then
                query &= " and session_start_time > @since"
                command.Parameters.AddWithValue("@since", pSince)
            End If
        End If

        command.CommandText = query & " order by session_id"
        Return FillDataTable(command)
    End Function

    Public Function SelectTPInfo(ByVal pTpNo As String) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from m_tp where tp_no = @tp_no"
        command.Parameters.AddWithValue("@tp_no", pTpNo)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists every known transponder in number order. Secret shows '*' when data_hide is 1.
    ''' </summary>
    Public Function SelectTPList() As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select tp_no TPNum, class Class, driver_name Driver, case when data_hide=1 then '*' else '' end Secret from m_tp order by tp_no"
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Tells whether the transponder is entered in the event of pRaceIdent, counting m_entry rows
    ''' across every class.
    ''' </summary>
    Public Function IsExistTPN(ByVal pTPN As String, ByVal pRaceIdent As CRaceIdentify) As Boolean

        OpenDBReadOnly()
        Using command As SQLiteCommand = _connection.CreateCommand()
            command.CommandText = "select count(*) from m_entry e where e.event_id = @event_id and tp_no = @tp_no"
            command.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
            command.Parameters.AddWithValue("@tp_no", pTPN)
            Dim c As Integer = CType(command.ExecuteScalar(), Integer)
            ' The test is for exactly one row, so both no entry and two entries in different
            ' classes of the same event return False.
            Return c = 1
        End Using
    End Function

    Public Function SelectEntry(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pTpNo As String) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select * from m_entry where event_id = @event_id and class_id = @class_id and tp_no = @tp_no"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@tp_no", pTpNo)
        Return FillDataTable(command)
    End Function

    Public Function SelectEvent(ByVal pEventId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select * from m_event where id = @id"
        command.Parameters.AddWithValue("@id", pEventId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists all events with an id above 0, highest id first.
    ''' </summary>
    Public Function SelectEventsAll() As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select * from m_event where id > 0 order by id desc"
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Lists an event's classes by sort_order, with id breaking ties.
    ''' </summary>
    Public Function SelectClasses(pEventId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select * from m_class where event_id = @event_id order by sort_order, id"
        command.Parameters.AddWithValue("@event_id", pEventId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Refills the caller's table with a class's entries sorted by memo, then by name.
    ''' </summary>
    Public Sub FillEntriesByNameOrder(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer)

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from m_entry where event_id = @event_id and class_id = @class_id order by driver_memo, driver_name "
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Refills the caller's table with a class's entries for one round type, sorted by heat and car
    ''' number. RoundPrefix selects which set of columns is read, for example qf_heat and qf_car_no
    ''' for rcQF.
    ''' </summary>
    Public Sub FillEntriesByHeatOrder(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As CDecoder_Base.RoundCdType)

        Dim prefix As String = RoundPrefix(pRoundCd)
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select id, event_id, class_id, " & prefix & "_heat, " & prefix & "_car_no, tp_no, driver_name, driver_memo, driver_team from m_entry" & _
                                   " where event_id = @event_id and class_id = @class_id order by " & prefix & "_heat, " & prefix & "_car_no "
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Lists the distinct heat names of a class for one round type.
    ''' </summary>
    Public Sub FillEntryHeatNames(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As CDecoder_Base.RoundCdType, Optional ByVal pPlainOrder As Boolean = False)

        Dim prefix As String = RoundPrefix(pRoundCd)
        Dim sortKeyHeatName As String
        If pPlainOrder Then
            sortKeyHeatName = prefix & "_heat"
        Else
            ' Unless pPlainOrder is set, heats are sorted by the number that starts at the fifth
            ' character of the name. A name like Heat2 then comes before Heat10, although as text
            ' it would follow it.
            sortKeyHeatName = "cast(substr(" & prefix & "_heat, 5) as int)"
        End If
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select " & prefix & "_heat" & _
                                   " from m_entry where event_id = @event_id and class_id = @class_id group by " & prefix & "_heat order by " & sortKeyHeatName
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Refills the caller's table with the entries of one heat for a round type, ordered by that
    ''' round's car number.
    ''' </summary>
    Public Sub FillEntriesByHeat(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As CDecoder_Base.RoundCdType, ByVal pHeatName As String)

        Dim prefix As String = RoundPrefix(pRoundCd)
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from m_entry" & _
                                   " where event_id = @event_id and class_id = @class_id and " & prefix & "_heat = @heat" & _
                                   " order by " & prefix & "_car_no"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@heat", pHeatName)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Refills the caller's table with a class's entries in their stored order for a round type,
    ''' with id breaking ties.
    ''' </summary>
    Public Sub FillEntriesByOrderColumn(ByVal pDataTable As DataTable, ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As CDecoder_Base.RoundCdType)

        Dim prefix As String = RoundPrefix(pRoundCd)
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select * from m_entry" & _
                                   " where event_id = @event_id and class_id = @class_id" & _
                                   " order by " & prefix & "_order asc, id"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        FillDataTableInto(command, pDataTable)
    End Sub

    ''' <summary>
    ''' Ranks a class's entries by their results in round type pSrcRoundCd. Every entry appears
    ''' whether or not it has a result, and id breaks ties.
    ''' </summary>
    Public Function SelectEntryOrderRanking(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pSrcRoundCd As Integer, pKind As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        Select Case pKind
            Case 0 ' Fastest
                ' Entries without a result_best row get 999999 in place of the missing lap, so
                ' they sort after every real lap time.
                command.CommandText = "select * from" &
                   " (select id, m.tp_no, case when best_lap is null then 999999 else best_lap end best_lap from" &
                   " (select id, tp_no from m_entry where event_id = @event_id and class_id = @class_id) as m" &
                   " left join" &
                   " (select * from result_best where event_id = @event_id and class_id = @class_id and round_cd = @round_cd) as bl" &
                   " on m.tp_no=bl.tp_no)" &
                   " order by best_lap is null asc, best_lap asc, id"
            Case 1 ' Cont3
                command.CommandText = "select * from" & _
                   " (select id, m.tp_no, case when cont_best_lap is null then 999999 else cont_best_lap end cont_best_lap from" & _
                   " (select id, tp_no from m_entry where event_id = @event_id and class_id = @class_id) as m" & _
                   " left join" & _
                   " (select * from result_best where event_id = @event_id and class_id = @class_id and round_cd = @round_cd) as bl" & _
                   " on m.tp_no=bl.tp_no)" & _
                   " order by cont_best_lap is null asc, cont_best_lap asc, id"
            Case 2 ' G Lap
                command.CommandText = "select * from" & _
                   " (select id, m.tp_no, case when cont2_best_lap is null then 999999 else cont2_best_lap end cont2_best_lap from" & _
                   " (select id, tp_no from m_entry where event_id = @event_id and class_id = @class_id) as m" & _
                   " left join" & _
                   " (select * from result_best where event_id = @event_id and class_id = @class_id and round_cd = @round_cd) as bl" & _
                   " on m.tp_no=bl.tp_no)" & _
                   " order by cont2_best_lap is null asc, cont2_best_lap asc, id"
            Case 3 ' final
                ' For the final ranking, missing laps become -1 and missing time becomes 0, so
                ' entries without a result come after those with laps when laps are sorted in
                ' descending order.
                command.CommandText = "select * from" & _
                   " (select id, m.tp_no, case when laps is null then -1 else laps end laps, case when best_time is null then 0 else best_time end session_time from" & _
                   " (select id, tp_no from m_entry where event_id = @event_id and class_id = @class_id) as m" & _
                   " left join" & _
                   " (select tp_no, best_time_laps laps, best_time from result_best where event_id = @event_id and class_id = @class_id and round_cd = @round_cd) as br" & _
                   " on m.tp_no=br.tp_no)" & _
                   " order by laps desc, session_time, id"
        End Select

        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        command.Parameters.AddWithValue("@round_cd", pSrcRoundCd)
        Return FillDataTable(command)
    End Function

    Public Function SelectEntryById(ByVal pId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select * from m_entry where id = @id"
        command.Parameters.AddWithValue("@id", pId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' ドライバー検索(サジェスト用)
    ''' </summary>
    ''' <param name="pTpNo">TP#</param>
    ''' <param name="pDriverName">ドライバー名</param>
    ''' <param name="pDriverSub">メモ</param>
    ''' <param name="pDriverTeam">チーム名</param>
    ''' <returns>データテーブル</returns>
    Public Function SuggestDrivers(ByVal pTpNo As String, ByVal pDriverName As String, ByVal pDriverSub As String, ByVal pDriverTeam As String, Optional pHideDeleted As Boolean = True) As DataTable

        ' Each search field that is filled in adds one condition and its parameter. The
        ' transponder must match exactly, while name, memo and team are prefix matches: a name of
        ' 'Sa' becomes the pattern 'Sa%'.
        Dim whereClause As String = ""
        Dim command As SQLiteCommand = _connection.CreateCommand
        If pTpNo <> "" Then
            whereClause &= " and e.tp_no = @tp_no "
            command.Parameters.AddWithValue("@tp_no", pTpNo)
        End If
        If pDriverName <> "" Then
            whereClause &= " and e.driver_name like @driver_name "
            command.Parameters.AddWithValue("@driver_name", pDriverName & "%")
        End If
        If pDriverSub <> "" Then
            whereClause &= " and e.driver_memo like @driver_memo "
            command.Parameters.AddWithValue("@driver_memo", pDriverSub & "%")
        End If
        If pDriverTeam <> "" Then
            whereClause &= " and e.driver_team like @driver_team "
            command.Parameters.AddWithValue("@driver_team", pDriverTeam & "%")
        End If

        Dim hideDeleted As String = ""
        ' hidden is 1 when the combination of transponder, name, memo and team has a row in
        ' m_suggest_hide. With pHideDeleted only combinations without such a row are kept;
        ' otherwise all are returned with the flag. Grouping on the four fields merges the same
        ' driver across events, and the inner joins drop entries whose class or event row is
        ' missing.
        If pHideDeleted Then hideDeleted = " and h.tp_no is null"

        command.CommandText = "select e.driver_name, e.driver_memo, e.driver_team, e.tp_no, max(case when h.tp_no is null then 0 else 1 end) hidden from m_entry e join m_class c" & _
                " on e.event_id = c.event_id and e.class_id = c.id" & _
                " join m_event ev on e.event_id = ev.id" & _
                " left join m_suggest_hide h on h.tp_no = e.tp_no and h.driver_name = e.driver_name and h.driver_memo = e.driver_memo and h.driver_team = e.driver_team" & _
                " where 1 = 1" & whereClause & hideDeleted & _
                " group by e.driver_name, e.driver_memo, e.driver_team, e.tp_no order by e.driver_memo, e.driver_name;"
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' グリッドの並び順を返す
    ''' </summary>
    ''' <param name="pEventId">イベントID</param>
    ''' <returns>データテーブル</returns>
    Public Function SelectFinalOrder(pEventId As Integer) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand
        ' Returns the grid positions of an event, ordered by column, then row.
        command.CommandText = "select class_id, heat, col, row from m_final_order where event_id = @event_id order by col, row"
        command.Parameters.AddWithValue("@event_id", pEventId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    '''　スケジュールを返す
    ''' </summary>
    ''' <param name="pEventId">イベントID</param>
    ''' <returns>データテーブル</returns>
    Public Function SelectSchedule(pEventId As Integer) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand
        ' Returns the schedule rows of an event in seq order.
        command.CommandText = "select seq, row_type, round_cd, round_num, class_id, heat, disp_name, duration_min, start_time from m_schedule where event_id = @event_id order by seq"
        command.Parameters.AddWithValue("@event_id", pEventId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    '''　スケジュール設定を返す
    ''' </summary>
    ''' <param name="pEventId">イベントID</param>
    ''' <returns>データテーブル</returns>
    Public Function SelectScheduleConf(pEventId As Integer) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select interchange_min, event_fingerprint from m_schedule_conf where event_id = @event_id"
        command.Parameters.AddWithValue("@event_id", pEventId)
        Return FillDataTable(command)
    End Function

    Public Function SelectLapCheckDrivers(ByVal pEventId As Integer, ByVal pClassId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand
        ' Lists each transponder with at least one session in the class, once, with its entry
        ' details. The left join keeps transponders that have no m_entry row, with empty names.
        command.CommandText = "select h.tp_no TPN, m.driver_name DriverName, driver_memo DriverMemo, driver_team Team" & _
            " from (select tp_no, event_id, class_id from session_h where event_id = @event_id and class_id = @class_id group by tp_no, event_id, class_id) h" & _
            " left join m_entry m on h.event_id = m.event_id and h.class_id = m.class_id and h.tp_no = m.tp_no"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        Return FillDataTable(command)
    End Function

    Public Function SelectLapCheckSessions(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pTpNo As String) As DataTable
        Dim command As SQLiteCommand = _connection.CreateCommand
        ' Shows every session of a transponder in a class, deleted ones included, with their
        ' delete_flg. Round joins a label from round_cd (0 CP, 1 QF, 2 Final) to round_num, so
        ' round_cd 1 with round_num 2 shows 'QF 2'. Laps and RunTime show the adjusted value with
        ' the adjustment in brackets: 10 laps with lap_adjust -1 shows '9 (-1)'.
        command.CommandText = "select session_id, round||round_num Round, round_cd, heat Heat, laps||' ('||lap_adjust||')' Laps" & _
                          ", substr(datetime(session_time/1000,'unixepoch'), -8,8)|| '.' || substr(substr(session_time, -3,3)||'00', 1,3)||' ('||time_adjust||')' RunTime" & _
                          ", cast(best_lap as real)/1000 BestLap, cast(cont_best_lap as real)/1000 C3LBest, cast(cont2_best_lap as real)/1000 GLBest, R" & _
                          ", lap_adjust, time_adjust, delete_flg" & _
                     " from (select session_id, case when round_cd = 0 then 'CP ' when round_cd = 1 then 'QF ' when round_cd = 2 then 'Final ' end round" & _
                     ", round_cd, round_num, heat, (laps + lap_adjust) laps, lap_adjust, (session_time + time_adjust*1000) session_time, time_adjust" & _
                     ", best_lap, cont_best_lap, cont2_best_lap, run_flg R, delete_flg" & _
                     " from session_h where tp_no = @tp_no and event_id = @event_id and class_id = @class_id order by round_cd, round_num, heat)"
        command.Parameters.AddWithValue("@tp_no", pTpNo)
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Maps a round type to the column prefix used in m_entry. Any other value returns an empty
    ''' string.
    ''' </summary>
    Private Function RoundPrefix(pRoundCd As CDecoder_Base.RoundCdType) As String
        Select Case pRoundCd
            Case CDecoder_Base.RoundCdType.rcCP
                Return "cp"
            Case CDecoder_Base.RoundCdType.rcQF
                Return "qf"
            Case CDecoder_Base.RoundCdType.rcFinal
                Return "final"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Lists a class's entries for a round type, with that round's car number and heat columns
    ''' renamed to car_no and heat. Callers then read the same column names whatever the round.
    ''' </summary>
    Public Function SelectEntryHeatList(ByVal pEventId As Integer, ByVal pClassId As Integer, ByVal pRoundCd As CDecoder_Base.RoundCdType) As DataTable

        Dim prefix As String = RoundPrefix(pRoundCd)

        Dim command As SQLiteCommand = _connection.CreateCommand
        command.CommandText = "select id, driver_name, tp_no, " & prefix & "_car_no car_no, " & prefix & "_heat heat" & _
                                   " from m_entry where event_id = @event_id and class_id = @class_id order by " & prefix & "_heat, " & prefix & "_car_no, id"
        command.Parameters.AddWithValue("@event_id", pEventId)
        command.Parameters.AddWithValue("@class_id", pClassId)
        Return FillDataTable(command)
    End Function

    ''' <summary>
    ''' Returns a class's name, or an empty string when the class does not exist or its name is
    ''' NULL.
    ''' </summary>
    Public Function GetClassName(ByVal pEventId As Integer, ByVal pClassId As Integer) As String
        OpenDBReadOnly()
        Dim value As Object
        Using command As SQLiteCommand = _connection.CreateCommand()
            command.CommandText = "select class_name from m_class where event_id = @event_id and id = @class_id"
            command.Parameters.AddWithValue("@event_id", pEventId)
            command.Parameters.AddWithValue("@class_id", pClassId)
            value = command.ExecuteScalar()
            If value Is Nothing OrElse IsDBNull(value) Then
                Return ""
            End If
            Return value.ToString
        End Using
    End Function

    ''' <summary>
    ''' Returns every passing of a session for checking, as a new table. It matches FillPracticeLaps
    ''' except that Time includes milliseconds.
    ''' </summary>
    Public Function SelectLapCheckLaps(ByVal pSessionId As Integer) As DataTable

        Dim command As SQLiteCommand = _connection.CreateCommand()
        command.CommandText = "select substr(datetime(d.pass_time/1000,'unixepoch'), -8,8) PassTime, d.lap Lap" & _
            ", substr(datetime(d.session_time/1000,'unixepoch'), -8,8)|| '.' || substr(substr(d.session_time, -3,3)||'00', 1,3) Time, cast(d.lap_time as real)/1000 LapTime" & _
            ", case when d.lap_time = 0 then null else cast(d.lap_time - h.best_lap as real)/1000 end Diff" & _
            ", d.hit Hit, d.strength Strength, case when d.error_flg=0 then 'OK' else 'NG' end Stat" & _
            " from session_d d, session_h h" & _
            " where d.session_id=h.session_id and d.session_id = @session_id" & _
            " order by lap"
        command.Parameters.AddWithValue("@session_id", pSessionId)
        Return FillDataTable(command)
    End Function

    ' メールの宛先は指定されたSessionIDのファンのMailAdd
    ' セッションIDが0の場合は設定ファイルからメールの宛先を取得
    ' 戻り値 メールアドレス
    Public Function GetMailTo(ByVal pSessionID As Integer) As String
        Dim MailAdd As String = ""
        GetMailTo = ""

        ' Only practice mode looks up an address; race mode and any other mode return an empty
        ' string.
        Select Case AppMode
            Case AppModeType.amPractice
                ' mine mode
                If pSessionID = 0 Then
                    GetMailTo = My.Settings.mailAddress
                    Exit Function
                End If

                Dim dt As New DataTable
                Dim query As String
                query = "select m_tp.mail_add" & _
                    " MailAdd from session_h left join m_tp on session_h.tp_no=m_tp.tp_no" & _
                    " where session_h.session_id =" & pSessionID.ToString

                ' The session id is written into the SQL as digits, and the adapter runs on the
                ' shared connection.
                Dim da As New SQLiteDataAdapter(query, _connection)
                da.Fill(dt)
                ' An address is used only when the session matches exactly one row. The left join
                ' yields an empty value when the transponder has no m_tp row.
                If dt.Rows.Count = 1 Then
                    MailAdd = dt.Rows(0)("MailAdd").ToString()
                Else
                    MailAdd = ""
                End If

                da.Dispose()
                dt.Dispose()

            Case AppModeType.amRace
                ' race mode
            Case Else
        End Select
        GetMailTo = MailAdd
    End Function

    ' メール本文のヘッダー部を作成する
    ' 引数  pSessionID  セッションID(0の場合はダミーのヘッダーを作成)
    ' 戻り値 メール本文のヘッダー部
    Public Function GetLapHeader(ByVal pSessionID As Integer) As String
        ' Builds the header of the lap mail for a practice session. It shows transponder, class,
        ' driver, start time and the best, three-lap and average laps, then an optional pace
        ' forecast and class ranking. Race mode produces only the final line break.
        Dim strBody As String = ""

        GetLapHeader = ""

        Select Case AppMode
            Case AppModeType.amPractice
                ' mine mode
                Dim query As String
                Dim da As SQLiteDataAdapter
                Dim dt As New DataTable


                ' Session 0 produces a fixed sample header filled with placeholder values.
                If pSessionID = 0 Then
                    strBody = "TP Num: #XXXXXXX" & vbNewLine & _
                        "Class: XXXXXXX" & vbNewLine & _
                        "Driver: XXXX XXXXXX" & vbNewLine & _
                        "Start Time: 2012-10-10 00:00:00" & vbNewLine & _
                        "Best Lap: XXX.XXX (XXX)" & vbNewLine & _
                        "Cont3 Lap: XXX.XXX" & vbNewLine & _
                        "Ave Lap: XXX.XXX" & vbNewLine & _
                        "Forecast Pace:" & vbNewLine & _
                        " 3min: 00L 3:00.0" & vbNewLine & _
                        " 5min: 00L 5:00.0" & vbNewLine & _
                        " 8min: 00L 8:00.0" & vbNewLine & _
                        vbNewLine
                Else
                    query = "select session_h.tp_no TPNum, m_tp.class" & _
                        " Class, m_tp.driver_name Driver" & _
                        ", substr(session_h.session_start_time, 0, 20) StartTime" & _
                        ", round(cast(session_h.best_lap as real)/1000, 3)" & _
                        " BestLap" & _
                        ", session_h.best_lap_at BestLapAt" & _
                        ", round(cast(session_h.cont_best_lap as real)/1000, 3) Cont3" & _
                        ", session_h.cont_best_lap_at Cont3At, round(cast(session_h.ave_lap as real)/1000" & _
                        ", 3) AveLap from session_h left join" & _
                        " m_tp on session_h.tp_no=m_tp.tp_no where session_h.session_id =" & pSessionID.ToString

                    da = New SQLiteDataAdapter(query, _connection)
                    da.Fill(dt)
                    Dim AveLapString As String = ""
                    ' AveLapString stays empty when AveLap is NULL, and becomes 999.999 when the
                    ' query does not return exactly one row.
                    If 1 = dt.Rows.Count Then
                        If Not IsDBNull(dt.Rows(0)("AveLap")) Then AveLapString = CDbl((dt.Rows(0)("AveLap"))).ToString("0.000")
                    Else
                        AveLapString = "999.999"
                    End If
                    ' The three-lap range is printed as the starting lap and the lap two later, so
                    ' Cont3At 4 gives '(4-6)'.
                    strBody = "TP Num: #" & dt.Rows(0)("TPNum").ToString() & vbNewLine & _
                        "Class: " & dt.Rows(0)("Class").ToString() & vbNewLine & _
                        "Driver: " & dt.Rows(0)("Driver").ToString() & vbNewLine & _
                        "Start Time: " & dt.Rows(0)("StartTime").ToString() & vbNewLine & _
                        "Best Lap: " & CDbl((dt.Rows(0)("BestLap"))).ToString("0.000") & " (" & dt.Rows(0)("BestLapAt").ToString() & ")" & vbNewLine & _
                        "Cont3 Lap: " & CDbl((dt.Rows(0)("Cont3"))).ToString("0.000") & " (" & dt.Rows(0)("Cont3At").ToString() & "-" & (dt.Rows(0)("Cont3At") + 2).ToString() & ")" & vbNewLine & _
                        "Ave Lap: " & AveLapString & vbNewLine

                    ' The forecast block is written only when at least one of the 3, 5, 8 or 10
                    ' minute settings is on and AveLap is present. Each line shows the lap count
                    ' and the overrun past the full minutes.
                    If My.Settings.expectedTime3 Or My.Settings.expectedTime5 Or My.Settings.expectedTime8 Or My.Settings.expectedTime10 Then
                        If Not TypeOf (dt.Rows(0)("AveLap")) Is DBNull Then
                            strBody &= "Forecast Pace:" & vbNewLine
                            If My.Settings.expectedTime3 Then strBody &= "  3min: " & CalcExpPaceLap(3, CDbl(dt.Rows(0)("AveLap"))).ToString() & "L 3:" & CalcExpPaceTime(3, CDbl(dt.Rows(0)("AveLap"))).ToString("00.0") & vbNewLine
                            If My.Settings.expectedTime5 Then strBody &= "  5min: " & CalcExpPaceLap(5, CDbl(dt.Rows(0)("AveLap"))).ToString() & "L 5:" & CalcExpPaceTime(5, CDbl(dt.Rows(0)("AveLap"))).ToString("00.0") & vbNewLine
                            If My.Settings.expectedTime8 Then strBody &= "  8min: " & CalcExpPaceLap(8, CDbl(dt.Rows(0)("AveLap"))).ToString() & "L 8:" & CalcExpPaceTime(8, CDbl(dt.Rows(0)("AveLap"))).ToString("00.0") & vbNewLine
                            If My.Settings.expectedTime10 Then strBody &= "  10min: " & CalcExpPaceLap(10, CDbl(dt.Rows(0)("AveLap"))).ToString() & "L 10:" & CalcExpPaceTime(10, CDbl(dt.Rows(0)("AveLap"))).ToString("00.0") & vbNewLine
                        End If
                    End If

                    ' With lapMailClassResult set, today's class ranking from GetClassResult is
                    ' appended.
                    If My.Settings.lapMailClassResult Then strBody &= GetClassResult(dt.Rows(0)("Class").ToString())
                    da.Dispose()
                    dt.Dispose()
                End If

            Case AppModeType.amRace
                ' race mode
        End Select

        ' A line break closes the header in every mode.
        strBody &= vbNewLine

        GetLapHeader = strBody
    End Function

    ' メール本文予想ペースラップ
    ' 入力　pRaceTime　レース時間
    '       pAveTime   平均ラップ
    ' 戻り値　ペースラップ
    Private Function CalcExpPaceLap(ByVal pRaceTime As Integer, ByVal pAveTime As Double) As Integer
        ' Laps completed when the race time runs out at the given average: floor of race seconds
        ' over the average, plus one. For 5 minutes at 20.0 s, 300 / 20 = 15, so 16 laps; at 23.4
        ' s, 300 / 23.4 = 12.8, so 13 laps. The SQL forecast in FillTimingBoardMain uses the same
        ' formula.
        Return CInt(Math.Floor(pRaceTime * 60 / pAveTime) + 1)
    End Function

    ' メール本文予想ペースラップタイム
    ' 入力　pRaceTime レース時間
    '       pAveTime   平均ラップ
    ' 戻り値　ペースラップタイム
    Private Function CalcExpPaceTime(ByVal pRaceTime As Integer, ByVal pAveTime As Double) As Double
        ' Seconds by which that lap count overruns the race time: laps times average, minus race
        ' seconds. For 5 minutes at 23.4 s that is 13 * 23.4 - 300 = 4.2, printed in the header as
        ' 5:04.2.
        Return CInt(Math.Floor(pRaceTime * 60 / pAveTime) + 1) * pAveTime - pRaceTime * 60
    End Function

    ' メール本文のラップ部分を作成する
    ' 引数 pSessionID  セッションID(0の場合はダミーのボディを作成)
    ' 戻り値 ラップ部分
    Public Function GetLapBody(ByVal pSessionID As Integer) As String
        ' Builds the lap list of the mail body for a practice session: one line per passing with
        ' lap number, elapsed time and lap time, then a footer line. Race mode returns only the
        ' heading line.
        Dim strBody As String = "--- Lap Time ---" & vbNewLine

        GetLapBody = ""

        Select Case AppMode
            Case AppModeType.amPractice
                ' mine mode
                If pSessionID = 0 Then
                    ' Session 0 returns a fixed sample without the heading line and leaves the
                    ' method at once.
                    GetLapBody = "LAP 001  00:00.000   0.000" & vbNewLine & _
                        "LAP 002  00:00.000   0.000" & vbNewLine & _
                        "LAP 003  00:00.000   0.000" & vbNewLine & _
                        "LAP 004  00:00.000   0.000" & vbNewLine & _
                        "LAP 005  00:00.000   0.000" & vbNewLine & _
                        vbCr & _
                        "----- Race Management Practice -----"
                    Exit Function
                End If
                Dim query As String
                Dim da As SQLiteDataAdapter
                Dim dt As New DataTable
                Dim i As Integer

                query = "select substr(datetime(d.pass_time/1000,'unixepoch'), -8,8) PassTime, d.lap Lap" & _
                                        ", substr(datetime(d.session_time/1000,'unixepoch'), -8,8)|| '.' || substr(substr(d.session_time, -3,3)||'00', 1,3) SessionTime" & _
                                        ", cast(d.lap_time as real)/1000 LapTime" & _
                                        ", case when d.lap_time = 0 then null else cast(d.lap_time - h.best_lap as real)/1000 end Diff" & _
                                        ", d.hit Hit, d.strength Strength, case when d.error_flg=0 then 'OK' else 'NG' end Stat" & _
                                        " from session_d d, session_h h where d.session_id=h.session_id and d.session_id=" & pSessionID.ToString & _
                                        " order by lap"

                da = New SQLiteDataAdapter(query, _connection)
                da.Fill(dt)
                ' The loop starts at index 1, so the first row in lap order is not printed.
                For i = 1 To dt.Rows.Count - 1
                    ' Substring(3) drops the hours from the elapsed time, so 00:02:05.345 is
                    ' printed as 02:05.345.
                    strBody &= "LAP " & CInt((dt.Rows(i)("Lap"))).ToString("000") & "  " & dt.Rows(i)("SessionTime").ToString().Substring(3) & "  " & CDbl((dt.Rows(i)("LapTime"))).ToString("0.000")
                    If 0 <> i Then
                        ' A Diff of 0 means the lap equals the session's best lap and is marked
                        ' BL. Passings with error_flg set are marked NG.
                        If CDbl((dt.Rows(i)("Diff"))) = 0 Then strBody &= "  -- BL --"
                        If dt.Rows(i)("Stat") = "NG" Then strBody &= "  -- NG --"
                    End If
                    strBody &= vbNewLine
                Next
                strBody &= vbNewLine & "----- sytenix's Practice -----" & vbNewLine & " https://www.sytenix.com"
                da.Dispose()
                dt.Dispose()

            Case AppModeType.amRace
                ' race mode
            Case Else
        End Select

        GetLapBody = strBody
    End Function

    ''' <summary>
    ''' Ranks today's visible drivers of one class by their best lap of the day, one line per
    ''' transponder. An empty class name returns an empty string.
    ''' </summary>
    Public Function GetClassResult(ByVal pClassName As String) As String
        Dim query As String
        Dim da As SQLiteDataAdapter
        Dim dt As New DataTable
        Dim ClassResult As String = ""

        If pClassName <> "" Then
            ClassResult = vbNewLine & "--- Class Result (" & pClassName & ") ---" & vbNewLine
            ' Only m_tp rows whose data_hide is exactly 0 are listed. A NULL flag therefore hides
            ' the driver here, while the secret-mode queries above treat NULL as visible.
            query = "select h.best_lap, m.driver_name, m.team" & _
                " from (select tp_no, min(best_lap) best_lap from session_h" & _
                " where session_start_time > date('now','localtime') group by tp_no" & _
                " ) h, m_tp m where h.tp_no=m.tp_no and m.data_hide=0" & _
                " and m.class=@class_name order by best_lap"

            da = New SQLiteDataAdapter(query, _connection)
            da.SelectCommand.Parameters.AddWithValue("@class_name", pClassName)
            da.Fill(dt)
            For i = 0 To dt.Rows.Count - 1
                Dim dr As DataRow = dt.Rows(i)
                ' Positions count from P1 in query order, and best_lap is converted from
                ' milliseconds: 23456 prints as 'P1 23.456', followed by name and team.
                ClassResult &= "P" & (i + 1).ToString() & " " & CDbl(dr("best_lap") / 1000).ToString("0.000") & " " & dr("driver_name").ToString() & " " & dr("team").ToString() & vbNewLine
            Next
            da.Dispose()
            dt.Dispose()
        End If
        Return ClassResult
    End Function
End Class
