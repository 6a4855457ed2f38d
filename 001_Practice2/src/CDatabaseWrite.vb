' Writes to and maintains the SQLite database used in practice or race mode, apart from the
' reading side. Open must run first: it creates the file and schema when missing, then runs the
' version ladder that adds later tables and columns. Most public methods follow one pattern: take
' LockObj, call OpenDB_TRS to open the shared connection if needed and issue BEGIN, run
' parameterised commands, then call CloseDB_TRC in a Finally block to COMMIT while leaving the
' connection open until Shutdown. UpdateSessionH, GetSeq, WriteSessionH, WriteSessionD and the two
' GetDriverInfo methods take no lock and open nothing, so the caller must hold LockObj and have
' the connection open. Race results flow from session_h into result_best through
' SummarizeResultBest and its private helpers.
Imports System.Data.SQLite

''' <summary>
''' Write processing to DB, kept apart from the reading functions in CDatabaseRead.
''' </summary>
Public Class CDatabaseWrite

    ''' <summary>
    ''' Mode given to the constructor. It picks the database file name, and it decides which
    ''' mode-specific tables CreateTables builds and which version steps touch the race tables.
    ''' </summary>
    Private _appMode As Integer = -1
    Public ReadOnly Property AppMode As Integer
        Get
            Return _appMode
        End Get
    End Property
    ''' <summary>
    ''' Base file name without extension. ".db" is appended for the connection string, for the
    ''' existence check in Open and for the backup copy. Only the practice and race modes set it.
    ''' </summary>
    Private DBFileName As String
    ''' <summary>
    ''' A single connection shared by every method for the life of the instance. OpenDB and
    ''' OpenDBNew open it lazily, and only Shutdown closes it because CloseDB does nothing. All
    ''' commands from all threads run on it, so LockObj is what serialises its use.
    ''' </summary>
    Private _connection As New SQLiteConnection
    Private ReadOnly Property Connection As SQLiteConnection
        Get
            Return _connection
        End Get
    End Property
    ''' <summary>
    ''' True only between a BEGIN issued by TrStart and the next COMMIT that succeeds. It is
    ''' cleared on every open, committed transaction and Shutdown.
    ''' </summary>
    Private _inTransaction As Boolean = False   ' Set True in TrStart
    ''' <summary>
    ''' Public so callers can hold it around the methods that lock nothing themselves, such as
    ''' GetSeq and WriteSessionH. SyncLock is re-entrant for the same thread, so a caller already
    ''' holding it can still call the locked public methods without deadlocking.
    ''' </summary>
    Public ReadOnly LockObj As Object = New Object


    ''' <summary>
    ''' Maps the mode to a file name. A mode other than practice or race leaves DBFileName unset.
    ''' Open reads the mode again later to decide which tables to create.
    ''' </summary>
    Public Sub New(pMode As Integer)
        _appMode = pMode
        Select Case AppMode
            Case CDecoder_Base.AppModeType.amPractice
                DBFileName = "lap2"                 ' Practice
            Case CDecoder_Base.AppModeType.amRace
                DBFileName = "race2"                ' Race
        End Select
    End Sub


    ''' <summary>
    ''' Exception Log
    ''' </summary>
    Private Sub PostExceptionLog(pFunctionName As String, pErrorMsg As String)
        ' Appends one line per call to a log file relative to the working directory. Any existing
        ' content is kept. The ASCII encoding turns characters outside ASCII in messages into
        ' question marks. A failure while writing the log is not caught here and reaches the
        ' caller.
        My.Computer.FileSystem.WriteAllText("Exception-mDB_PassData.log", Now.ToString + " " + pFunctionName + " " + pErrorMsg + vbCrLf, True, System.Text.Encoding.ASCII)
    End Sub


    ''' <summary>
    ''' Open Database(Existing DB).
    ''' </summary>
    Private Sub OpenDB()
        ' Busy Timeout=3000 makes SQLite wait up to three seconds for a lock held by another
        ' connection before it reports busy. The string ends with a semicolon so that the
        ' New=False or New=True option can be appended directly after it.
        Dim tConString As String = "Version=3;Compress=True;Pooling=True;JournalMode=Persist;Busy Timeout=3000;Password=YOUR_DB_PASSWORD;Data Source=" & DBFileName & ".db;"
        Try
            ' The open runs only when the connection is not already open, so each public method
            ' can call OpenDB cheaply. The flag reset happens only on a real open, because a
            ' freshly opened connection cannot carry a transaction.
            If _connection.State <> ConnectionState.Open Then
                _connection.ConnectionString = tConString & "New=False"
                ' SetPassword has to be called before Open for the provider to apply it to the
                ' encrypted file.
                _connection.SetPassword("YOUR_DB_PASSWORD")
                _connection.Open()
                _inTransaction = False
            End If
        Catch ex As SQLiteException
            ' A failed open is only logged. The connection stays closed, and the next command run
            ' on it raises an exception in whichever method issued it.
            PostExceptionLog("CDatabase_PassData.OpenDB()", ex.Message & " " & DBFileName & ".db")
        End Try
    End Sub


    ''' <summary>
    ''' Open Database(Existing DB) and Start Transaction.
    ''' </summary>
    Public Sub OpenDB_TRS()
        ' Transactionありのオープン
        OpenDB()
        ' Every write path pairs this with CloseDB_TRC in its Finally block, so the transaction
        ' started here is committed on return, including when an exception is thrown.
        TrStart()
    End Sub


    ''' <summary>
    ''' Open Database(New DB or Existing DB). Error if new DB (with old ver) has many cols.
    ''' </summary>
    Public Sub Open()

        ' Lock Object and Synchronous Reading
        SyncLock LockObj

            ' The existence check uses the same relative file name as the connection string. It
            ' decides whether the file is opened as it is or created with the full schema.
            If System.IO.File.Exists(DBFileName & ".db") Then
                ' Practice DB Exists
                OpenDB()
                ' Brings an older file up to the current schema. It runs outside any transaction,
                ' so each ALTER or CREATE commits on its own as soon as it runs.
                UpdateTables()
            Else
                ' Not Exists >> Create tables
                OpenDBNew()
                ' CreateTables builds the current schema and records DBVer 127. The UpdateTables
                ' call that follows therefore finds every step already applied and changes
                ' nothing.
                CreateTables()
                UpdateTables()
            End If

        End SyncLock

    End Sub


    ''' <summary>
    ''' Open Database(New Mode). If DB already exists, data will be lost.   
    ''' </summary>
    Private Sub OpenDBNew()
        ' Open new DB
        Dim tConString As String = "Version=3;Compress=True;Pooling=True;JournalMode=Persist;Busy Timeout=3000;Password=YOUR_DB_PASSWORD;Data Source=" & DBFileName & ".db;"
        Try
            If _connection.State <> ConnectionState.Open Then
                ' New=True asks the provider to create the file. The existence check in Open keeps
                ' this path away from an existing database.
                _connection.ConnectionString = tConString & "New=True"
                _connection.SetPassword("YOUR_DB_PASSWORD")
                _connection.Open()
                _inTransaction = False
            End If
        Catch ex As SQLiteException
            PostExceptionLog("CDatabaseWrite.OpenDBNew()", ex.Message & " " & DBFileName & ".db")
        End Try
    End Sub


    ''' <summary>
    ''' Reads one m_param value on the shared connection. It takes no lock and starts no
    ''' transaction, so it relies on Open holding LockObj.
    ''' </summary>
    Private Function GetParamNoLock(pKey As String) As String

        ' A missing key and a NULL value both return an empty string. UpdateTables reads that
        ' empty string as schema version 0.
        GetParamNoLock = ""
        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            tCommand.CommandText = "select value from m_param where key = @key"
            tCommand.Parameters.AddWithValue("@key", pKey)
            Dim oVal = tCommand.ExecuteScalar
            If (oVal Is Nothing) OrElse (IsDBNull(oVal)) Then Return ""
            Return oVal.ToString
        End Using
    End Function

    ''' <summary>
    ''' Upserts one m_param row without a lock or transaction of its own. Every call to it comes
    ''' from CreateTables or UpdateTables while Open holds LockObj.
    ''' </summary>
    Private Sub SetParamNoLock(pKey As String, pValue As String)

        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            tCommand.Parameters.AddWithValue("@key", pKey)
            tCommand.Parameters.AddWithValue("@value", pValue)
            ' Try Update
            tCommand.CommandText = "update m_param set value = @value where key = @key"
            ' The affected-row count of the UPDATE tells whether the key exists. If it is 0, the
            ' same bound parameters are reused for the INSERT, and only CommandText changes.
            If tCommand.ExecuteNonQuery() = 0 Then
                ' Record not found >> Insert
                tCommand.CommandText = "insert into m_param values(@key, @value)"
                tCommand.ExecuteNonQuery()
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Create tables (Without increment table "sys_id_seq")
    ''' </summary>
    Private Sub CreateTables()
        Using tCommand As SQLiteCommand = _connection.CreateCommand()

            ' One row per recorded pass. The key (session_id, lap) means that writing the same lap
            ' number twice for one session fails.
            tCommand.CommandText = "create table session_d(rec_time text, session_id integer, pass_time integer, session_time integer, lap integer, lap_time integer, hit integer, strength integer, error_flg integer, " & _
                                    "primary key(session_id, lap))"
            tCommand.ExecuteNonQuery()

            ' Header row per session, shared by both modes. The race columns (event, class, round,
            ' heat, goal and adjustments) stay at their insert values in practice use.
            tCommand.CommandText = "create table session_h(session_id integer primary key,  tp_no text, session_start_time text, session_time integer, laps integer, " & _
            "last_lap integer, best_lap integer, best_lap_at integer, cont_best_lap integer, cont_best_lap_at integer, run_flg integer, delete_flg integer, ave_lap integer, " & _
            "event_id integer, class_id integer, round_cd integer, round_num integer, heat string, goal_flg integer, lap_adjust integer, time_adjust integer, cont2_best_lap integer, cont2_best_lap_at integer ) "
            tCommand.ExecuteNonQuery()

            ' Counter table for GetNextIdInTr and GetSeq. Those methods create a key's row on its
            ' first use, starting the count at 1.
            tCommand.CommandText = "create table sys_id_seq(id_name text primary key, value integer)"
            tCommand.ExecuteNonQuery()

            ' Key/value settings. It also holds DBVer, which drives the version ladder in
            ' UpdateTables.
            tCommand.CommandText = "create table m_param(key text primary key, value text)"
            tCommand.ExecuteNonQuery()

            ' Only practice and race modes get tables beyond the four shared ones above. Any other
            ' mode ends with just those four.
            Select Case AppMode
                Case CDecoder_Base.AppModeType.amPractice
                    ' Practice
                    tCommand.CommandText = "create table m_tp(tp_no text primary key, driver_name text, driver_name_sub text, team text, class text, mail_add text, password text, time_read integer, data_hide integer)"
                    tCommand.ExecuteNonQuery()
                Case CDecoder_Base.AppModeType.amRace
                    ' Race
                    ' ID is same value as Decoder displaied
                    tCommand.CommandText = "create table m_entry(id integer primary key, event_id integer, class_id integer, tp_no text, driver_name text, driver_memo text, driver_team text, mail_add text, cp_order real, cp_heat text, cp_car_no integer, qf_order real, qf_heat text, qf_car_no integer, final_order real, final_heat text, final_car_no integer)"
                    tCommand.ExecuteNonQuery()
                    ' InsertEntry depends on this index. A tp_no repeated within the same event
                    ' and class makes its insert fail, and its handler then substitutes a
                    ' generated number.
                    tCommand.CommandText = "create unique index m_entry_uniq on m_entry(event_id, class_id, tp_no)"
                    tCommand.ExecuteNonQuery()
                    ' Per-class settings with one set of columns per round prefix (cp, qf, final).
                    ' RoundPrefix builds these column names at run time, so the prefixes here must
                    ' match it.
                    tCommand.CommandText = "create table m_class(event_id integer, id integer, class_name text, cp_race_mode integer, cp_race_time integer, cp_race_type integer, cp_start_type integer, cp_heat_max_size integer, cp_heat_count integer, cp_grid_order integer, cp_point_num integer, " & _
                        "qf_race_mode integer, qf_race_time integer, qf_race_type integer, qf_start_type integer, qf_heat_max_size integer, qf_heat_count integer,  qf_grid_order integer, qf_point_num integer, " & _
                        "final_race_mode integer, final_race_time integer, final_race_type integer, final_race_time_a integer, final_start_type integer, final_heat_max_size integer, final_heat_max_size_a integer, final_heat_count integer,  final_grid_order integer, final_point_num integer, sort_order integer)"
                    tCommand.ExecuteNonQuery()
                    ' Class ids are unique per event, not across the whole table. For that reason
                    ' every class update and delete filters on both event_id and id.
                    tCommand.CommandText = "create unique index m_class_uniq on m_class(event_id, id)"
                    tCommand.ExecuteNonQuery()
                    ' ID = EventId
                    tCommand.CommandText = "create table m_event(id integer primary key, event_name text, first_date text, event_dates integer, cp_count integer, qf_count integer, final_count integer)"
                    tCommand.ExecuteNonQuery()

                    ' Original Control Heat
                    tCommand.CommandText = "create table m_car_no(event_id integer, class_id integer, round_cd integer, round_num integer, heat string, tp_no text, car_no integer)"
                    tCommand.ExecuteNonQuery()


                    ' Result (best record and tatal point)

                    tCommand.CommandText = "create table result_best(event_id integer, class_id integer, round_cd integer, tp_no text, best_lap integer, best_lap_round_num integer, cont_best_lap integer, cont_best_lap_round_num integer, best_time integer, best_time_laps integer, best_time_round_num integer, cont2_best_lap integer, cont2_best_lap_round_num integer )"
                    tCommand.ExecuteNonQuery()

                    ' Ten numbered slots per measure. InsertResultPointBatch names the columns
                    ' explicitly, so their order here does not matter to it.
                    tCommand.CommandText = "create table result_point (event_id integer, class_id integer, round_id integer, tp_no text, point1 integer, point2 integer, point3 integer, point4 integer, point5 integer, point6 integer, point7 integer, point8 integer, point9 integer, point10 integer, valid_point1 integer, valid_point2 integer, valid_point3 integer, valid_point4 integer, valid_point5 integer, valid_point6 integer, valid_point7 integer, valid_point8 integer, valid_point9 integer, valid_point10 integer, total_point1 integer, total_point2 integer, total_point3 integer, total_point4 integer, total_point5 integer, total_point6 integer, total_point7 integer, total_point8 integer, total_point9 integer, total_point10 integer, laps1 integer, laps2 integer, laps3 integer, laps4 integer, laps5 integer, laps6 integer, laps7 integer, laps8 integer, laps9 integer, laps10 integer, race_time1 integer, race_time2 integer, race_time3 integer, race_time4 integer, race_time5 integer, race_time6 integer, race_time7 integer, race_time8 integer, race_time9 integer, race_time10 integer, best_round1 integer, best_round2 integer, best_round3 integer, best_round4 integer, best_round5 integer, best_round6 integer, best_round7 integer, best_round8 integer, best_round9 integer, best_round10 integer, best_time1 integer, best_time2 integer, best_time3 integer, best_time4 integer, best_time5 integer, best_time6 integer, best_time7 integer, best_time8 integer, best_time9 integer, best_time10 integer, best_laps1 integer, best_laps2 integer, best_laps3 integer, best_laps4 integer, best_laps5 integer, best_laps6 integer, best_laps7 integer, best_laps8 integer, best_laps9 integer, best_laps10 integer)"
                    tCommand.ExecuteNonQuery()

                    ' m_car_no index (SuggestData load speed up)
                    tCommand.CommandText = "CREATE INDEX idx_m_car_no_event_id ON m_car_no(event_id);"
                    tCommand.ExecuteNonQuery()

                    ' Suggest timing data hides
                    tCommand.CommandText = "create table m_suggest_hide(tp_no text, driver_name text, driver_memo text, driver_team text, primary key(tp_no, driver_name, driver_memo, driver_team))"
                    tCommand.ExecuteNonQuery()

                    ' Final order grid (col=column index, row=row index)
                    tCommand.CommandText = "create table m_final_order(event_id integer, class_id integer, heat text, col integer, row integer, primary key(event_id, class_id, heat))"
                    tCommand.ExecuteNonQuery()

                    ' Race schedule
                    tCommand.CommandText = "create table m_schedule(event_id integer, seq integer, row_type integer, round_cd integer, round_num integer, class_id integer, heat text, disp_name text, duration_min integer, start_time text, primary key(event_id, seq))"
                    tCommand.ExecuteNonQuery()
                    ' Schedule settings per event
                    tCommand.CommandText = "create table m_schedule_conf(event_id integer primary key, interchange_min integer, event_fingerprint text)"
                    tCommand.ExecuteNonQuery()

            End Select

        End Using

        ' This version must equal the highest step in UpdateTables. A schema change needs both an
        ' edit in CreateTables and a new step there, otherwise new files and upgraded files would
        ' differ.
        SetParamNoLock("DBVer", "127")

    End Sub


    ''' <summary>
    ''' High version to update the table.
    ''' </summary>
    Private Sub UpdateTables()
        ' Version ladder. Each block runs when the stored version is below its number and then
        ' records that number. A file stored at 124 skips the first five blocks and runs 125, 126
        ' and 127.
        Dim sVer As Integer
        If GetParamNoLock("DBVer") <> "" Then
            ' CType throws if the stored value is not numeric. The value is read twice: once to
            ' test it and once to convert it.
            sVer = CType(GetParamNoLock("DBVer"), Integer)
        Else
            ' A file with no DBVer row runs every block, starting with the session_h columns.
            sVer = 0
        End If

        ' Practice and race files both get these columns, because session_h exists in both modes.
        If sVer < 120 Then
            ' As higher ver programs are created, conditional statements should be added in order.

            Using Command As SQLiteCommand = _connection.CreateCommand()
                ' ALTER TABLE ADD COLUMN fails if the column already exists. Each block must
                ' therefore run at most once per file, and the version recorded right after the
                ' block enforces that.
                Command.CommandText = "alter table session_h add column cont2_best_lap integer"
                Command.ExecuteNonQuery()
                Command.CommandText = "alter table session_h add column cont2_best_lap_at integer"
                Command.ExecuteNonQuery()
            End Using

            ' Only the stored value changes here. sVer keeps the value read at the start, which is
            ' why the later blocks compare against it one after another.
            SetParamNoLock("DBVer", "120")
        End If

        If sVer < 121 Then

            ' Race-only tables. A practice file still records the version, so later opens skip
            ' this block without touching tables it does not have.
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    Command.CommandText = "alter table result_best add column cont2_best_lap integer"
                    Command.ExecuteNonQuery()
                    Command.CommandText = "alter table result_best add column cont2_best_lap_round_num integer"
                    Command.ExecuteNonQuery()
                End Using
            End If

            SetParamNoLock("DBVer", "121")
        End If


        If sVer < 122 Then
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    ' m_car_no index
                    Command.CommandText = "CREATE INDEX idx_m_car_no_event_id ON m_car_no(event_id);"
                    Command.ExecuteNonQuery()
                End Using
            End If
            SetParamNoLock("DBVer", "122")
        End If


        If sVer < 123 Then
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    ' m_suggest_hide
                    Command.CommandText = "create table m_suggest_hide(tp_no text, driver_name text, driver_memo text, driver_team text, primary key(tp_no, driver_name, driver_memo, driver_team))"
                    Command.ExecuteNonQuery()
                End Using
            End If
            SetParamNoLock("DBVer", "123")
        End If


        If sVer < 124 Then
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    ' m_class add sort_order column (backfill existing rows with sort_order = id)
                    Command.CommandText = "alter table m_class add column sort_order integer"
                    Command.ExecuteNonQuery()
                    ' Backfills existing rows. Classes with ids 1, 2 and 5 get sort_order 1, 2 and
                    ' 5, which keeps their previous order until UpdateClassSortOrder renumbers
                    ' them.
                    Command.CommandText = "update m_class set sort_order = id"
                    Command.ExecuteNonQuery()
                End Using
            End If
            SetParamNoLock("DBVer", "124")
        End If


        If sVer < 125 Then
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    ' m_final_order
                    Command.CommandText = "create table m_final_order(event_id integer, class_id integer, heat text, col integer, row integer, primary key(event_id, class_id, heat))"
                    Command.ExecuteNonQuery()
                End Using
            End If
            SetParamNoLock("DBVer", "125")
        End If


        If sVer < 126 Then
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    ' m_schedule
                    Command.CommandText = "create table m_schedule(event_id integer, seq integer, row_type integer, round_cd integer, round_num integer, class_id integer, heat text, disp_name text, duration_min integer, start_time text, primary key(event_id, seq))"
                    Command.ExecuteNonQuery()
                    ' m_schedule_conf
                    Command.CommandText = "create table m_schedule_conf(event_id integer primary key, interchange_min integer)"
                    Command.ExecuteNonQuery()
                End Using
            End If
            SetParamNoLock("DBVer", "126")
        End If


        If sVer < 127 Then
            If AppMode = CDecoder_Base.AppModeType.amRace Then
                Using Command As SQLiteCommand = _connection.CreateCommand()
                    ' m_schedule_conf add event_fingerprint column
                    Command.CommandText = "alter table m_schedule_conf add column event_fingerprint text"
                    Command.ExecuteNonQuery()
                End Using
            End If
            ' After this, the stored version equals the one written by CreateTables, and the next
            ' Open skips every block.
            SetParamNoLock("DBVer", "127")
        End If

    End Sub


    ''' <summary>
    ''' Close connection. (DO NOTHING.)
    ''' </summary>
    Private Sub CloseDB()
        ' Real closing is Shutdown()
    End Sub


    ''' <summary>
    ''' Close Database
    ''' </summary>
    Public Sub Shutdown()
        ' This is the only place the shared connection is actually closed. CloseDB is empty, and
        ' CloseDB_TRC only commits.
        Try
            If _connection.State = ConnectionState.Open Then
                _connection.Close()
            End If
        Catch ex As Exception
            ' Any failure on close is only logged. It does not propagate, so shutdown continues.
            PostExceptionLog("CDatabaseWrite.Shutdown()", ex.Message)
        Finally
            ' The flag is cleared whether or not Close succeeded. A later OpenDB starts from a
            ' fresh connection, so TrStart will issue BEGIN again.
            _inTransaction = False
        End Try
    End Sub


    ''' <summary>
    ''' Close Database and Transaction.
    ''' </summary>
    Public Sub CloseDB_TRC()
        ' Transaction + Commit
        TrCommit()
        ' The commit happens here, and the connection stays open for the next call. Callers run
        ' this from Finally and nothing in this class issues ROLLBACK, so statements that
        ' succeeded before an exception are committed too.
        CloseDB()
    End Sub


    ''' <summary>
    ''' Get next sequence from sys_id_seq. Must call in transaction.
    ''' </summary>
    Private Function GetNextIdInTr(pSeqKey As String) As Integer
        ' Must Call in Transaction
        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            ' Example: for a missing key the UPDATE touches 0 rows, the INSERT stores 1 and 1 is
            ' returned. The next call updates the row to 2 and the SELECT returns 2. Running
            ' inside the caller's transaction keeps the increment and the read together.
            tCommand.Parameters.AddWithValue("@key", pSeqKey)
            tCommand.CommandText = "update sys_id_seq set value = value+1 where id_name = @key"
            If tCommand.ExecuteNonQuery() = 0 Then
                ' If record is not found >> Insert
                tCommand.CommandText = "insert into sys_id_seq values(@key, 1)"
                tCommand.ExecuteNonQuery()
                Return 1
            End If

            tCommand.CommandText = "select value from sys_id_seq where id_name = @key"
            ' The SELECT runs on the same connection inside the same transaction, so it sees the
            ' value just incremented even though it is not yet committed.
            Return CInt(tCommand.ExecuteScalar())
        End Using
    End Function


    ''' <summary>
    ''' Insert new entry record. pTPNo in out
    ''' </summary>
    ''' <param name="pTpNo">If pTPNo = "", auto created.</param>
    Public Function InsertEntry(pEventId As Integer, pClassId As Integer, ByRef pTpNo As String, pDriverName As String, pDriverSub As String, pDriverTeam As String, _
                                pCPOrder As Integer, pCPHeat As String, pCPCarNo As Integer, _
                                pQFOrder As Integer, pQFHeat As String, pQFCarNo As Integer, _
                                pFinalOrder As Integer, pFinalHeat As String, pFinalCarNo As Integer) As Integer

        ' One lock and one transaction cover the counter increment and the insert, so the id and
        ' the row are committed together.
        SyncLock LockObj
            OpenDB_TRS()

            Try
                ' The id is drawn before the insert. It is used up even if the insert fails,
                ' because the Finally block still commits the counter.
                Dim tID As Integer = GetNextIdInTr("EntryId")
                ' Call in Transaction

                If pTpNo = "" Then
                    ' TpNoが指定されない場合
                    ' TpNoが空の場合は登録時点でシリアル番号を採番し、ゼロ埋めします。
                    Dim tPreTpNo As String = tID.ToString("0000000")
                    ' Example: tID 42 formats as "0000042", and the last six characters give
                    ' "E000042". From 10000000 upward only the last six digits are kept, so
                    ' 12345678 becomes "E345678".
                    pTpNo = "E" & tPreTpNo.Substring(tPreTpNo.Length - 6)

                End If


                Using tCommand As SQLiteCommand = _connection.CreateCommand()

                    ' mail_add is always written as an empty string here. UpdateEntry writes an
                    ' empty string to it as well.
                    tCommand.CommandText = "insert into m_entry(id, event_id, class_id, tp_no, driver_name, driver_memo, driver_team, mail_add, cp_order, cp_heat, cp_car_no, qf_order, qf_heat, qf_car_no, final_order, final_heat, final_car_no) values(@id, @event_id, @class_id, @tp_no, @driver_name, @driver_memo, @driver_team, '', @cp_order, @cp_heat, @cp_car_no, @qf_order, @qf_heat, @qf_car_no, @final_order, @final_heat, @final_car_no)"
                    tCommand.Parameters.AddWithValue("@id", tID)
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@class_id", pClassId)
                    tCommand.Parameters.AddWithValue("@tp_no", pTpNo)
                    tCommand.Parameters.AddWithValue("@driver_name", pDriverName)
                    tCommand.Parameters.AddWithValue("@driver_memo", pDriverSub)
                    tCommand.Parameters.AddWithValue("@driver_team", pDriverTeam)
                    tCommand.Parameters.AddWithValue("@cp_order", pCPOrder)
                    tCommand.Parameters.AddWithValue("@cp_heat", pCPHeat)
                    tCommand.Parameters.AddWithValue("@cp_car_no", pCPCarNo)
                    tCommand.Parameters.AddWithValue("@qf_order", pQFOrder)
                    tCommand.Parameters.AddWithValue("@qf_heat", pQFHeat)
                    tCommand.Parameters.AddWithValue("@qf_car_no", pQFCarNo)
                    tCommand.Parameters.AddWithValue("@final_order", pFinalOrder)
                    tCommand.Parameters.AddWithValue("@final_heat", pFinalHeat)
                    tCommand.Parameters.AddWithValue("@final_car_no", pFinalCarNo)

                    Try
                        tCommand.ExecuteNonQuery()
                    Catch ex As SQLiteException
                        ' Any SQLiteException lands here, including a clash on the (event_id,
                        ' class_id, tp_no) unique index. The number is replaced with the one
                        ' generated from the id, even if the caller supplied its own.
                        Dim tPreTpNo As String = tID.ToString("0000000")
                        pTpNo = "E" & tPreTpNo.Substring(tPreTpNo.Length - 6)
                        ' The failed command is not run again; a copy of it is.
                        Using tRetry As SQLiteCommand = tCommand.Clone()
                            ' Only the tp_no value changes on the copy. The other bound values
                            ' carry over, so the retry inserts the same row under the generated
                            ' number. A second failure propagates to the caller.
                            tRetry.Parameters("@tp_no").Value = pTpNo
                            tRetry.ExecuteNonQuery()
                        End Using
                    End Try
                End Using

                ' Returns the new entry id. pTpNo goes back to the caller through ByRef and holds
                ' the number actually stored.
                Return tID

            Finally
                ' Commits the counter and the entry together before the lock is released.
                CloseDB_TRC()
            End Try

        End SyncLock

    End Function


    ''' <summary>
    ''' Convert RoundCdType to column name prefix used in m_entry / m_class.
    ''' </summary>
    Private Function RoundPrefix(pRoundCd As CDecoder_Base.RoundCdType) As String
        ' Maps a round code to the column prefix used in m_entry and m_class. Any other value
        ' returns an empty string, so the built names, such as "_heat", name no column and the
        ' statement fails.
        Select Case pRoundCd
            Case CDecoder_Base.RoundCdType.rcCP : Return "cp"
            Case CDecoder_Base.RoundCdType.rcQF : Return "qf"
            Case CDecoder_Base.RoundCdType.rcFinal : Return "final"
            Case Else : Return ""
        End Select
    End Function


    ''' <summary>
    ''' Update heat and car no for a set of m_entry rows (e.g. after drag-and-drop reordering).
    ''' All updates in one transaction.
    ''' </summary>
    Public Sub UpdateEntryHeatBatch(pRoundCd As CDecoder_Base.RoundCdType, pIds As List(Of Integer), pHeats As List(Of String), pCarNos As List(Of Integer))
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Dim tPrefix As String = RoundPrefix(pRoundCd)
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Column names are spliced in from RoundPrefix, while the values are bound as
                    ' parameters. For the QF round the statement sets qf_heat and qf_car_no.
                    tCommand.CommandText = "update m_entry set " & tPrefix & "_heat = @heat, " & tPrefix & "_car_no = @car_no where id = @id"
                    ' The parameters are created once and only their values change per row. The
                    ' three lists are parallel, and the count of pIds sets how many updates run.
                    Dim pHeat = tCommand.Parameters.Add("@heat", System.Data.DbType.String)
                    Dim pCarNo = tCommand.Parameters.Add("@car_no", System.Data.DbType.Int32)
                    Dim pId = tCommand.Parameters.Add("@id", System.Data.DbType.Int32)
                    For tIdx As Integer = 0 To pIds.Count - 1
                        pHeat.Value = pHeats(tIdx)
                        pCarNo.Value = pCarNos(tIdx)
                        pId.Value = pIds(tIdx)
                        tCommand.ExecuteNonQuery()
                    Next
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update round_heat_count in m_class for one class/round.
    ''' </summary>
    Public Sub UpdateClassHeatCount(pEventId As Integer, pClassId As Integer, pRoundCd As CDecoder_Base.RoundCdType, pHeatCount As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' The target column is chosen by round, for example cp_heat_count for CP. When
                    ' no class matches, nothing changes and no error is raised.
                    tCommand.CommandText = "update m_class set " & RoundPrefix(pRoundCd) & "_heat_count = @heat_count where event_id = @event_id and id = @class_id"
                    tCommand.Parameters.AddWithValue("@heat_count", pHeatCount)
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@class_id", pClassId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delete result_point rows for one class/round.
    ''' </summary>
    Public Sub DeleteResultPoint(pEventId As Integer, pClassId As Integer, pRoundId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Removes only the rows for the given event, class and round.
                    ' InsertResultPointBatch is the matching writer when a round is rebuilt.
                    tCommand.CommandText = "delete from result_point where event_id = @event_id and class_id = @class_id and round_id = @round_id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@class_id", pClassId)
                    tCommand.Parameters.AddWithValue("@round_id", pRoundId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Insert result_point rows (multiple entries) in one transaction.
    ''' </summary>
    Public Sub InsertResultPointBatch(pList As List(Of PointResult))
        ' Builds the 80 numbered column names and matching parameter names: eight bases with
        ' suffixes 1 to 10, giving for example point1 to point10 and then valid_point1 to
        ' valid_point10. Together with the four key columns that makes 84 placeholders.
        Dim tColumnBases() As String = {"point", "valid_point", "laps", "race_time", "total_point", "best_round", "best_time", "best_laps"}
        Dim tColumns As String = "event_id, class_id, round_id, tp_no"
        Dim tParams As String = "@event_id, @class_id, @round_id, @tp_no"
        For Each tBase As String In tColumnBases
            For tN As Integer = 1 To 10
                tColumns &= ", " & tBase & tN.ToString
                tParams &= ", @" & tBase & tN.ToString
            Next
        Next

        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' The column list is explicit, so the order of tColumnBases does not need to
                    ' match the table's column order.
                    tCommand.CommandText = "insert into result_point (" & tColumns & ") values (" & tParams & ")"
                    tCommand.Parameters.Add("@event_id", System.Data.DbType.Int32)
                    tCommand.Parameters.Add("@class_id", System.Data.DbType.Int32)
                    tCommand.Parameters.Add("@round_id", System.Data.DbType.Int32)
                    tCommand.Parameters.Add("@tp_no", System.Data.DbType.String)
                    For Each tBase As String In tColumnBases
                        For tN As Integer = 1 To 10
                            ' All parameters are created once, typed as Int32 except tp_no. Each
                            ' loop pass below only assigns their values.
                            tCommand.Parameters.Add("@" & tBase & tN.ToString, System.Data.DbType.Int32)
                        Next
                    Next
                    For tIdx As Integer = 0 To pList.Count - 1
                        With pList(tIdx)
                            tCommand.Parameters("@event_id").Value = .EventID
                            tCommand.Parameters("@class_id").Value = .ClassID
                            ' The round_id column receives the element's RoundCd value.
                            tCommand.Parameters("@round_id").Value = .RoundCd
                            tCommand.Parameters("@tp_no").Value = .TpN
                            For tN As Integer = 1 To 10
                                ' The element's members are read with indices 1 to 10, matching
                                ' the numeric suffix of each column.
                                tCommand.Parameters("@point" & tN.ToString).Value = .Point(tN)
                                tCommand.Parameters("@valid_point" & tN.ToString).Value = .ValidPoint(tN)
                                tCommand.Parameters("@laps" & tN.ToString).Value = .Laps(tN)
                                tCommand.Parameters("@race_time" & tN.ToString).Value = .RaceTime(tN)
                                tCommand.Parameters("@total_point" & tN.ToString).Value = .TotalPoint(tN)
                                tCommand.Parameters("@best_round" & tN.ToString).Value = .BestRound(tN)
                                tCommand.Parameters("@best_time" & tN.ToString).Value = .BestRaceTime(tN)
                                tCommand.Parameters("@best_laps" & tN.ToString).Value = .BestLaps(tN)
                            Next
                        End With
                        ' One insert per list element, all within one transaction. Earlier rows
                        ' are still committed if a later one fails.
                        tCommand.ExecuteNonQuery()
                    Next
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Change mass storage tpno to another it's same as replace in specified class
    ''' </summary>
    Public Sub ChangeTPN(pFromTPN As String, pToTPN As String, pEventId As Integer, pClassID As Integer)
        ' Classごとに更新
        SyncLock LockObj
            OpenDB_TRS()
            Try
                ' The same tp_no rename is applied to four tables, limited to one event and class.
                ' m_entry goes first, so if its unique index rejects the new number the exception
                ' stops the loop before the other tables change.
                Dim tTables() As String = {"m_entry", "m_car_no", "session_h", "result_best"}
                For tN As Integer = 0 To tTables.Length - 1
                    Using tCommand As SQLiteCommand = _connection.CreateCommand()
                        ' Rows in other classes or events keep the old number.
                        tCommand.CommandText = "update " & tTables(tN) & " set tp_no = @to_tpn where tp_no = @from_tpn and event_id = @event_id and class_id = @class_id"
                        tCommand.Parameters.AddWithValue("@to_tpn", pToTPN)
                        tCommand.Parameters.AddWithValue("@from_tpn", pFromTPN)
                        tCommand.Parameters.AddWithValue("@event_id", pEventId)
                        tCommand.Parameters.AddWithValue("@class_id", pClassID)
                        tCommand.ExecuteNonQuery()
                    End Using
                Next

            Finally
                CloseDB_TRC()
            End Try

        End SyncLock
    End Sub


    ''' <summary>
    ''' Change race heat change to another heat
    ''' </summary>
    Public Sub ChangeHeat(pRaceIdent As CRaceIdentify, pTPN As String, pCarNo As Integer)
        ' m_carno=heat, m_entry=round_cdから取得

        SyncLock LockObj
            OpenDB_TRS()
            Try

                ' Picks the heat and car-number columns for the round. Any other round code leaves
                ' both names empty, which produces invalid SQL.
                Dim tHeatCol As String = ""
                Dim tCarNoCol As String = ""
                Select Case pRaceIdent.RoundCD
                    Case CDecoder_Base.RoundCdType.rcCP
                        tHeatCol = "cp_heat"
                        tCarNoCol = "cp_car_no"
                    Case CDecoder_Base.RoundCdType.rcQF
                        tHeatCol = "qf_heat"
                        tCarNoCol = "qf_car_no"
                    Case CDecoder_Base.RoundCdType.rcFinal
                        tHeatCol = "final_heat"
                        tCarNoCol = "final_car_no"
                End Select


                ' Update m_entry
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Moves this one TP to the heat named in pRaceIdent and sets its car number,
                    ' within the given event and class.
                    tCommand.CommandText = "update m_entry set " & tHeatCol & " = @heat, " & tCarNoCol & " = @car_no where tp_no = @tp_no and event_id = @event_id and class_id = @class_id"
                    tCommand.Parameters.AddWithValue("@heat", pRaceIdent.HeatName)
                    tCommand.Parameters.AddWithValue("@car_no", pCarNo)
                    tCommand.Parameters.AddWithValue("@tp_no", pTPN)
                    tCommand.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
                    tCommand.Parameters.AddWithValue("@class_id", pRaceIdent.ClassID)
                    tCommand.ExecuteNonQuery()
                End Using

                ' Update m_car_no
                WriteCarNoInTr(pRaceIdent, tHeatCol, tCarNoCol)

            Finally
                CloseDB_TRC()
            End Try


        End SyncLock

    End Sub


    ''' <summary>
    ''' Rebuilds one heat of m_car_no from m_entry. It reads every entry of the event and class
    ''' whose round heat column equals the heat, deletes that heat's m_car_no rows, then inserts one
    ''' row per entry read. Example: three entries in heat "A" replace the old "A" rows with three
    ''' new ones. It must run inside the caller's transaction so the delete and the inserts commit
    ''' together.
    ''' </summary>
    Private Sub WriteCarNoInTr(pRaceIdent As CRaceIdentify, pHeatCol As String, pCarNoCol As String)
        ' update m_car_no table that updated heat(= compiled from m_entry to m_carno)

        Dim tdt As New DataTable

        Using tcommand As SQLiteCommand = _connection.CreateCommand

            ' Collect affected tp_no from m_entry
            tcommand.CommandText = "select tp_no, " & pCarNoCol & " car_no from m_entry where event_id = @event_id and class_id = @class_id and " & pHeatCol & " = @heat"

            tcommand.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
            tcommand.Parameters.AddWithValue("@class_id", pRaceIdent.ClassID)
            tcommand.Parameters.AddWithValue("@heat", pRaceIdent.HeatName)

            Using tDataAdapter As New SQLiteDataAdapter(tcommand)
                ' The entries are loaded into memory before the delete runs, so the following
                ' statements never read from a query still in progress.
                tDataAdapter.Fill(tdt)
            End Using

        End Using


        ' Delete from m_car_no
        Using tcommand As SQLiteCommand = _connection.CreateCommand

            ' The delete is keyed on round_cd and round_num as well. m_entry has no round number,
            ' so the same set of entries is written for whichever round_num is given.
            tcommand.CommandText = "delete from m_car_no where event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @round_num and heat = @heat"

            tcommand.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
            tcommand.Parameters.AddWithValue("@class_id", pRaceIdent.ClassID)
            ' The round code enum is stored as its integer value. IsRestart and DeleteHeaderData
            ' bind it the same way when they match on it.
            tcommand.Parameters.AddWithValue("@round_cd", CInt(pRaceIdent.RoundCD))
            tcommand.Parameters.AddWithValue("@round_num", pRaceIdent.RoundNum)
            tcommand.Parameters.AddWithValue("@heat", pRaceIdent.HeatName)

            tcommand.ExecuteNonQuery()

        End Using


        ' Insert again
        For tCount As Integer = 0 To tdt.Rows.Count - 1
            Using tcommand As SQLiteCommand = _connection.CreateCommand

                tcommand.CommandText = "insert into m_car_no values(@event_id, @class_id, @round_cd, @round_num, @heat, @tp_no, @car_no)"

                tcommand.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
                tcommand.Parameters.AddWithValue("@class_id", pRaceIdent.ClassID)
                tcommand.Parameters.AddWithValue("@round_cd", CInt(pRaceIdent.RoundCD))
                tcommand.Parameters.AddWithValue("@round_num", pRaceIdent.RoundNum)
                tcommand.Parameters.AddWithValue("@heat", pRaceIdent.HeatName)

                tcommand.Parameters.AddWithValue("@tp_no", tdt.Rows(tCount)("tp_no").ToString)
                ' The car number is passed as read from m_entry, without conversion.
                tcommand.Parameters.AddWithValue("@car_no", tdt.Rows(tCount)("car_no"))

                tcommand.ExecuteNonQuery()

            End Using
        Next

        tdt.Dispose()

    End Sub


    ''' <summary>
    ''' Starts a transaction unless this instance already marked one as open. In that case BEGIN is
    ''' skipped, and the new work joins the open transaction so that the next TrCommit commits all
    ''' of it.
    ''' </summary>
    Private Sub TrStart()
        If _inTransaction Then
            ' Finally句でCommitされる前に処理全体がExitするのを避ける
            ' すでにBeginされている場合には処理をSkip
            PostExceptionLog("CDatabaseWrite.TrStart", "nested transaction detected - BEGIN skipped")
            Return
        End If
        Try
            Using tCommand As SQLiteCommand = _connection.CreateCommand()
                tCommand.CommandText = "BEGIN;"
                tCommand.ExecuteNonQuery()
            End Using
            ' The flag is set only after BEGIN succeeds. If BEGIN fails, the flag stays False and
            ' the matching TrCommit skips COMMIT.
            _inTransaction = True
        Catch ex As SQLiteException
            PostExceptionLog("CDatabase_PassData.TrStart, err_cd = " + ex.ErrorCode.ToString, ex.Message)
        End Try

    End Sub


    Private Sub TrCommit()
        ' COMMIT is sent only when this instance marked a transaction as open, so a failed BEGIN
        ' does not lead to a stray COMMIT.
        If _inTransaction Then
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    tCommand.CommandText = "COMMIT;"
                    tCommand.ExecuteNonQuery()
                End Using
            Catch ex As SQLiteException
                PostExceptionLog("CDatabase_PassData.TrCommit, err_cd = " + ex.ErrorCode.ToString, ex.Message)
            Finally
                ' A COMMIT that failed as busy leaves the transaction open, so the flag follows the
                ' connection: the next TrStart skips BEGIN and the next TrCommit commits it all.
                _inTransaction = Not _connection.AutoCommit
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Check race racord is exists.
    ''' </summary>
    Public Function IsRestart(pRaceIdent As CRaceIdentify) As Boolean

        ' Read-only check with no transaction. It is True when at least one session_h row exists
        ' for the event, class, round, round number and heat.
        Dim tAns As Boolean

        ' Lock Object 
        SyncLock LockObj

            OpenDB()
            Using tcommand As SQLiteCommand = _connection.CreateCommand
                tcommand.CommandText = "select count(*) cnt from session_h where event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @round_num and heat = @heat"
                tcommand.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
                tcommand.Parameters.AddWithValue("@class_id", pRaceIdent.ClassID)
                tcommand.Parameters.AddWithValue("@round_cd", CInt(pRaceIdent.RoundCD))
                tcommand.Parameters.AddWithValue("@round_num", pRaceIdent.RoundNum)
                tcommand.Parameters.AddWithValue("@heat", pRaceIdent.HeatName)
                ' count(*) always returns one row, so the scalar is never null. Any count above
                ' zero means the heat was already run.
                tAns = (CInt(tcommand.ExecuteScalar()) > 0)
            End Using

        End SyncLock

        Return tAns

    End Function


    ''' <summary>
    ''' Clear run flg (set all to 0)
    ''' </summary>
    Public Sub ClearRunFlg()
        ' Lock Object 
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' All runs off (just in case, compatible for dirty party and illigal release and ungraceful shutdown
                    tCommand.CommandText = "update session_h set run_flg=0 where run_flg=1"
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delete a record in session_h
    ''' </summary>
    Public Sub DeleteHeaderData(pRaceIdent As CRaceIdentify)
        ' Lock Object 
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Removes only the header rows for the heat. Lap rows in session_d with the
                    ' same session ids are left in place.
                    tCommand.CommandText = "delete from session_h where event_id = @event_id and class_id = @class_id and round_cd = @round_cd and round_num = @round_num and heat = @heat"
                    tCommand.Parameters.AddWithValue("@event_id", pRaceIdent.EventID)
                    tCommand.Parameters.AddWithValue("@class_id", pRaceIdent.ClassID)
                    tCommand.Parameters.AddWithValue("@round_cd", CInt(pRaceIdent.RoundCD))
                    tCommand.Parameters.AddWithValue("@round_num", pRaceIdent.RoundNum)
                    tCommand.Parameters.AddWithValue("@heat", pRaceIdent.HeatName)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Rewrite only m_car_no from m_entry. NOT m_entry
    ''' </summary>
    Public Sub WriteCarNo(pRaceIdent As CRaceIdentify)
        ' Lock Object 
        SyncLock LockObj
            OpenDB_TRS()
            Try
                ' The column names come from RoundPrefix, so a round code it does not know
                ' produces invalid column names.
                Dim tHeatCol As String = RoundPrefix(pRaceIdent.RoundCD) & "_heat"
                Dim tCarNoCol As String = RoundPrefix(pRaceIdent.RoundCD) & "_car_no"
                WriteCarNoInTr(pRaceIdent, tHeatCol, tCarNoCol)
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Write multiple params in one transaction (insert or update each key).
    ''' </summary>
    Public Sub SetParamBatch(pKeys As List(Of String), pValues As List(Of String))
        SyncLock LockObj
            OpenDB_TRS()
            Try
                ' The two lists are parallel, and pKeys sets the count. Each key is upserted with
                ' the same update-then-insert pattern as SetParam, all in one transaction.
                For tIdx As Integer = 0 To pKeys.Count - 1
                    Using tCommand As SQLiteCommand = _connection.CreateCommand()
                        tCommand.Parameters.AddWithValue("@key", pKeys(tIdx))
                        tCommand.Parameters.AddWithValue("@value", pValues(tIdx))
                        tCommand.CommandText = "update m_param set value = @value where key = @key"
                        If tCommand.ExecuteNonQuery() = 0 Then
                            tCommand.CommandText = "insert into m_param values(@key, @value)"
                            tCommand.ExecuteNonQuery()
                        End If
                    End Using
                Next
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update lap_adjust and time_adjust in session_h.
    ''' </summary>
    Public Sub UpdateSessionHAdjust(pSessionID As Integer, pLapAdj As Integer, pTimeAdjSec As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' time_adjust is kept in seconds. GetBestTime multiplies it by 1000 before
                    ' adding it to session_time.
                    tCommand.CommandText = "update session_h set lap_adjust = @lap_adjust, time_adjust = @time_adjust where session_id = @session_id"
                    tCommand.Parameters.AddWithValue("@lap_adjust", pLapAdj)
                    tCommand.Parameters.AddWithValue("@time_adjust", pTimeAdjSec)
                    tCommand.Parameters.AddWithValue("@session_id", pSessionID)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update delete_flg in session_h.
    ''' </summary>
    Public Sub UpdateSessionHDelete(pSessionID As Integer, pDelete As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' The result summaries read only rows with delete_flg 0, so any other value
                    ' excludes the session from result_best.
                    tCommand.CommandText = "update session_h set delete_flg = @delete_flg where session_id = @session_id"
                    tCommand.Parameters.AddWithValue("@delete_flg", pDelete)
                    tCommand.Parameters.AddWithValue("@session_id", pSessionID)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Public interface for GetNextIdInTr (handles its own transaction).
    ''' </summary>
    Public Function GetNextId(pSeqKey As String) As Integer
        SyncLock LockObj
            OpenDB_TRS()
            Try
                ' The value is computed first. The Finally block then commits, and only after that
                ' does the caller receive the value.
                Return GetNextIdInTr(pSeqKey)
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Function


    ''' <summary>
    ''' Insert regislation event.
    ''' </summary>
    Public Sub InsertEvent(pEventId As Integer, pEventName As String, pFirstDate As String, pEventDates As Integer, pCpCount As Integer, pQfCount As Integer, pFinalCount As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' The event id comes from the caller. An id already in use violates the
                    ' primary key and the insert fails.
                    tCommand.CommandText = "insert into m_event(id, event_name, first_date, event_dates, cp_count, qf_count, final_count) values(@id, @event_name, @first_date, @event_dates, @cp_count, @qf_count, @final_count)"
                    tCommand.Parameters.AddWithValue("@id", pEventId)
                    tCommand.Parameters.AddWithValue("@event_name", pEventName)
                    tCommand.Parameters.AddWithValue("@first_date", pFirstDate)
                    tCommand.Parameters.AddWithValue("@event_dates", pEventDates)
                    tCommand.Parameters.AddWithValue("@cp_count", pCpCount)
                    tCommand.Parameters.AddWithValue("@qf_count", pQfCount)
                    tCommand.Parameters.AddWithValue("@final_count", pFinalCount)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update regislation event (id is key).
    ''' </summary>
    Public Sub UpdateEvent(pEventId As Integer, pEventName As String, pFirstDate As String, pEventDates As Integer, pCpCount As Integer, pQfCount As Integer, pFinalCount As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Updates by id. A missing id changes nothing and raises no error.
                    tCommand.CommandText = "update m_event set event_name = @event_name, first_date = @first_date, event_dates = @event_dates, cp_count = @cp_count, qf_count = @qf_count, final_count = @final_count where id = @id"
                    tCommand.Parameters.AddWithValue("@event_name", pEventName)
                    tCommand.Parameters.AddWithValue("@first_date", pFirstDate)
                    tCommand.Parameters.AddWithValue("@event_dates", pEventDates)
                    tCommand.Parameters.AddWithValue("@cp_count", pCpCount)
                    tCommand.Parameters.AddWithValue("@qf_count", pQfCount)
                    tCommand.Parameters.AddWithValue("@final_count", pFinalCount)
                    tCommand.Parameters.AddWithValue("@id", pEventId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delete regislation event data logicaly.
    ''' </summary>
    Public Sub DeleteEventLogical(pEventId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Example: event 5 becomes -5, which hides it from queries on positive ids
                    ' while keeping its data. Id 0 stays unchanged. If -5 already exists, the
                    ' primary key rejects the update. Classes, entries and sessions keep the
                    ' positive event id.
                    tCommand.CommandText = "update m_event set id = @minus_id where id = @id"
                    tCommand.Parameters.AddWithValue("@minus_id", pEventId * -1)
                    tCommand.Parameters.AddWithValue("@id", pEventId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Bulk update sort_order for m_class within one event.
    ''' </summary>
    Public Sub UpdateClassSortOrder(pEventId As Integer, pClassIds As List(Of Integer))
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Rewrites sort_order from list position. For class ids [7, 3, 5] in one
                    ' event, class 7 gets 1, class 3 gets 2 and class 5 gets 3.
                    tCommand.CommandText = "update m_class set sort_order = @sort_order where event_id = @event_id and id = @id"
                    ' Placeholder values let the parameters exist before the loop. Only their
                    ' Value is reassigned for each class.
                    tCommand.Parameters.AddWithValue("@sort_order", 0)
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@id", 0)
                    For tIdx As Integer = 0 To pClassIds.Count - 1
                        tCommand.Parameters("@sort_order").Value = tIdx + 1
                        tCommand.Parameters("@id").Value = pClassIds(tIdx)
                        tCommand.ExecuteNonQuery()
                    Next
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Replace m_final_order rows for one event (delete all then insert new rows).
    ''' </summary>
    Public Sub ReplaceFinalOrder(pEventId As Integer, pClassIds As List(Of Integer), pHeats As List(Of String), pCols As List(Of Integer), pRows As List(Of Integer))
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Replaces the whole grid of the event. The delete and the inserts share one
                    ' transaction, so readers on other connections see the old grid or the new
                    ' one, never a mix.
                    tCommand.CommandText = "delete from m_final_order where event_id = @event_id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.ExecuteNonQuery()

                    tCommand.CommandText = "insert into m_final_order(event_id, class_id, heat, col, row) values(@event_id, @class_id, @heat, @col, @row)"
                    ' The four lists are parallel, and pClassIds sets the count. The event_id
                    ' parameter bound for the delete is reused by every insert.
                    tCommand.Parameters.AddWithValue("@class_id", 0)
                    tCommand.Parameters.AddWithValue("@heat", "")
                    tCommand.Parameters.AddWithValue("@col", 0)
                    tCommand.Parameters.AddWithValue("@row", 0)
                    For tIdx As Integer = 0 To pClassIds.Count - 1
                        tCommand.Parameters("@class_id").Value = pClassIds(tIdx)
                        tCommand.Parameters("@heat").Value = pHeats(tIdx)
                        tCommand.Parameters("@col").Value = pCols(tIdx)
                        tCommand.Parameters("@row").Value = pRows(tIdx)
                        tCommand.ExecuteNonQuery()
                    Next
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Replace m_schedule rows for one event (delete all then insert new rows).
    ''' Seq starts from 0.
    ''' </summary>
    Public Sub ReplaceSchedule(pEventId As Integer, pRowTypes As List(Of Integer), pRoundCds As List(Of Integer), pRoundNums As List(Of Integer), pClassIds As List(Of Integer), pHeats As List(Of String), pDispNames As List(Of String), pDurationMins As List(Of Integer), pStartTimes As List(Of String))
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Same replace pattern as ReplaceFinalOrder. The delete and the inserts share
                    ' one transaction and one command.
                    tCommand.CommandText = "delete from m_schedule where event_id = @event_id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.ExecuteNonQuery()

                    tCommand.CommandText = "insert into m_schedule(event_id, seq, row_type, round_cd, round_num, class_id, heat, disp_name, duration_min, start_time) values(@event_id, @seq, @row_type, @round_cd, @round_num, @class_id, @heat, @disp_name, @duration_min, @start_time)"
                    tCommand.Parameters.AddWithValue("@seq", 0)
                    tCommand.Parameters.AddWithValue("@row_type", 0)
                    tCommand.Parameters.AddWithValue("@round_cd", 0)
                    tCommand.Parameters.AddWithValue("@round_num", 0)
                    tCommand.Parameters.AddWithValue("@class_id", 0)
                    tCommand.Parameters.AddWithValue("@heat", "")
                    tCommand.Parameters.AddWithValue("@disp_name", "")
                    tCommand.Parameters.AddWithValue("@duration_min", 0)
                    tCommand.Parameters.AddWithValue("@start_time", "")
                    For tIdx As Integer = 0 To pRowTypes.Count - 1
                        ' seq is the list index, so the first row is 0 and the stored order
                        ' matches the list order. The other eight lists are indexed in parallel
                        ' with pRowTypes.
                        tCommand.Parameters("@seq").Value = tIdx
                        tCommand.Parameters("@row_type").Value = pRowTypes(tIdx)
                        tCommand.Parameters("@round_cd").Value = pRoundCds(tIdx)
                        tCommand.Parameters("@round_num").Value = pRoundNums(tIdx)
                        tCommand.Parameters("@class_id").Value = pClassIds(tIdx)
                        tCommand.Parameters("@heat").Value = pHeats(tIdx)
                        tCommand.Parameters("@disp_name").Value = pDispNames(tIdx)
                        tCommand.Parameters("@duration_min").Value = pDurationMins(tIdx)
                        tCommand.Parameters("@start_time").Value = pStartTimes(tIdx)
                        tCommand.ExecuteNonQuery()
                    Next
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Upsert m_schedule_conf row for an event.
    ''' </summary>
    Public Sub UpsertScheduleConf(pEventId As Integer, pInterchangeMin As Integer, pEventFingerprint As String)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@interchange_min", pInterchangeMin)
                    tCommand.Parameters.AddWithValue("@event_fingerprint", pEventFingerprint)
                    ' Upsert: the UPDATE's row count tells whether the event already has a
                    ' settings row. If not, the same bound parameters feed the INSERT.
                    tCommand.CommandText = "update m_schedule_conf set interchange_min = @interchange_min, event_fingerprint = @event_fingerprint where event_id = @event_id"
                    If tCommand.ExecuteNonQuery() = 0 Then
                        tCommand.CommandText = "insert into m_schedule_conf(event_id, interchange_min, event_fingerprint) values(@event_id, @interchange_min, @event_fingerprint)"
                        tCommand.ExecuteNonQuery()
                    End If
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Register timing data to the hide target.
    ''' </summary>
    Public Sub InsertSuggestHide(pTpNo As String, pDriverName As String, pDriverMemo As String, pDriverTeam As String)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' "insert or ignore" skips a row already present under the four-column primary
                    ' key, so hiding the same data twice is harmless.
                    tCommand.CommandText = "insert or ignore into m_suggest_hide(tp_no, driver_name, driver_memo, driver_team) values(@tp_no, @driver_name, @driver_memo, @driver_team)"
                    tCommand.Parameters.AddWithValue("@tp_no", pTpNo)
                    tCommand.Parameters.AddWithValue("@driver_name", pDriverName)
                    tCommand.Parameters.AddWithValue("@driver_memo", pDriverMemo)
                    tCommand.Parameters.AddWithValue("@driver_team", pDriverTeam)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Remove timing data from the hide target.
    ''' </summary>
    Public Sub DeleteSuggestHide(pTpNo As String, pDriverName As String, pDriverMemo As String, pDriverTeam As String)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Matches on all four columns exactly. The values must be the ones used when
                    ' the row was inserted.
                    tCommand.CommandText = "delete from m_suggest_hide where tp_no = @tp_no and driver_name = @driver_name and driver_memo = @driver_memo and driver_team = @driver_team"
                    tCommand.Parameters.AddWithValue("@tp_no", pTpNo)
                    tCommand.Parameters.AddWithValue("@driver_name", pDriverName)
                    tCommand.Parameters.AddWithValue("@driver_memo", pDriverMemo)
                    tCommand.Parameters.AddWithValue("@driver_team", pDriverTeam)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Add m_class columns to SQLCommand (value reading from DBs).
    ''' </summary>
    Private Sub AddClassParameters(pCommand As SQLiteCommand, pClass As CRaceClass)

        With pClass
            pCommand.Parameters.AddWithValue("@event_id", .EventId)
            pCommand.Parameters.AddWithValue("@id", .ID)
            pCommand.Parameters.AddWithValue("@class_name", .ClassName)
            pCommand.Parameters.AddWithValue("@cp_race_mode", CInt(.CPRaceMode))
            pCommand.Parameters.AddWithValue("@cp_race_time", .CPRaceTime)
            pCommand.Parameters.AddWithValue("@cp_race_type", CInt(.CPRaceType))
            pCommand.Parameters.AddWithValue("@cp_start_type", CInt(.CPStartType))
            pCommand.Parameters.AddWithValue("@cp_heat_max_size", .CPHeatMaxSize)
            pCommand.Parameters.AddWithValue("@cp_heat_count", .CPHeatCount)
            pCommand.Parameters.AddWithValue("@cp_grid_order", CInt(.CPGridOrder))
            pCommand.Parameters.AddWithValue("@cp_point_num", .CPPointNumber)
            pCommand.Parameters.AddWithValue("@qf_race_mode", CInt(.QFRaceMode))
            pCommand.Parameters.AddWithValue("@qf_race_time", .QFRaceTime)
            pCommand.Parameters.AddWithValue("@qf_race_type", CInt(.QFRaceType))
            pCommand.Parameters.AddWithValue("@qf_start_type", CInt(.QFStartType))
            pCommand.Parameters.AddWithValue("@qf_heat_max_size", .QFHeatMaxSize)
            pCommand.Parameters.AddWithValue("@qf_heat_count", .QFHeatCount)
            pCommand.Parameters.AddWithValue("@qf_grid_order", CInt(.QFGridOrder))
            pCommand.Parameters.AddWithValue("@qf_point_num", .QFPointNumber)
            pCommand.Parameters.AddWithValue("@final_race_mode", CInt(.FinalRaceMode))
            pCommand.Parameters.AddWithValue("@final_race_time", .FinalRaceTime)
            pCommand.Parameters.AddWithValue("@final_race_type", CInt(.FinalRaceType))
            pCommand.Parameters.AddWithValue("@final_race_time_a", .FinalRaceTimeA)
            pCommand.Parameters.AddWithValue("@final_start_type", CInt(.FinalStartType))
            pCommand.Parameters.AddWithValue("@final_heat_max_size", .FinalHeatMaxSize)
            pCommand.Parameters.AddWithValue("@final_heat_max_size_a", .FinalHeatMaxSizeA)
            pCommand.Parameters.AddWithValue("@final_heat_count", .FinalHeatCount)
            pCommand.Parameters.AddWithValue("@final_grid_order", CInt(.FinalGridOrder))
            pCommand.Parameters.AddWithValue("@final_point_num", .FinalPointNumber)
        End With

    End Sub


    ''' <summary>
    ''' Insert new class record.
    ''' </summary>
    Public Sub InsertClass(pClass As CRaceClass)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' sort_order is computed in SQL as one past the highest in the event. Existing
                    ' orders 1, 2 and 3 give the new class 4, and an event with no classes gives
                    ' ifnull(NULL, 0) + 1 = 1.
                    tCommand.CommandText = "insert into m_class(event_id, id, class_name, cp_race_mode, cp_race_time, cp_race_type, cp_start_type, cp_heat_max_size, cp_heat_count, cp_grid_order, cp_point_num, " & _
                        "qf_race_mode, qf_race_time, qf_race_type, qf_start_type, qf_heat_max_size, qf_heat_count, qf_grid_order, qf_point_num, " & _
                        "final_race_mode, final_race_time, final_race_type, final_race_time_a, final_start_type, final_heat_max_size, final_heat_max_size_a, final_heat_count, final_grid_order, final_point_num, sort_order) " & _
                        "values(@event_id, @id, @class_name, @cp_race_mode, @cp_race_time, @cp_race_type, @cp_start_type, @cp_heat_max_size, @cp_heat_count, @cp_grid_order, @cp_point_num, " & _
                        "@qf_race_mode, @qf_race_time, @qf_race_type, @qf_start_type, @qf_heat_max_size, @qf_heat_count, @qf_grid_order, @qf_point_num, " & _
                        "@final_race_mode, @final_race_time, @final_race_type, @final_race_time_a, @final_start_type, @final_heat_max_size, @final_heat_max_size_a, @final_heat_count, @final_grid_order, @final_point_num, " & _
                        "(select ifnull(max(sort_order), 0) + 1 from m_class where event_id = @event_id))"
                    AddClassParameters(tCommand, pClass)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update class record.
    ''' </summary>
    Public Sub UpdateClass(pClass As CRaceClass)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' event_id and id are only used in the WHERE clause, so they identify the
                    ' class and cannot be changed here. sort_order is left as it is.
                    tCommand.CommandText = "update m_class set class_name = @class_name, cp_race_mode = @cp_race_mode, cp_race_time = @cp_race_time, cp_race_type = @cp_race_type, cp_start_type = @cp_start_type, " & _
                        "cp_heat_max_size = @cp_heat_max_size, cp_heat_count = @cp_heat_count, cp_grid_order = @cp_grid_order, cp_point_num = @cp_point_num, " & _
                        "qf_race_mode = @qf_race_mode, qf_race_time = @qf_race_time, qf_race_type = @qf_race_type, qf_start_type = @qf_start_type, " & _
                        "qf_heat_max_size = @qf_heat_max_size, qf_heat_count = @qf_heat_count, qf_grid_order = @qf_grid_order, qf_point_num = @qf_point_num, " & _
                        "final_race_mode = @final_race_mode, final_race_time = @final_race_time, final_race_type = @final_race_type, final_race_time_a = @final_race_time_a, " & _
                        "final_start_type = @final_start_type, final_heat_max_size = @final_heat_max_size, final_heat_max_size_a = @final_heat_max_size_a, final_heat_count = @final_heat_count, " & _
                        "final_grid_order = @final_grid_order, final_point_num = @final_point_num where event_id = @event_id and id = @id"
                    AddClassParameters(tCommand, pClass)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delete class.
    ''' </summary>
    Public Sub DeleteClass(pEventId As Integer, pClassId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    tCommand.CommandText = "delete from m_class where event_id = @event_id and id = @id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@id", pClassId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update a entry record.
    ''' </summary>
    Public Sub UpdateEntry(pDriver As CRaceDriver)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Keyed by id. The entry can be moved to another event or class, and the
                    ' (event_id, class_id, tp_no) unique index still applies to the result.
                    tCommand.CommandText = "update m_entry set event_id = @event_id, class_id = @class_id, tp_no = @tp_no, " & _
                        "driver_name = @driver_name, driver_memo = @driver_memo, driver_team = @driver_team, mail_add = '', " & _
                        "cp_order = @cp_order, cp_heat = @cp_heat, cp_car_no = @cp_car_no, " & _
                        "qf_order = @qf_order, qf_heat = @qf_heat, qf_car_no = @qf_car_no, " & _
                        "final_order = @final_order, final_heat = @final_heat, final_car_no = @final_car_no where id = @id"

                    With pDriver
                        tCommand.Parameters.AddWithValue("@event_id", .EventID)
                        tCommand.Parameters.AddWithValue("@class_id", .ClassID)
                        tCommand.Parameters.AddWithValue("@tp_no", .TpNo)
                        tCommand.Parameters.AddWithValue("@driver_name", .DriverName)
                        tCommand.Parameters.AddWithValue("@driver_memo", .DriverSub)
                        tCommand.Parameters.AddWithValue("@driver_team", .DriverTeam)
                        tCommand.Parameters.AddWithValue("@cp_order", .CPOrder)
                        tCommand.Parameters.AddWithValue("@cp_heat", .CPHeat)
                        tCommand.Parameters.AddWithValue("@cp_car_no", .CPCarNo)
                        tCommand.Parameters.AddWithValue("@qf_order", .QFOrder)
                        tCommand.Parameters.AddWithValue("@qf_heat", .QFHeat)
                        tCommand.Parameters.AddWithValue("@qf_car_no", .QFCarNo)
                        tCommand.Parameters.AddWithValue("@final_order", .FinalOrder)
                        tCommand.Parameters.AddWithValue("@final_heat", .FinalHeat)
                        tCommand.Parameters.AddWithValue("@final_car_no", .FinalCarNo)
                        tCommand.Parameters.AddWithValue("@id", .ID)
                    End With

                    tCommand.ExecuteNonQuery()

                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delet entry record.
    ''' </summary>
    Public Sub DeleteEntry(pId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Removes only the m_entry row. m_car_no rows built from it stay until
                    ' WriteCarNo rebuilds that heat.
                    tCommand.CommandText = "delete from m_entry where id = @id"
                    tCommand.Parameters.AddWithValue("@id", pId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update order for m_entry rows in batch (e.g. drag-and-drop reorder).
    ''' </summary>
    Public Sub UpdateEntryOrderBatch(pRoundCd As CDecoder_Base.RoundCdType, pIds As List(Of Integer), pOrders As List(Of Integer))
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Dim tPrefix As String = RoundPrefix(pRoundCd)
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Sets the round's order column, for example final_order, for each id. The two
                    ' lists are parallel, and pIds sets the count.
                    tCommand.CommandText = "update m_entry set " & tPrefix & "_order = @order_val where id = @id"
                    Dim pOrder = tCommand.Parameters.Add("@order_val", System.Data.DbType.Int32)
                    Dim pId = tCommand.Parameters.Add("@id", System.Data.DbType.Int32)
                    For tIdx As Integer = 0 To pIds.Count - 1
                        pOrder.Value = pOrders(tIdx)
                        pId.Value = pIds(tIdx)
                        tCommand.ExecuteNonQuery()
                    Next
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Copy heat/car_no from CP round to QF round for all entries in a class.
    ''' </summary>
    Public Sub CopyEntryHeatFromCP(pEventId As Integer, pClassId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' The copy is row by row within one class, so each entry's CP heat and car
                    ' number become its QF values. Final values are untouched.
                    tCommand.CommandText = "update m_entry set qf_heat = cp_heat, qf_car_no = cp_car_no where event_id = @event_id and class_id = @class_id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@class_id", pClassId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Copy round_heat_count from CP round to QF round for a class.
    ''' </summary>
    Public Sub CopyClassHeatCountFromCP(pEventId As Integer, pClassId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Copies the CP heat count to the QF heat count for one class only.
                    tCommand.CommandText = "update m_class set qf_heat_count = cp_heat_count where event_id = @event_id and id = @id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@id", pClassId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update grid_order for a round in m_class.
    ''' </summary>
    Public Sub UpdateClassGridOrder(pEventId As Integer, pRoundCd As CDecoder_Base.RoundCdType, pGridOrder As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' No class filter: every class in the event gets the same grid order for that
                    ' round.
                    tCommand.CommandText = "update m_class set " & RoundPrefix(pRoundCd) & "_grid_order = @grid_order where event_id = @event_id"
                    tCommand.Parameters.AddWithValue("@grid_order", pGridOrder)
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delete all entries for a class.
    ''' </summary>
    Public Sub DeleteEntriesByClass(pEventId As Integer, pClassId As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' Removes the class's entries from m_entry only. The m_class row and the
                    ' result tables are left as they are.
                    tCommand.CommandText = "delete from m_entry where event_id = @event_id and class_id = @class_id"
                    tCommand.Parameters.AddWithValue("@event_id", pEventId)
                    tCommand.Parameters.AddWithValue("@class_id", pClassId)
                    tCommand.ExecuteNonQuery()
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    '----- TMP Setting Write -----
    ''' <summary>
    ''' Save TP parameters.
    ''' </summary>
    Public Sub SaveTPInfo(pTpNo As String, pDriverName As String, pDriverNameSub As String, pTeamName As String, pClassName As String, pMailAdd As String, pHideData As Integer)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' The update leaves the password and time_read columns unchanged. A new row
                    ' gets an empty password and time_read 0 from the INSERT.
                    tCommand.Parameters.AddWithValue("@tp_no", pTpNo)
                    tCommand.Parameters.AddWithValue("@driver_name", pDriverName)
                    tCommand.Parameters.AddWithValue("@driver_name_sub", pDriverNameSub)
                    tCommand.Parameters.AddWithValue("@team", pTeamName)
                    tCommand.Parameters.AddWithValue("@class", pClassName)
                    tCommand.Parameters.AddWithValue("@mail_add", pMailAdd)
                    tCommand.Parameters.AddWithValue("@data_hide", pHideData)

                    ' Try Update
                    tCommand.CommandText = "update m_tp set driver_name = @driver_name, driver_name_sub = @driver_name_sub, team = @team, class = @class, mail_add = @mail_add, data_hide = @data_hide where tp_no = @tp_no"
                    ' No row matched the tp_no, so the insert below supplies all nine columns by
                    ' position.
                    If tCommand.ExecuteNonQuery() = 0 Then
                        ' Record not found >> Insert
                        tCommand.CommandText = "insert into m_tp values(@tp_no, @driver_name, @driver_name_sub, @team, @class, @mail_add, '', 0, @data_hide)"
                        tCommand.ExecuteNonQuery()
                    End If
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Write for parametor value.
    ''' </summary>
    ''' <param name="pKey">Key</param>
    ''' <param name="pValue">Value</param>
    Public Sub SetParam(pKey As String, pValue As String)
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    tCommand.Parameters.AddWithValue("@key", pKey)
                    tCommand.Parameters.AddWithValue("@value", pValue)
                    ' Try Update
                    tCommand.CommandText = "update m_param set value = @value where key = @key"
                    ' Same upsert as SetParamNoLock, but here under LockObj and inside its own
                    ' transaction.
                    If tCommand.ExecuteNonQuery() = 0 Then
                        ' Record not found >> Insert
                        tCommand.CommandText = "insert into m_param values(@key, @value)"
                        tCommand.ExecuteNonQuery()
                    End If
                End Using
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Delete all lap data.
    ''' </summary>
    Public Sub DeleteAllLapData()
        SyncLock LockObj
            OpenDB_TRS()
            Try
                ' Only practice mode deletes anything. In race mode a BEGIN and COMMIT still run
                ' with no work between them.
                If AppMode = CDecoder_Base.AppModeType.amPractice Then
                    Using tCommand As SQLiteCommand = _connection.CreateCommand()
                        ' Practice
                        tCommand.CommandText = "delete from session_d"
                        tCommand.ExecuteNonQuery()
                        tCommand.CommandText = "delete from session_h"
                        tCommand.ExecuteNonQuery()
                        ' Resetting the counter to 0 makes the next GetSeq or GetNextId for this
                        ' key return 1. If the row does not exist, nothing changes and GetSeq
                        ' inserts it with 1 on first use.
                        tCommand.CommandText = "update sys_id_seq set value=0 where id_name = 'session_id' "
                        tCommand.ExecuteNonQuery()
                    End Using

                ElseIf AppMode = CDecoder_Base.AppModeType.amRace Then
                    ' Race
                End If
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock

    End Sub


    ''' <summary>
    ''' Delete lap data earlier than date
    ''' </summary>
    Public Sub DeleteLapDataEarlier(pMonth As Integer)
        ' A zero month count returns before any lock or transaction is taken.
        If pMonth = 0 Then
            ' Nothing to do for 0 month.
            Return
        End If

        SyncLock LockObj
            OpenDB_TRS()
            Try
                ' Cutoff at midnight, pMonth months before today. A negative pMonth moves the
                ' cutoff into the future.
                Dim tTargetDate As DateTime = Today.AddMonths(-pMonth)
                Dim tLastDeleteSessionID As Integer = 0
                ' Search SessionID.
                Using tCommand As SQLiteCommand = _connection.CreateCommand()
                    ' session_start_time is text, so this comparison follows string order, which
                    ' matches time order only when start times are stored in the same format. Only
                    ' the highest session_id starting at or before the cutoff is kept.
                    tCommand.CommandText = "select session_id from session_h where session_start_time <= @target_date order by session_id desc limit 1"
                    tCommand.Parameters.AddWithValue("@target_date", tTargetDate.ToString("yyyy-MM-dd 00:00:00"))
                    Dim val = tCommand.ExecuteScalar()
                    If (val Is Nothing) OrElse (IsDBNull(val)) Then
                        ' All data preceding the target date has already been deleted from the DB.
                    Else
                        ' There is session data subject to deletion.
                        tLastDeleteSessionID = CInt(val)
                    End If
                End Using

                ' Delete session.
                If AppMode = CDecoder_Base.AppModeType.amPractice Then

                    Using tCommand As SQLiteCommand = _connection.CreateCommand()
                        ' Deletes by id rather than by date, so every session with a smaller id
                        ' goes too. This matches the cutoff as long as session ids grow with start
                        ' time.
                        tCommand.Parameters.AddWithValue("@last_session_id", tLastDeleteSessionID)

                        ' Delete session_d
                        tCommand.CommandText = "delete from session_d where session_id <= @last_session_id"
                        tCommand.ExecuteNonQuery()

                        ' Delete session_h
                        tCommand.CommandText = "delete from session_h where session_id <= @last_session_id"
                        tCommand.ExecuteNonQuery()
                    End Using

                ElseIf AppMode = CDecoder_Base.AppModeType.amRace Then
                    ' Race
                End If
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Backup current DB
    ''' </summary>
    Public Sub BackupLapData()
        ' Lock Object 
        SyncLock LockObj
            ' Copies the database file under the lock so no write from this instance runs during
            ' the copy.
            If System.IO.File.Exists(DBFileName & ".db") Then
                ' The suffix stamps the current time down to the second. File.Copy throws if the
                ' target already exists, which happens when two backups are made within the same
                ' second.
                System.IO.File.Copy(DBFileName & ".db", DBFileName & DateTime.Now.ToString("-yyyy-MM-dd-HH-mm-ss") & ".db")
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Update error flg in session_d
    ''' </summary>
    ''' <param name="pSessionId">session id to update</param>
    ''' <param name="pLap">Lap No to update</param>
    ''' <param name="pErrFlg">New Value</param>
    Public Sub UpdateLapErrorAndRecalc(pSessionId As Integer, pLap As Integer, pErrFlg As Integer)
        ' 従来のLapData()モードのみです。Race用の機能はありません。
        SyncLock LockObj
            OpenDB_TRS()
            Try
                Using tcommand As SQLiteCommand = _connection.CreateCommand
                    ' Updates only the flag of the named lap. The header totals are then
                    ' recomputed in the same transaction, so both changes commit together.
                    tcommand.CommandText = "update session_d set error_flg = @error_flg where session_id = @session_id and lap = @lap"
                    tcommand.Parameters.AddWithValue("@error_flg", pErrFlg)
                    tcommand.Parameters.AddWithValue("@session_id", pSessionId)
                    tcommand.Parameters.AddWithValue("@lap", pLap)
                    tcommand.ExecuteNonQuery()
                End Using
                ' The recalculation reads session_d on this connection inside the open
                ' transaction, so it sees the flag just written.
                RecalcSessionHInTr(pSessionId)       ' Call in Transaction
            Finally
                CloseDB_TRC()
            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' Re-calc the contbestLap etc in session_H. (Call in transaction in UpdataLapErrorAndRecalc().)
    ''' </summary>
    ''' <param name="pSessionId">Session id to recalc.</param>
    Private Sub RecalcSessionHInTr(pSessionId As Integer)
        ' Call form UpdateLapErrorAndRecalc() in Transaction
        Dim tLaps As Integer
        Dim tBestLap As Integer
        Dim tBestLapAt As Integer
        ' 999999 is the "no value" lap time. A best that is never improved stays at this value,
        ' and lap position 0 means no position was found.
        Dim tContBestLap As Integer = 999999
        Dim tContBestLapAt As Integer = 0
        Dim tCont2BestLap As Integer = 999999
        Dim tCont2BestLapAt As Integer = 0
        Dim tSessionTime As Integer
        Dim tAveLap As Integer

        ' Load session_d 
        Dim tdt As New System.Data.DataTable
        Using tcommand As SQLiteCommand = _connection.CreateCommand
            tcommand.CommandText = "select * from session_d where session_id = @session_id order by lap"
            tcommand.Parameters.AddWithValue("@session_id", pSessionId)
            Using tDataAdapter As New System.Data.SQLite.SQLiteDataAdapter(tcommand)
                tDataAdapter.Fill(tdt)
            End Using
        End Using

        ' Create contbestLap etc.
        Dim tReadLapTime As Integer = 999999
        Dim t1LapAgoTime As Integer = 999999
        Dim t2LapAgoTime As Integer = 999999
        ' Starts at row index 1, so the first row in lap order is never read as a lap time. Window
        ' positions are row indices.
        For tLapCnt As Integer = 1 To tdt.Rows.Count - 1
            With tdt.Rows(tLapCnt)
                ' The window shifts by one lap: the current time moves back one place and the
                ' oldest time is dropped.
                t2LapAgoTime = t1LapAgoTime
                t1LapAgoTime = tReadLapTime
                tReadLapTime = CInt(.Item("lap_time"))
                ' An error lap is penalised by 999999, so any window containing it averages far
                ' above a clean window.
                If .Item("error_flg") = 1 Then
                    tReadLapTime = tReadLapTime + 999999
                End If
                ' Cont Best Lap
                If tContBestLap > Math.Truncate((tReadLapTime + t1LapAgoTime + t2LapAgoTime) / 3) Then
                    tContBestLap = Math.Truncate((tReadLapTime + t1LapAgoTime + t2LapAgoTime) / 3)
                    ' The position is the row index of the first lap in the winning three-lap
                    ' window.
                    tContBestLapAt = tLapCnt - 2
                End If
                ' cont2 best lap
                If tCont2BestLap > Math.Truncate((tReadLapTime + t1LapAgoTime) / 2) Then
                    tCont2BestLap = Math.Truncate((tReadLapTime + t1LapAgoTime) / 2)
                    tCont2BestLapAt = tLapCnt - 1
                End If
            End With
        Next
        tdt.Dispose()


        ' Get best lap

        Dim tOK As Boolean = False
        Dim tFirst As Boolean = True
        Using tcommand As SQLiteCommand = _connection.CreateCommand
            ' Only rows with error_flg 0 count. The lap count is the number of such rows minus
            ' one, and zero lap times are turned into NULL so min() skips them.
            tcommand.CommandText = "select count(*) - 1 laps, min(case when lap_time = 0 then null else lap_time end) best_lap, max(session_time) as session_time from session_d where error_flg=0 and session_id = @session_id"
            tcommand.Parameters.AddWithValue("@session_id", pSessionId)
            Using tdr As SQLiteDataReader = tcommand.ExecuteReader

                ' An aggregate query without GROUP BY returns one row even when no lap matches.
                If tdr.Read AndAlso tdr.HasRows Then

                    tOK = True
                    tSessionTime = CInt(tdr("session_time"))
                    tLaps = CInt(tdr("laps"))

                    ' best_lap is NULL when every remaining lap time is 0, which takes the branch
                    ' that treats all laps as errors.
                    If IsDBNull(tdr("best_lap")) Then
                        tFirst = True
                    Else
                        tFirst = False
                        tBestLap = CInt(tdr("best_lap"))
                    End If
                Else
                    tOK = False
                End If

            End Using
        End Using


        If tOK Then

            If tFirst Then
                ' all lap errors
                tBestLap = 999999
                tBestLapAt = 0
                tAveLap = 999999
            Else
                ' Get best lap lap no.
                Using tcommand As SQLiteCommand = _connection.CreateCommand
                    ' Finds the lap number holding the best time. If several laps share that time,
                    ' the first row returned is used.
                    tcommand.CommandText = "select lap from session_d where error_flg=0 and session_id = @session_id and lap_time = @lap_time"
                    tcommand.Parameters.AddWithValue("@session_id", pSessionId)
                    tcommand.Parameters.AddWithValue("@lap_time", tBestLap)
                    Using tdr As SQLiteDataReader = tcommand.ExecuteReader
                        tdr.Read()
                        tBestLapAt = CInt(tdr("lap"))
                    End Using
                End Using
                ' Average lap is total session time over valid laps, truncated. Example: 90000
                ' over 3 laps gives 30000.
                tAveLap = CInt(Math.Truncate(tSessionTime / tLaps))
            End If

            ' Write contBestLap, avelap
            Using tcommand As SQLiteCommand = _connection.CreateCommand
                ' Overwrites every derived header column in one statement, keyed by session_id.
                tcommand.CommandText = "update session_h set laps = @laps, best_lap = @best_lap, best_lap_at = @best_lap_at, session_time = @session_time, ave_lap = @ave_lap, cont_best_lap = @cont_best_lap, cont_best_lap_at = @cont_best_lap_at, cont2_best_lap = @cont2_best_lap, cont2_best_lap_at = @cont2_best_lap_at where session_id = @session_id"
                tcommand.Parameters.AddWithValue("@laps", tLaps)
                tcommand.Parameters.AddWithValue("@best_lap", tBestLap)
                tcommand.Parameters.AddWithValue("@best_lap_at", tBestLapAt)
                tcommand.Parameters.AddWithValue("@session_time", tSessionTime)
                tcommand.Parameters.AddWithValue("@ave_lap", tAveLap)
                tcommand.Parameters.AddWithValue("@cont_best_lap", tContBestLap)
                tcommand.Parameters.AddWithValue("@cont_best_lap_at", tContBestLapAt)
                tcommand.Parameters.AddWithValue("@cont2_best_lap", tCont2BestLap)
                tcommand.Parameters.AddWithValue("@cont2_best_lap_at", tCont2BestLapAt)
                tcommand.Parameters.AddWithValue("@session_id", pSessionId)
                tcommand.ExecuteNonQuery()
            End Using
        End If

    End Sub


    ''' <summary>
    ''' Update data to session_h from session_d.
    ''' </summary>
    Public Sub UpdateSessionH(pLapData As LapData)
        ' No lock, no OpenDB and no transaction: the caller must hold LockObj with the connection
        ' open. The row is found by sessionID and its running totals are overwritten.
        Using tCommand As SQLiteCommand = _connection.CreateCommand()

            ' Update session_h
            tCommand.CommandText = "update session_h set tp_no=@tp_no, session_start_time=@session_start_time, session_time=@session_time, laps=@laps, " & _
                        "last_lap=@last_lap, best_lap=@best_lap, best_lap_at=@best_lap_at, cont_best_lap=@cont_best_lap, cont_best_lap_at=@cont_best_lap_at, ave_lap=@ave_lap, run_flg=@run_flg, goal_flg=@goal_flg, " & _
                        "cont2_best_lap=@cont2_best_lap, cont2_best_lap_at=@cont2_best_lap_at " & _
                        "where session_id=@session_id"
            With pLapData
                ' A Nothing string is stored as empty text, so the column never receives NULL from
                ' this path.
                tCommand.Parameters.AddWithValue("@tp_no", (If((.TPNum) IsNot Nothing, .TPNum, "")))
                tCommand.Parameters.AddWithValue("@session_start_time", (If(.sessionStartTimeStr IsNot Nothing, .sessionStartTimeStr, "")))
                tCommand.Parameters.AddWithValue("@session_time", .sessionTime)
                ' Stored laps exclude error laps. Example: laps 12 with errorCnt 2 stores 10.
                tCommand.Parameters.AddWithValue("@laps", .laps - .errorCnt)
                tCommand.Parameters.AddWithValue("@last_lap", .lastLapTime)
                tCommand.Parameters.AddWithValue("@best_lap", .bestLap)
                tCommand.Parameters.AddWithValue("@best_lap_at", .bestLapAt)
                tCommand.Parameters.AddWithValue("@cont_best_lap", .contBestLap)
                tCommand.Parameters.AddWithValue("@cont_best_lap_at", .contBestLapAt)
                tCommand.Parameters.AddWithValue("@ave_lap", .AveLap)
                tCommand.Parameters.AddWithValue("@run_flg", .runFlg)
                tCommand.Parameters.AddWithValue("@goal_flg", .goalFlg)      ' Race
                tCommand.Parameters.AddWithValue("@cont2_best_lap", .cont2BestLap)
                tCommand.Parameters.AddWithValue("@cont2_best_lap_at", .cont2BestLapAt)
                tCommand.Parameters.AddWithValue("@session_id", .sessionID)
            End With
            tCommand.ExecuteNonQuery()
        End Using

    End Sub


    ''' <summary>
    ''' Get sequence in m_seq (Lock and sync in calling process, not here).
    ''' </summary>
    Public Function GetSeq(pSeqKey As String) As Integer

        Dim tReadOK As Boolean = False
        Dim tNewId As Integer = 0

        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            tCommand.CommandText = "update sys_id_seq set value=value+1 where id_name = @id_name"
            tCommand.Parameters.AddWithValue("@id_name", pSeqKey)
            ' For a key not yet present, this UPDATE matches 0 rows. The read below then finds
            ' nothing, and the insert branch creates the row.
            tCommand.ExecuteNonQuery()
        End Using


        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            tCommand.CommandText = "select value from sys_id_seq where id_name = @id_name"
            tCommand.Parameters.AddWithValue("@id_name", pSeqKey)
            Using tdr As SQLiteDataReader = tCommand.ExecuteReader
                If tdr.Read Then
                    tReadOK = True
                    tNewId = CInt(tdr("value").ToString)
                End If
            End Using
        End Using


        ' First use of a key: the row is created with 1 and 1 is returned. Later calls get 2, 3
        ' and so on.
        If Not tReadOK Then

            Using tCommand As SQLiteCommand = _connection.CreateCommand()
                tCommand.CommandText = "insert into sys_id_seq values(@id_name, 1)"
                tCommand.Parameters.AddWithValue("@id_name", pSeqKey)
                tCommand.ExecuteNonQuery()
            End Using

            tNewId = 1

        End If

        Return tNewId

    End Function


    ''' <summary>
    ''' Write new header data to session_h.
    ''' </summary>
    Public Sub WriteSessionH(pLapData As LapData)
        ' Inserts the header for a new session with run_flg 1 and delete_flg 0. goal_flg,
        ' lap_adjust and time_adjust start at 0. Takes no lock and opens nothing, so the caller
        ' must hold LockObj on an open connection.
        Using tCommand As SQLiteCommand = _connection.CreateCommand()

            ' session_hに新規行追加　(run_flg=1事前書き込み）
            tCommand.CommandText = "insert into session_h(session_id, tp_no, session_start_time, session_time, laps, last_lap, best_lap, best_lap_at, " & _
                    "cont_best_lap, cont_best_lap_at, run_flg, delete_flg, ave_lap, event_id, class_id, round_cd, " & _
                    "round_num, heat, goal_flg, lap_adjust, time_adjust, cont2_best_lap, cont2_best_lap_at) " & _
                    "values(@session_id, @tp_no, @session_start_time, @session_time, @laps, @last_lap, @best_lap, @best_lap_at, " & _
                    "@cont_best_lap, @cont_best_lap_at, 1, 0, @ave_lap, @event_id, @class_id, @round_cd, @round_num, @heat, 0, 0, 0, @cont2_best_lap, @cont2_best_lap_at)"

            With pLapData
                tCommand.Parameters.AddWithValue("@session_id", .sessionID)
                tCommand.Parameters.AddWithValue("@tp_no", (If(.TPNum IsNot Nothing, .TPNum, "")))
                tCommand.Parameters.AddWithValue("@session_start_time", (If(.sessionStartTimeStr IsNot Nothing, .sessionStartTimeStr, "")))
                tCommand.Parameters.AddWithValue("@session_time", .sessionTime)
                tCommand.Parameters.AddWithValue("@laps", .laps)
                tCommand.Parameters.AddWithValue("@last_lap", .lastLapTime)     ' Race(Entry=last CP) = -1
                tCommand.Parameters.AddWithValue("@best_lap", .bestLap)
                tCommand.Parameters.AddWithValue("@best_lap_at", .bestLapAt)
                tCommand.Parameters.AddWithValue("@cont_best_lap", .contBestLap)      ' Race(Entry=last CP) = -1
                tCommand.Parameters.AddWithValue("@cont_best_lap_at", .contBestLapAt)
                tCommand.Parameters.AddWithValue("@ave_lap", .AveLap)

                tCommand.Parameters.AddWithValue("@event_id", .eventID)
                tCommand.Parameters.AddWithValue("@class_id", .classID)      ' Race
                tCommand.Parameters.AddWithValue("@round_cd", .roundCd)
                tCommand.Parameters.AddWithValue("@round_num", .roundNum)
                ' Missing strings become empty text, so IsRestart and DeleteHeaderData can match
                ' this heat by equality.
                tCommand.Parameters.AddWithValue("@heat", (If(.heatName IsNot Nothing, .heatName, "")))

                tCommand.Parameters.AddWithValue("@cont2_best_lap", .cont2BestLap)
                tCommand.Parameters.AddWithValue("@cont2_best_lap_at", .cont2BestLapAt)
            End With
            tCommand.ExecuteNonQuery()

        End Using

    End Sub


    ''' <summary>
    ''' Write lap data in session_d (add 1 record).
    ''' </summary>
    Public Sub WriteSessionD(pTPNum As String, pSessionId As Integer, pRecTime As String, pPassTime As Long, pNumOfHit As Integer, pSigStrength As Integer, pLapTime As Integer, pLap As Integer, ByRef pSessionTime As Long, pErrFlg As Boolean)

        ' The Boolean becomes 0 or 1, the values that RecalcSessionHInTr and its queries test
        ' error_flg against.
        Dim tErrFlg As Integer
        If pErrFlg Then
            tErrFlg = 1
        Else
            tErrFlg = 0
        End If

        ' Appends one lap row. The (session_id, lap) primary key makes writing the same lap twice
        ' fail. No lock or transaction is taken here.
        Using tCommand As SQLiteCommand = _connection.CreateCommand()

            ' Write lap data
            tCommand.CommandText = "insert into session_d(rec_time, session_id, pass_time, session_time, lap, lap_time, hit, strength, error_flg) values(@rec_time, @session_id, @pass_time, @session_time, @lap, @lap_time, @hit, @strength, @error_flg)"
            tCommand.Parameters.AddWithValue("@rec_time", If(pRecTime IsNot Nothing, pRecTime, ""))
            tCommand.Parameters.AddWithValue("@session_id", pSessionId)
            tCommand.Parameters.AddWithValue("@pass_time", pPassTime)
            ' pSessionTime is only read here. Its value is stored as the lap's session time.
            tCommand.Parameters.AddWithValue("@session_time", pSessionTime)
            tCommand.Parameters.AddWithValue("@lap", pLap)
            tCommand.Parameters.AddWithValue("@lap_time", pLapTime)
            tCommand.Parameters.AddWithValue("@hit", pNumOfHit)
            tCommand.Parameters.AddWithValue("@strength", pSigStrength)
            tCommand.Parameters.AddWithValue("@error_flg", tErrFlg)
            tCommand.ExecuteNonQuery()
        End Using


    End Sub


    ' Retrieve information on driver name, car number, and heat for the specified TP number.
    ' Practicingのある上部に表示するためTPNo = Driver Nameに設定するとともに、DB検索のみに利用するTPNoは次のロジックで取得。
    '  1.m_carnoに未読み込みのドライバーだった場合（出走登録されていない場合）、そのままTPNoに無名表示こちらのTPNoはネット検索にも使用
    Public Sub GetDriverInfoPractice(pTPN As String, ByRef pDriverName As String, ByRef pClassName As String, ByRef pTeamName As String, ByRef pHide As Boolean)

        ' Open DB after locked
        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            ' Looks up practice TP settings in m_tp by TP number. A Nothing TP number is searched
            ' as empty text.
            tCommand.CommandText = "select driver_name, team, class, data_hide from m_tp where tp_no = @tp_no"
            tCommand.Parameters.AddWithValue("@tp_no", If(pTPN, ""))
            Using tDataReader As SQLiteDataReader = tCommand.ExecuteReader()
                ' Read is called before HasRows is checked. HasRows is True only when the query
                ' returned a row.
                tDataReader.Read()
                If tDataReader.HasRows = True Then
                    If IsDBNull(tDataReader("driver_name")) = False Then
                        pDriverName = CStr(tDataReader("driver_name"))
                    Else
                        pDriverName = ""
                    End If

                    If IsDBNull(tDataReader("class")) = False Then
                        pClassName = CStr(tDataReader("class"))
                    Else
                        pClassName = ""
                    End If

                    If IsDBNull(tDataReader("team")) = False Then
                        pTeamName = CStr(tDataReader("team"))
                    Else
                        pTeamName = ""
                    End If

                    If IsDBNull(tDataReader("data_hide")) = False Then
                        ' Only a stored 1 hides the data. Any other value, or NULL, leaves pHide
                        ' False.
                        If tDataReader("data_hide") = 1 Then
                            pHide = True
                        Else
                            pHide = False
                        End If
                    Else
                        pHide = False
                    End If
                    Return
                End If
            End Using
        End Using

        ' Fallback when m_tp has no row: the TP number is shown as the driver name. Class and team
        ' keep whatever the caller passed in.
        pDriverName = pTPN
        pHide = False

    End Sub


    ''' <summary>
    ''' Retrieve information about driver name, class name, and car number for the specified TP number.
    ''' </summary>
    ''' <param name="pTPN">TP number.</param>
    ''' <param name="pDriverName">Driver name.</param>
    ''' <param name="pClassName">Class name.</param>
    ''' <param name="pTeamName">Team name.</param>
    ''' <param name="pCarNo">Car number.</param>
    Public Sub GetDriverInfoRace(pEventId As Integer, pTPN As String, pClassID As Integer, pHeatName As String, pRoundCd As Integer, pRoundNum As Integer, ByRef pDriverName As String, ByRef pClassName As String, ByRef pTeamName As String, ByRef pCarNo As Integer)

        ' Open DB after locked
        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            ' Joins the entry to its class for the class name, then left-joins the heat's m_car_no
            ' row. An entry without a car number still returns, with car_no NULL.
            tCommand.CommandText = "select * from (" & _
                                        "select e.tp_no, e.driver_name, e.driver_team, c.class_name " & _
                                        "from m_entry e, m_class c " & _
                                        "where e.class_id = c.id and e.event_id =c.event_id " & _
                                            "and e.event_id = @event_id " & _
                                            "and e.tp_no = @tp_no " & _
                                            "and e.class_id = @class_id" & _
                                   ") e left join (" & _
                                        "select tp_no, car_no from m_car_no " & _
                                        "where event_id = @event_id" & _
                                            " and class_id = @class_id" & _
                                            " and round_cd = @round_cd" & _
                                            " and round_num = @round_num" & _
                                            " and heat = @heat" & _
                                   ") n on e.tp_no = n.tp_no"
            tCommand.Parameters.AddWithValue("@event_id", pEventId)
            tCommand.Parameters.AddWithValue("@tp_no", If(pTPN, ""))
            tCommand.Parameters.AddWithValue("@class_id", pClassID)
            tCommand.Parameters.AddWithValue("@round_cd", pRoundCd)
            tCommand.Parameters.AddWithValue("@round_num", pRoundNum)
            tCommand.Parameters.AddWithValue("@heat", If(pHeatName, ""))

            Using tDataReader As SQLiteDataReader = tCommand.ExecuteReader()
                tDataReader.Read()

                If tDataReader.HasRows = True Then
                    ' A NULL column leaves the matching ByRef argument as the caller passed it, so
                    ' the caller's initial values act as defaults.
                    If IsDBNull(tDataReader("driver_name")) = False Then pDriverName = CStr(tDataReader("driver_name"))
                    If IsDBNull(tDataReader("class_name")) = False Then pClassName = CStr(tDataReader("class_name"))
                    If IsDBNull(tDataReader("driver_team")) = False Then pTeamName = CStr(tDataReader("driver_team"))
                    If IsDBNull(tDataReader("car_no")) = False Then pCarNo = CInt(tDataReader("car_no"))
                Else
                    ' No entry for this TP in the class: the TP number becomes the driver name,
                    ' and class, team and car number stay as passed in.
                    pDriverName = pTPN
                End If
            End Using
        End Using

    End Sub

    '=========================== Summarize Result (m_carno, session_h >> result_best) Write =======================
    ''' <summary>
    ''' Summarize record for each driver
    ''' </summary>
    Public Sub SummarizeResultBest(pEventID As Integer, pClassID As Integer, pRoundCD As Integer)
        ' 1.m_entryに登録されている人に対して
        ' 　2.スーパーベストラップ：１の人のsession_h(代表lapid=rinc_id)を全部舐めてベストラップを持つsession_hのラップid(round_num)を取得し、lap_idからもう一度session_hとsession_dから
        ' 　　ベストラップとラップtime(もしくはセッションタイム)を取得し（1個でOK)直接result_bestに書き已む．同様にしてcontstinnasベストラップも作る
        ' 　3.タイム＋ラップスータイプ：　２に続けて拡張したセッション表からランキング＞result_bestに＊＊＊result_bestに書く。
        SyncLock LockObj

            ' Rebuilds result_best for one event, class and round in a single transaction. The old
            ' rows are deleted, then each entry's best lap, best consecutive averages and best
            ' time are collected and written as one row.
            OpenDB_TRS()

            Try
                ' The old result_best rows for this event, class and round are deleted first
                ' inside the same transaction, so the rebuild replaces them completely.
                Dim tDT As New DataTable
                Dim tTpNo As String

                ' Delete from result_best
                DeleteResultBest(pEventID, pClassID, pRoundCD)

                ' Get Entry TP
                Dim tSQL As String = "select * from m_entry where event_id = " & pEventID.ToString & " and class_id = " & pClassID.ToString & " order by tp_no"

                ' The integer ids are concatenated directly into the SQL. Entries are visited in
                ' tp_no order.
                Dim tEntryDataAdapter As New SQLiteDataAdapter(tSQL, _connection)
                tEntryDataAdapter.Fill(tDT)

                For tCount As Integer = 0 To tDT.Rows.Count - 1

                    tTpNo = CStr(tDT.Rows(tCount)("tp_no"))

                    'Write Result_best
                    Dim tBestLap As Integer
                    ' These are declared inside the loop, but every one is assigned through ByRef
                    ' by the Get helpers before it is used, so no value leaks from the previous
                    ' entry.
                    Dim tBestLapRoundNum As Integer
                    Dim tContBestLap As Integer
                    Dim tContBestLapRoundNum As Integer
                    Dim tCont2BestLap As Integer
                    Dim tCont2BestLapRoundNum As Integer
                    Dim tBestTime As Integer
                    Dim tBestRoundNum As Integer
                    Dim tbestTimeLaps As Integer

                    ' ベストラップ取得
                    GetBestLap(pEventID, pClassID, pRoundCD, tTpNo, tBestLap, tBestLapRoundNum)

                    ' コンスティスティンベストラップ取得
                    GetContBestLap(pEventID, pClassID, pRoundCD, tTpNo, tContBestLap, tContBestLapRoundNum)

                    ' コンスティスティンベストラップ取得
                    GetCont2BestLap(pEventID, pClassID, pRoundCD, tTpNo, tCont2BestLap, tCont2BestLapRoundNum)

                    ' ベストタイム取得 ※最大Lap数、最小RaceTimeで取得
                    GetBestTime(pEventID, pClassID, pRoundCD, tTpNo, tbestTimeLaps, tBestTime, tBestRoundNum)

                    '結果登録
                    If tBestLapRoundNum <> 0 Then
                        ' A row is written only when GetBestLap found a round number other than 0.
                        ' That is its result when the entry has no undeleted session, so entries
                        ' that never ran get no row.
                        WriteResultBest(pEventID, pClassID, pRoundCD, tTpNo, tBestLap, tBestLapRoundNum, tContBestLap, tContBestLapRoundNum, _
                                        tCont2BestLap, tCont2BestLapRoundNum, tBestTime, tbestTimeLaps, tBestRoundNum)
                    End If

                Next tCount

            Finally
                ' Commit
                CloseDB_TRC()
            End Try

        End SyncLock

    End Sub


    ''' <summary>
    ''' Write record in result_best
    ''' </summary>
    Private Sub WriteResultBest(pEventID As Integer, pClassID As Integer, pRoundCD As Integer, pTPN As String, pBestLap As Integer, pBestLapRoundNum As Integer, pContBestLap As Integer, ByVal pContBestLapRoundNum As Integer, pCont2BestLap As Integer, ByVal pCont2BestLapRoundNum As Integer, pBestTime As Integer, pBestTimeLaps As Integer, pBestTimeRoundNum As Integer)
        ' Called in Transaction
        Using tCommand As SQLiteCommand = _connection.CreateCommand()
            ' Positional insert: the values follow the table's column order, including best time
            ' before the cont2 columns. Only tp_no is bound as a parameter, and the integers are
            ' concatenated.
            tCommand.CommandText = "insert into result_best values(" & _
                pEventID.ToString & ", " & _
                pClassID.ToString & ", " & _
                pRoundCD.ToString & ", " & _
                "@tp_no, " & _
                pBestLap.ToString & "," & _
                pBestLapRoundNum.ToString & ", " & _
                pContBestLap.ToString & ", " & _
                pContBestLapRoundNum.ToString & ", " & _
                pBestTime.ToString & ", " & _
                pBestTimeLaps.ToString & ", " & _
                pBestTimeRoundNum.ToString & ", " & _
                pCont2BestLap.ToString & ", " & _
                pCont2BestLapRoundNum.ToString & _
                ")"
            tCommand.Parameters.AddWithValue("@tp_no", pTPN)
            tCommand.ExecuteNonQuery()
        End Using
    End Sub


    ''' <summary>
    ''' Delete record in result_best (for one event/class/round).
    ''' </summary>
    Private Sub DeleteResultBest(pEventID As Integer, pClassID As Integer, pRoundCD As Integer)
        ' Called in Transaction
        Dim tCommand As SQLiteCommand = _connection.CreateCommand()
        ' Runs inside the transaction of SummarizeResultBest, so the delete is committed together
        ' with the new rows.
        tCommand.CommandText = "delete from result_best where event_id =" & pEventID.ToString & " and class_id = " & pClassID.ToString & " and round_cd =" & pRoundCD.ToString
        tCommand.ExecuteNonQuery()
        tCommand.Dispose()
    End Sub


    ''' <summary>
    ''' Get best lap
    ''' </summary>
    Private Sub GetBestLap(pEventID As Integer, pClassID As Integer, pRoundCD As Integer, pTPN As String, ByRef pBestLap As Integer, ByRef pRoundNum As Integer)

        ' Ascending sort puts the smallest best_lap first. Sessions flagged deleted are excluded,
        ' and a sentinel 999999 from an all-error session sorts last.
        Dim tSQL As String = "select best_lap, round_num from session_h where delete_flg = 0 and event_id =" & pEventID.ToString & " and class_id = " & pClassID.ToString & " and round_cd = " & pRoundCD.ToString & " and tp_no = @tp_no order by best_lap"
        Dim tDT As New DataTable
        Dim tDataAdapter As New SQLiteDataAdapter(tSQL, _connection)
        tDataAdapter.SelectCommand.Parameters.AddWithValue("@tp_no", pTPN)

        tDT.Clear()
        tDataAdapter.Fill(tDT)
        tDataAdapter.Dispose()

        ' With no session, the sentinel 999999 and round 0 are returned. Round 0 is what makes
        ' SummarizeResultBest skip the entry.
        If tDT.Rows.Count > 0 Then
            pBestLap = CInt(tDT.Rows(0)("best_lap"))
            pRoundNum = CInt(tDT.Rows(0)("round_num"))
        Else
            pBestLap = 999999
            pRoundNum = 0
        End If

        tDT.Dispose()

    End Sub


    ''' <summary>
    ''' Get cont2 best lap
    ''' </summary>
    Private Sub GetCont2BestLap(pEventID As Integer, pClassID As Integer, pRoundCD As Integer, pTPN As String, ByRef pCont2BestLap As Integer, ByRef pRoundNum As Integer)

        ' Same approach as GetBestLap, applied to the two-lap consecutive best.
        Dim tSQL As String = "select cont2_best_lap, round_num from session_h where delete_flg = 0 and event_id =" & pEventID.ToString & " and class_id = " & pClassID.ToString & " and round_cd = " & pRoundCD.ToString & " and tp_no = @tp_no order by cont2_best_lap"
        Dim tDT As New DataTable
        Dim tDataAdapter As New SQLiteDataAdapter(tSQL, _connection)
        tDataAdapter.SelectCommand.Parameters.AddWithValue("@tp_no", pTPN)

        tDT.Clear()
        tDataAdapter.Fill(tDT)
        tDataAdapter.Dispose()

        If tDT.Rows.Count > 0 Then
            pCont2BestLap = CInt(tDT.Rows(0)("cont2_best_lap"))
            pRoundNum = CInt(tDT.Rows(0)("round_num"))
        Else
            pCont2BestLap = 999999
            pRoundNum = 0
        End If

        tDT.Dispose()

    End Sub


    ''' <summary>
    ''' Get cont best lap
    ''' </summary>
    Private Sub GetContBestLap(pEventID As Integer, pClassID As Integer, pRoundCD As Integer, pTPN As String, ByRef pContBestLap As Integer, ByRef pRoundNum As Integer)

        ' Same approach as GetBestLap, applied to the three-lap consecutive best.
        Dim tSQL As String = "select cont_best_lap, round_num from session_h where delete_flg = 0 and event_id =" & pEventID.ToString & " and class_id = " & pClassID.ToString & " and round_cd = " & pRoundCD.ToString & " and tp_no = @tp_no order by cont_best_lap"
        Dim tDT As New DataTable
        Dim tDataAdapter As New SQLiteDataAdapter(tSQL, _connection)
        tDataAdapter.SelectCommand.Parameters.AddWithValue("@tp_no", pTPN)

        tDT.Clear()
        tDataAdapter.Fill(tDT)
        tDataAdapter.Dispose()

        If tDT.Rows.Count > 0 Then
            pContBestLap = CInt(tDT.Rows(0)("cont_best_lap"))
            pRoundNum = CInt(tDT.Rows(0)("round_num"))
        Else
            pContBestLap = 999999
            pRoundNum = 0
        End If

        tDT.Dispose()

    End Sub


    ''' <summary>
    ''' Get best time, laps.
    ''' </summary>
    Private Sub GetBestTime(pEventID As Integer, pClassID As Integer, pRoundCD As Integer, pTPN As String, ByRef pBestTimeLaps As Integer, ByRef pBestTime As Integer, ByRef pRoundNum As Integer)

        ' Applies the adjustments before ranking: time_adjust in seconds becomes milliseconds, and
        ' lap_adjust is added to laps. The ORDER BY names resolve to these adjusted output
        ' columns. Example: 10 laps in 305000 ranks below 10 laps in 302000, but a lap_adjust of
        ' -1 on the second session puts the first one ahead.
        Dim tSQL As String = "select (session_time + (time_adjust*1000)) session_time, (laps + lap_adjust) laps , round_num from session_h where delete_flg = 0 and event_id =" & pEventID.ToString & " and class_id = " & pClassID.ToString & " and round_cd = " & pRoundCD.ToString & " and tp_no = @tp_no order by laps desc, session_time"
        Dim tDT As New DataTable
        Dim tDataAdapter As New SQLiteDataAdapter(tSQL, _connection)
        tDataAdapter.SelectCommand.Parameters.AddWithValue("@tp_no", pTPN)

        tDT.Clear()
        tDataAdapter.Fill(tDT)
        tDataAdapter.Dispose()

        If tDT.Rows.Count > 0 Then
            ' The first row has the most laps, and among equal lap counts the shortest adjusted
            ' time.
            pBestTime = CInt(tDT.Rows(0)("session_time"))
            pBestTimeLaps = CInt(tDT.Rows(0)("laps"))
            pRoundNum = CInt(tDT.Rows(0)("round_num"))

        Else
            ' Not Exists
            pBestTime = 0
            ' No session: zero time, zero laps and round 0 are reported.
            pBestTimeLaps = 0
            pRoundNum = 0
        End If

        tDT.Dispose()

    End Sub


End Class
