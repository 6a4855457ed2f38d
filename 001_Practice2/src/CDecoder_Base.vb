' Base decoder logic that keeps the current race setup and status, queues raw passing records, and
' turns each pass into per-transponder lap statistics stored in the database. A background thread
' running PassDataProcess drains PassDataQ according to RaceStatus. In a running race it hands
' each pass to SetPassData, and in check mode it moves passes to TPCheckQ. Sessions are closed by
' ChkTimeOutAll, when the gap since the last pass exceeds the lapMax setting, and by
' ChkTimeOutForce, when the user forces completion; both run on that same thread on request, so
' they stay in order with pass handling. DBOpen must run before any pass work, and passes are
' discarded until RaceStart sets the status to rsStart.
Imports System.Threading
Imports System.Collections.Concurrent
Imports System.IO.Ports

Public Class CDecoder_Base
    Public Enum AppModeType
        amPractice
        amRace
    End Enum

    ''' <summary>
    ''' Fixed by the constructor. It is passed to both database objects and picks practice or race
    ''' driver lookups in PlaySoundAndMarquee.
    ''' </summary>
    Protected _appMode As AppModeType

    ReadOnly Property AppMode As AppModeType
        Get
            Return _appMode
        End Get
    End Property

    ''' <summary>
    ''' rsStop discards queued passes, rsStart and rsFinish time them, and rsCheck moves them to
    ''' TPCheckQ untimed. The field defaults to rsStop until RaceStart or RaceTPChk changes it.
    ''' </summary>
    Public Enum RaceStatusType
        rsStop
        rsStart
        rsFinish
        rsCheck
    End Enum

    ' ************************************************************************
    Protected _raceStatus As RaceStatusType  ' CR/LFを受信したので、現在のレースの状態

    ReadOnly Property RaceStatus As RaceStatusType
        Get
            Return _raceStatus
        End Get
    End Property

    ''' <summary>
    ''' Practice lets SetPassData and ChkTimeOutAll end a session after a gap longer than lapMax.
    ''' Endurance sets the goal by session time, and LAP sets it by lap count.
    ''' </summary>
    Public Enum RaceModeType
        Practice
        Endurance
        LAP
    End Enum

    Protected _raceMode As RaceModeType

    ReadOnly Property RaceMode As RaceModeType
        Get
            Return _raceMode
        End Get
    End Property

    ''' <summary>
    ''' A stagger start begins each transponder's session at its own first pass. A flag start
    ''' measures from the shared StartTimeInfo and drops passes before it.
    ''' </summary>
    Public Enum StartModeType
        smStagger
        smFlag
    End Enum

    Protected _startMode As StartModeType

    ReadOnly Property StartMode As StartModeType
        Get
            Return _startMode
        End Get
    End Property

    ''' <summary>
    ''' Race length in minutes. Endurance compares sessionTime in milliseconds against _raceTime *
    ''' 1000 * 60, so 5 becomes 300000.
    ''' </summary>
    Protected _raceTime As Integer = 0

    ReadOnly Property RaceTime As Integer
        Get
            Return _raceTime
        End Get
    End Property


    ''' <summary>
    ''' Lap count at which a LAP-mode session reaches its goal. With a flag start, reaching it also
    ''' ends the race for everyone.
    ''' </summary>
    Protected _raceLaps As Integer = 0

    ReadOnly Property RaceLaps As Integer
        Get
            Return _raceLaps
        End Get
    End Property

    ''' <summary>
    ''' Used only in SetPassData: for LapAndTime with a flag start, lap0Time is added to the first
    ''' counted lap.
    ''' </summary>
    Protected _raceType As CRaceClass.RaceType

    Protected ReadOnly Property RaceType As CRaceClass.RaceType
        Get
            Return _raceType
        End Get
    End Property

    ' ************************************************************************
    Protected _DecoderConnected As Boolean = False

    ReadOnly Property DecoderConnected As Boolean
        Get
            Return _DecoderConnected
        End Get
    End Property

    Protected _noiseStatStr As String

    ReadOnly Property NoiseStatStr As String
        Get
            Return _noiseStatStr
        End Get
    End Property

    ''' <summary>
    ''' Highest lap count reached by any transponder in this race. RaceStart resets it to 0.
    ''' </summary>
    Protected _nowLaps As Integer = 0

    ''' <summary>
    ''' Reports one more than the laps completed, so the lap currently being run is shown: 3 laps
    ''' done gives 4.
    ''' </summary>
    ReadOnly Property NowLaps As Integer
        Get
            Return _nowLaps + 1
        End Get
    End Property

    ''' <summary>
    ''' Set to True by SetPassData and ChkTimeOutAll whenever lap data changes. Only the public
    ''' setter clears it.
    ''' </summary>
    Protected _dirtyFlg As Boolean = False

    Property DirtyFlg As Boolean
        Get
            Return _dirtyFlg
        End Get
        Set(value As Boolean)
            _dirtyFlg = value
        End Set
    End Property

    ''' <summary>
    ''' Holds -1 until RaceStart, which copies it from the event or sets 0 when no event is given.
    ''' </summary>
    Protected _eventId As Integer = -1

    Protected ReadOnly Property EventID As Integer
        Get
            Return _eventId
        End Get
    End Property

    ''' <summary>
    ''' Same lifecycle as _eventId: -1 before RaceStart, and 0 when started without an event.
    ''' </summary>
    Protected _classId As Integer = -1

    Protected ReadOnly Property ClassId As Integer
        Get
            Return _classId
        End Get
    End Property


    ''' <summary>
    ''' 0: CP, 1: QF, 2: Final
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RoundCdType
        rcCP
        rcQF
        rcFinal
    End Enum

    Protected _roundCd As RoundCdType

    Protected ReadOnly Property RoundCd As RoundCdType
        Get
            Return _roundCd
        End Get
    End Property

    ''' <summary>
    ''' Builds a label prefix plus the round number: rcCP with _roundNum 2 gives "FP2", and rcFinal
    ''' with 1 gives "Final1".
    ''' </summary>
    Protected ReadOnly Property RoundName As String
        Get
            Dim roundNameStr As String = ""
            Select Case _roundCd
                Case RoundCdType.rcCP
                    roundNameStr = "FP"
                Case RoundCdType.rcQF
                    roundNameStr = "QF"
                Case RoundCdType.rcFinal
                    roundNameStr = "Final"
            End Select
            roundNameStr &= _roundNum.ToString
            Return roundNameStr
        End Get
    End Property

    Protected _roundNum As Integer

    ''' <summary>
    ''' Starts as lowercase "h0", while RaceStart without an event sets uppercase "H0".
    ''' </summary>
    Protected _heatName As String = "h0"

    Protected ReadOnly Property HeatName As String
        Get
            Return _heatName
        End Get
    End Property

    ' ************************************************************************
    Protected PassDataQ As New ConcurrentQueue(Of PassingDataMylaps)
    ''' <summary>
    ''' TimeDataQMylaps and SendDataQ are emptied here only by their Clear helpers. ConcurrentQueue
    ''' lets other threads enqueue into all four queues while PassDataQ is drained on the processing
    ''' thread.
    ''' </summary>
    Protected StatusDataQMylaps As New ConcurrentQueue(Of StatusDataMylaps)
    Protected TimeDataQMylaps As New ConcurrentQueue(Of TimeDataMylaps)
    Protected SendDataQ As New ConcurrentQueue(Of String)

    ''' <summary>
    ''' Sets up a decoder's serial port and opens it. A port in use or missing is reported in a
    ''' message box. False when the port did not open.
    ''' </summary>
    Protected Shared Function OpenSerialPort(ByVal pPort As SerialPort, ByVal pComPortName As String) As Boolean
        ' ポート初期化
        With pPort
            ' Uses fixed 9600 baud, 8 data bits, no parity, one stop bit and no handshake.
            ' RtsEnable raises RTS while the port is open.
            .BaudRate = 9600
            .Parity = Parity.None
            .StopBits = StopBits.One
            .DataBits = 8          ' Byte size=8
            .Handshake = Handshake.None
            ' ReadLine and WriteLine use CR/LF as the line terminator.
            .NewLine = vbCrLf
            .PortName = pComPortName
            ' A ReadLine with no complete line gives up after 10 seconds with a TimeoutException.
            .ReadTimeout = 10000
            .RtsEnable = True
        End With

        ' An already-open port returns False silently, while the in-use and not-found cases show a
        ' message first. Exception types not listed here are not caught and reach the caller.
        Try
            pPort.Open()
        Catch ex As InvalidOperationException
            ' すでにOPENされている場合
            Return False
        Catch ex As UnauthorizedAccessException
            MessageBox.Show("Comポートをほかのアプリケーションが使用中です", "info",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Catch ex As System.IO.IOException
            MessageBox.Show("Comポートが見つかりません", "info",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try

        Return True
    End Function

    'デコーダーのRaceStart直後、またはアプリ起動直後に1回呼ばれる
    ' Decoderのバッファに溜まっているデータを取り出して捨てる
    Protected Sub PassDataQClear()
        ' Loops until TryDequeue finds the queue empty, so items another thread adds during the
        ' loop are discarded as well.
        Dim pdSave As PassingDataMylaps = Nothing

        While PassDataQ.TryDequeue(pdSave)
        End While

    End Sub

    Protected Sub TimeDataQMylapsClear()
        Dim pdSave As TimeDataMylaps = Nothing

        While TimeDataQMylaps.TryDequeue(pdSave)
        End While

    End Sub

    Protected Sub SendDataQClear()
        Dim pdSave As String = Nothing

        While SendDataQ.TryDequeue(pdSave)
        End While

    End Sub

    ''' <summary>
    ''' Plain Queue filled on the processing thread while the status is rsCheck. RaceTPChk clears it
    ''' before switching to that status.
    ''' </summary>
    Property TPCheckQ As Queue(Of PassingDataMylaps) = New Queue(Of PassingDataMylaps)

    ''' <summary>
    ''' Filled by PlaySoundAndMarquee on the processing thread with one entry per displayed pass.
    ''' </summary>
    Property PassListQ As Queue(Of PassingDataForDisplay) = New Queue(Of PassingDataForDisplay)

    ''' <summary>
    ''' Receives coloured banner messages from PlaySoundAndMarquee for error, best, slow, first and
    ''' goal passes.
    ''' </summary>
    Property MarqueeQ As Queue(Of MarqueeData) = New Queue(Of MarqueeData)

    ' ************************************************************************
    Public mDB_UI_ReadOnly As CDatabaseRead
    Public mDB_PassData As CDatabaseWrite

    ''' <summary>
    ''' Assigned the writer's LockObj in the constructor. Every OpenDB_TRS/CloseDB_TRC sequence in
    ''' this class holds it, so transactions from the processing thread and from callers on other
    ''' threads do not interleave.
    ''' </summary>
    Protected mDBLock As Object

    Public mDB_Noise As CNoiseData

    Public mNoise As New CNoiseData
    Protected mLapD As New CLapDaemon

    Public mMTSound As New CMTSound

    Protected mMailSender As CMailSender
    '============================================================
    Protected DecoderIDMylaps As Integer = 0
    ' ************************************************************************
    Protected threadPassDataProcess As Thread
    ''' <summary>
    ''' Loop condition of PassDataProcess, checked once per iteration. After it turns False, the
    ''' current iteration finishes before the thread exits.
    ''' </summary>
    Protected _passDataProgress As Boolean = False
    ' ************************************************************************
    Protected TimerTimeDataProcess As New Timers.Timer
    ' TimerTimeDataProcessからの単発起動要求（GETTIME併用化で走る頻度が増えたため）
    Private _timeOutReqTime As Long = 0
    ''' <summary>
    ''' _timeOutReqTime keeps only the latest requested time, so several requests made before the
    ''' thread polls collapse into one ChkTimeOutAll with the newest time.
    ''' </summary>
    Private _timeOutReqPending As Integer = 0
    ' 強制完了チェック用の単発起動要求（通過スレッドに委譲して同期的に結果を待つ）
    Private _forceReqPending As Integer = 0
    ''' <summary>
    ''' Reset by RunTimeOutForce before it posts a request. Set by ProcessTimeOutRequests after the
    ''' forced check runs.
    ''' </summary>
    Private ReadOnly _forceReqDone As New ManualResetEventSlim(False)
    ''' <summary>
    ''' Limit for each of RunTimeOutForce's two waits, so a caller is held for roughly 10 seconds at
    ''' most.
    ''' </summary>
    Private Const ForceReqWaitMs As Integer = 5000

    Protected TimerStatusDataProcess As New Timers.Timer

    Protected TimerSendGetTimeCmd As New Timers.Timer

    ' ************************************************************************
    Protected TimerWatchDog As New Timers.Timer
    Protected WatchDogClear As Boolean = False

    ' ************************************************************************
    Private _startTimeInfo As StartTimeInfo = StartTimeInfo.NotSet

    ''' <summary>
    ''' Volatile.Read and Volatile.Write on this reference publish a newly created StartTimeInfo
    ''' across threads. Callers copy it once into a local, so one pass is judged against a single
    ''' start time.
    ''' </summary>
    Protected ReadOnly Property StartTimeInfoNow As StartTimeInfo
        Get
            Return Volatile.Read(_startTimeInfo)
        End Get
    End Property

    ''' <summary>
    ''' Without pForce, only the first start time after a reset is stored; later calls are ignored
    ''' until ResetStartTimeInfo or a forced call.
    ''' </summary>
    Protected Sub SetStartTimeInfo(pTimeInSecond As Long, Optional pForce As Boolean = False)
        If pForce OrElse Not Volatile.Read(_startTimeInfo).IsSet Then
            Volatile.Write(_startTimeInfo, StartTimeInfo.Create(pTimeInSecond))
        End If
    End Sub

    Protected Sub ResetStartTimeInfo()
        Volatile.Write(_startTimeInfo, StartTimeInfo.NotSet)
    End Sub

    Public ReadOnly Property StartTime As Date
        Get
            Return StartTimeInfoNow.StartedAt
        End Get
    End Property

    ' ************************************************************************
    Protected rawDataFileLock As Object = New Object
    Protected rawDataFileName As String

    ''' <summary>
    ''' Derived classes can override it. The same prefix names this run's log file and selects which
    ''' old files the constructor deletes.
    ''' </summary>
    Protected Overridable ReadOnly Property RawDataFilePrefix As String
        Get
            Return "raw-data"
        End Get
    End Property

    ' ************************************************************************
    Protected endMarker As String = Environment.NewLine
    Protected exceptionLogFileName As String

    ' ************************************************************************
    Private LapDatas As New List(Of LapData)
    ''' <summary>
    ''' Guards only the list itself (Find, Add, Clear, ToArray). The LapData objects taken from it
    ''' are changed outside this lock.
    ''' </summary>
    Private LapDatasLock As Object = New Object

    ''' <summary>
    ''' Search key read by FindTP. SetPassData sets it just before calling List.Find.
    ''' </summary>
    Private TPNumToFind As String

    Public Overridable ReadOnly Property DecoderTypeCode As DecoderType
        Get
            Return DecoderType.Mylaps
        End Get
    End Property

    ''' <summary>
    ''' DecoderType.Mylaps gives "M" and DecoderType.MylapsLAN gives "ML"; any other code gives "K".
    ''' </summary>
    Public ReadOnly Property TypeSuffix As String
        Get
            Select Case DecoderTypeCode
                Case DecoderType.Mylaps
                    Return "M"
                Case DecoderType.MylapsLAN
                    Return "ML"
                Case Else
                    Return "K"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The base versions do nothing: SerialConnect reports False and the name properties return
    ''' empty strings unless a derived decoder overrides them.
    ''' </summary>
    Public Overridable Function SerialConnect(Optional ByVal pComPortName As String = "") As Boolean
        Return False
    End Function

    Public Overridable Sub SerialClose()

    End Sub

    Public Overridable ReadOnly Property ComPortName As String
        Get
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property ConnectedIPAddress As String
        Get
            Return ""
        End Get
    End Property

    Public Sub New(pMode As AppModeType)
        _appMode = pMode
        mDB_UI_ReadOnly = New CDatabaseRead(_appMode)
        mDB_PassData = New CDatabaseWrite(_appMode)
        ' Using the writer's LockObj as mDBLock means anything else that locks on that object is
        ' serialized with the transactions here.
        mDBLock = mDB_PassData.LockObj

        mDB_Noise = New CNoiseData
        mMailSender = New CMailSender

        ' The yyyyMMdd-HHmmss stamp gives each run its own raw-data and exception log file names.
        Dim timeStart As String = Date.Now.ToString("yyyyMMdd-HHmmss")

        ' ************************************************************************
        rawDataFileName = Application.StartupPath & String.Format("\raw-data\{0}-{1}.txt", RawDataFilePrefix, timeStart)
        exceptionLogFileName = Application.StartupPath & String.Format("\Exception{0}.log", timeStart)


        ' ************************************************************************
        ' 90日前より古い生データログファイルを削除する処理を追加
        Try
            ' rawDataFileName is already rooted at StartupPath, and Path.Combine returns a rooted
            ' second argument unchanged, so dirPath is the raw-data folder under the startup path.
            Dim dirPath As String = IO.Path.Combine(IO.Directory.GetCurrentDirectory(), IO.Path.GetDirectoryName(rawDataFileName))
            If Not IO.Directory.Exists(dirPath) Then
                IO.Directory.CreateDirectory(dirPath)
            End If

            ' Deletes files matching the prefix and .txt whose last write is more than 90 days
            ' old. Any error, including failing to create the folder, is swallowed and
            ' construction continues.
            Dim rawDataFiles() As String = IO.Directory.GetFiles(dirPath, RawDataFilePrefix & "*.txt")
            Dim nowDateTime As DateTime = Date.Now
            For Each rawDataFile As String In rawDataFiles
                Dim rawDataFileInfo As New IO.FileInfo(rawDataFile)
                Dim rawDataFileTimeStamp = rawDataFileInfo.LastWriteTime
                Dim diffDays = (nowDateTime - rawDataFileTimeStamp).TotalDays
                If diffDays > 90 Then
                    rawDataFileInfo.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
        ' ************************************************************************
    End Sub

    ''' <summary>
    ''' Must run before RaceStart and pass processing, since those open transactions on
    ''' mDB_PassData. Both connections are opened here.
    ''' </summary>
    Public Sub DBOpen()
        ' DBOpen直後はRUNフラグは０を設定
        mDB_UI_ReadOnly.OpenDBReadOnly()
        mDB_PassData.Open()
        mDB_PassData.ClearRunFlg()
    End Sub

    ''' <summary>
    ''' Closes the writer under mDBLock so a transaction on the processing thread is not cut off
    ''' midway. The reader and noise store are shut down afterwards, outside the lock.
    ''' </summary>
    Public Sub DBClose()
        SyncLock mDBLock
            mDB_PassData.CloseDB_TRC()
            mDB_PassData.Shutdown()
        End SyncLock

        ' **************************************************
        mDB_UI_ReadOnly.Shutdown()
        ' **************************************************

        mNoise.Shutdown()
    End Sub

    Public Sub DBDeleteAllLapData()
        mDB_PassData.DeleteAllLapData()
    End Sub

    Public Sub DeleteLapDataEarlier(pMonth As Integer)
        mDB_PassData.DeleteLapDataEarlier(pMonth)
    End Sub

    Public Sub DBBackupLapData()
        mDB_PassData.BackupLapData()
    End Sub

    Public Sub DBDeleteAllNoiseData()
        mNoise.DeleteAllNoiseData()
    End Sub

    Public Sub DBBackupNoiseData()
        mNoise.BackupNoiseData()
    End Sub

    ''' <summary>
    ''' Thread body. Each iteration handles the queued passes according to the current status, then
    ''' serves pending timeout requests, then sleeps 1 ms.
    ''' </summary>
    Protected Sub PassDataProcess()
        WriteRawDataFile("PassDataProcess Start")
        While _passDataProgress

            Try
                Dim pd As PassingDataMylaps = Nothing
                ' The status is re-read every iteration, so a change made by another thread takes
                ' effect on the next one.
                Select Case _raceStatus
                    Case RaceStatusType.rsStop
                        ' Decoderが動いている時も、このメソッドPassDataProcess実行中はstopで
                        ' 来た通過データは処理しないで捨てる

                        While PassDataQ.Count > 0
                            ' Repeats the clear while passes keep arriving from the producer.
                            PassDataQClear()
                        End While

                    Case RaceStatusType.rsStart, RaceStatusType.rsFinish
                        ' レースがスタートしたら
                        ' スタートした時刻以降と認識したデータのみを処理する
                        Dim lapDataNow = StartTimeInfoNow
                        ' With a flag start and no start time yet, passes cannot be timed, so all
                        ' queued ones are dropped.
                        If _startMode <> CDecoder_Base.StartModeType.smStagger AndAlso Not lapDataNow.IsSet Then
                            ' フラッグ スタートで、基準のスタートタイムが設定される前に通過が
                            ' 来た場合は、そのデータは捨てる

                            While PassDataQ.Count > 0
                                PassDataQClear()
                            End While

                        Else
                            While PassDataQ.Count > 0
                                PassDataQ.TryDequeue(pd)

                                ' A stagger start keeps every pass. A flag start keeps passes at
                                ' or after the start: with a start of 60000, a pass at 59990 is
                                ' dropped and one at 60000 is kept.
                                If _startMode = CDecoder_Base.StartModeType.smStagger OrElse
                                   pd.TimeInSeconds >= lapDataNow.TimeInSecond Then

                                    With pd
                                        ' Event, class, round and heat come from the fields
                                        ' RaceStart set, not from the pass record. The receive
                                        ' time is formatted with milliseconds.
                                        SetPassData(.ReceiveDateTime.ToString("yyyy-MM-dd HH:mm:ss.fff"),
                                                    .TransponderNumber,
                                                    .TimeInSeconds,
                                                    .NumberOfHit,
                                                    .SignalStrength,
                                                    EventID,
                                                    ClassId,
                                                    _roundCd,
                                                    _roundNum,
                                                    HeatName)
                                    End With
                                End If
                            End While
                        End If

                    ' Check mode stores raw passes without timing them or touching the database.
                    Case RaceStatusType.rsCheck
                        While PassDataQ.Count > 0
                            PassDataQ.TryDequeue(pd)
                            TPCheckQ.Enqueue(pd)
                        End While
                End Select

            Catch ex As Exception
                ' An exception is logged and the loop continues, so the thread survives; passes
                ' still queued are handled on the next iteration.
                PostExceptionLog("CDecoder_Base.PassDataProcess", ex.Message)
            End Try
            ' 通過データの計算処理とは独立に、ステータスデータ側で検知した
            ' 「GETTIME打ち切り→時間計測完了」判定を、毎回の反復で必ず実行する。
            ' （通過データが多く溜まっていても時間不足にならないよう、要求を溜めるだけにして
            '  ここで一括処理する）
            Try
                ' Runs in every status, including rsStop. That is what lets RaceStop's forced
                ' completion be served after the status has changed.
                ProcessTimeOutRequests()
            Catch ex As Exception
                PostExceptionLog("CDecoder_Base.PassDataProcess ProcessTimeOutRequests", ex.Message)
            End Try

            ' The queue is polled rather than signalled. The 1 ms sleep yields the CPU between
            ' polls.
            Thread.Sleep(1)
        End While
        WriteRawDataFile("CDecoder_Base.PassDataProcess Exit")
    End Sub

    ''' <summary>
    ''' Order matters. The status goes to rsStop first so later passes are discarded, the timers are
    ''' stopped, and then RunTimeOutForce closes every session still open. That last step blocks the
    ''' caller until it finishes or times out.
    ''' </summary>
    Public Sub RaceStop()
        _raceStatus = RaceStatusType.rsStop
        TimerTimeDataProcess.Stop()
        mMailSender.MailTimerStop()
        TimerSendGetTimeCmd.Stop()
        RunTimeOutForce()
    End Sub

    ''' <summary>
    ''' Without an event, a practice setup is used: stagger start, Practice mode and IDs 0.
    ''' _raceType keeps its previous value in that case.
    ''' </summary>
    Public Overridable Sub RaceStart(Optional pEvent As CEvent = Nothing)
        If Not IsNothing(pEvent) Then
            _eventId = pEvent.EventID

            _classId = pEvent.RaceIdentify.ClassID
            _roundCd = pEvent.RaceIdentify.RoundCD
            _roundNum = pEvent.RaceIdentify.RoundNum
            _heatName = pEvent.RaceIdentify.HeatName

            _startMode = pEvent.CurrentStartMode
            _raceMode = pEvent.CurrentRaceMode
            _raceTime = pEvent.CurrentRaceTime
            _raceLaps = pEvent.CurrentRaceLap

            _raceType = pEvent.CurrentRaceType
        Else
            _eventId = 0

            _classId = 0
            _roundCd = RoundCdType.rcCP
            _roundNum = 0
            _heatName = "H0"

            _startMode = StartModeType.smStagger
            _raceMode = RaceModeType.Practice
            _raceTime = 0
            _raceLaps = 0
        End If
        ' Clearing LapDatas makes each transponder's next pass create a fresh LapData and a new
        ' session.
        SyncLock Me.LapDatasLock
            Me.LapDatas.Clear()
        End SyncLock


        _nowLaps = 0
        ' Passes queued before the start are dropped here, before the status becomes rsStart at
        ' the end. StartTimeInfo is not reset by this method.
        PassDataQClear()
        TimeDataQMylapsClear()

        ' Mail sending is timed only in practice mode.
        If _raceMode = RaceModeType.Practice Then
            mMailSender.MailTimerStart()
        End If

        TimerSendGetTimeCmd.Start()

        ' Set last, so rsStart appears only after the race fields and cleared queues are in place.
        _raceStatus = RaceStatusType.rsStart
    End Sub

    Private Sub RaceGoal()
        _raceStatus = RaceStatusType.rsFinish
    End Sub

    ''' <summary>
    ''' Clears TPCheckQ before switching to rsCheck, so it holds only passes received after this
    ''' call.
    ''' </summary>
    Public Sub RaceTPChk()
        TPCheckQ.Clear()
        _raceStatus = RaceStatusType.rsCheck
    End Sub

    Private Function CreateDateTimeString(Optional ByVal format As String = "yyyy-MM-dd HH:mm:ss.fff") As String
        Return DateTime.Now.ToString(format)
    End Function

    ''' <summary>
    ''' Appends one timestamped, tab-separated line. The lock keeps lines from different threads
    ''' whole, and a write failure is logged instead of thrown.
    ''' </summary>
    Protected Sub WriteRawDataFile(pStringData As String)
        SyncLock rawDataFileLock
            Try
                System.IO.File.AppendAllText(rawDataFileName, CreateDateTimeString & vbTab & pStringData & endMarker, System.Text.Encoding.UTF8)
            Catch ex As Exception
                PostExceptionLog("WriteRawDataFile", ex.Message)
            End Try
        End SyncLock
    End Sub

    ' ************************************************************************
    Public Function LapMailNow(pSessionID As Integer) As Object
        Return mMailSender.LapMailNow(pSessionID)
    End Function

    ''' <summary>
    ''' Appends one line to Exception.log in the current directory. A write failure is not caught
    ''' here and reaches the caller.
    ''' </summary>
    Public Sub PostExceptionLog(pFunctionName As String, pErrorMsg As String)
        My.Computer.FileSystem.WriteAllText("Exception.log",
                                            Now.ToString & " " & pFunctionName & " " & pErrorMsg & vbCrLf, True, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' PassDataProcessスレッド上でChkTimeOutAllを単発で実行予約する
    ''' （通常のタイマー起動だけではGETTIME併用時に実行回数が不足するため）
    ''' </summary>
    Protected Sub RequestTimeOutChk(pNowTime As Long)
        ' The time is written before the flag, and ProcessTimeOutRequests clears the flag before
        ' reading the time. A check therefore never uses a time older than the request that raised
        ' the flag.
        Interlocked.Exchange(_timeOutReqTime, pNowTime)
        Interlocked.Exchange(_timeOutReqPending, 1)
    End Sub

    ''' <summary>
    ''' ユーザー要求で強制的にタイムアウトチェックを実行する。
    ''' 通過処理は通過スレッド（_LapDataQとExec_Cmd.LapDataの同一スレッド性）に委譲し、
    ''' このメソッドはスレッド間の同期的なrendezvousで結果を待つ。
    ''' （GETTIME等の応答どおりの順で_LapDataQに積まれたデータを処理したうえで
    '''  強制完了を行うため、時間計測完了のレースやLap数-1のレースを防ぐ）
    ''' </summary>
    Public Sub RunTimeOutForce()
        ' 通過処理スレッドが動いていない場合は直接実行する
        If threadPassDataProcess Is Nothing OrElse Not threadPassDataProcess.IsAlive Then
            ' With no live processing thread nothing else runs the check, so it executes on the
            ' caller's thread.
            ChkTimeOutForce()
            Return
        End If

        ' Reset before the flag is raised, so a Set left over from an earlier request cannot
        ' release this wait early.
        _forceReqDone.Reset()
        Interlocked.Exchange(_forceReqPending, 1)

        ' 通過処理スレッド側で要求を拾って完了するまで待つ
        If Not _forceReqDone.Wait(ForceReqWaitMs) Then
            ' 通過処理スレッドが要求を拾わない/応答しない場合（スレッド側に未処理の長い要求が
            ' 残っている等）。未処理の要求を取り消し、直接実行にフォールバックする。
            ' （取り消しが失敗＝通過スレッドがまさにこの要求を実行中の場合は、その終了を待つ）
            If Interlocked.CompareExchange(_forceReqPending, 0, 1) = 1 Then
                ' CompareExchange returning 1 means the request was still pending and is now
                ' withdrawn, so running it here cannot run it twice. Otherwise the thread has
                ' already taken it and will Set the event from its Finally.
                PostExceptionLog("CDecoder_Base.RunTimeOutForce", "通過スレッドが" & ForceReqWaitMs.ToString & "ms以内に要求を拾わないため直接実行する")
                ChkTimeOutForce()
            ElseIf Not _forceReqDone.Wait(ForceReqWaitMs) Then
                PostExceptionLog("CDecoder_Base.RunTimeOutForce", "通過スレッドの終了処理が完了しないため待機を打ち切る")
            End If
        End If
    End Sub

    ''' <summary>
    ''' 通過処理スレッド上で単発起動要求（ChkTimeOutAll）と強制完了（ChkTimeOutForce）を処理する
    ''' </summary>
    Private Sub ProcessTimeOutRequests()
        ' ChkTimeOutAllの単発起動要求
        If Interlocked.Exchange(_timeOutReqPending, 0) = 1 Then
            ' Exchange to 0 consumes the request atomically, so each request runs at most once. A
            ' request arriving meanwhile raises the flag again for the next iteration.
            ChkTimeOutAll(Interlocked.Read(_timeOutReqTime))
        End If

        ' 強制完了要求（RunTimeOutForceからの同期要求）
        If Interlocked.Exchange(_forceReqPending, 0) = 1 Then
            Try
                ' Set runs in Finally so the waiting caller is released even if the check throws.
                ' The exception is then logged by PassDataProcess.
                ChkTimeOutForce()
            Finally
                _forceReqDone.Set()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans a snapshot of LapDatas for gaps longer than lapMax seconds. It returns how many
    ''' entries are over the limit, counting ones already timed out and ones never passed. With
    ''' lapMax 60 the limit is 60000, so a last pass at 100000 times out once pNowTime exceeds
    ''' 160000.
    ''' </summary>
    Public Function ChkTimeOutAll(ByVal pNowTime As Long) As Integer
        Dim ld As LapData()
        SyncLock LapDatasLock
            ' Iterates a copy, so passes added by SetPassData during the scan cannot break the
            ' loop.
            ld = LapDatas.ToArray
        End SyncLock

        Dim tdCnt As Integer = ld.Length - 1
        Dim cmpCnt As Integer = 0

        For ii As Integer = 0 To tdCnt
            Dim lapDataWk As LapData = ld(ii)
            Dim lapTime As Long = pNowTime - lapDataWk.lastPassTime

            If lapTime > (My.Settings.lapMax * 1000) Then
                '
                ' Maxタイムを越えていた場合
                '
                cmpCnt += 1

                If lapDataWk.lastPassTime <> 0 AndAlso lapDataWk.timeOutFlg = 0 Then
                    ' 前回の通過時間が０以外で、タイムアウトフラグが立っていない場合にのみアップデート
                    ' 前回通過時間が０以外の場合には、一度以上通過していることを意味する
                    ' 前回通過時間が０の場合には、一回も通過がないことを意味する
                    ' 一回も通過がないのにタイムアウトが発生することはないので、タイムアウトフラグのチェックは不要

                    lapDataWk.runFlg = 0

                    Try
                        SyncLock mDBLock
                            With mDB_PassData
                                .OpenDB_TRS()
                                Try
                                    .UpdateSessionH(lapDataWk)
                                Finally
                                    .CloseDB_TRC()
                                End Try
                            End With
                        End SyncLock
                    Catch ex As SQLite.SQLiteException
                        PostExceptionLog("CDecoder_Base.ChkTimeOutAll err_cd = " & ex.ErrorCode.ToString, ex.Message)
                    Catch ex As Exception
                        PostExceptionLog("CDecoder_Base.ChkTimeOutAll", ex.Message)
                    End Try

                    ' Only practice resets lastPassTime, so the next pass opens a new session. In
                    ' race modes the session keeps its state, and timeOutFlg alone stops repeat
                    ' updates.
                    If Me._raceMode = RaceModeType.Practice Then
                        If My.Settings.lapMail Then
                            mMailSender.SetMailQ(lapDataWk.sessionID)
                        End If
                        If My.Settings.enableLapD Then
                            With lapDataWk
                                mLapD.PutLapDataH(.sessionID, .TPNum, .sessionStartTime, .sessionTime, .laps, .bestLap, .bestLapAt)
                            End With
                        End If
                        lapDataWk.lastPassTime = 0
                    End If
                    ' Stops later scans from closing the same session again. SetPassData clears it
                    ' on the transponder's next pass.
                    lapDataWk.timeOutFlg = 1
                    _dirtyFlg = True
                End If
            End If
        Next
        Return cmpCnt
    End Function

    ''' <summary>
    ''' ChkTimeOutAllと同じ処理。GETTIME応答を待たず直ちに完了を確定する（ユーザー要求の強制完了用）
    ''' </summary>
    Private Sub ChkTimeOutForce()
        Dim ld As LapData()
        SyncLock LapDatasLock
            ld = LapDatas.ToArray
        End SyncLock

        For ii As Integer = 0 To ld.Length - 1
            Dim lapDataWk As LapData = ld(ii)

            ' Unlike ChkTimeOutAll, there is no time limit and no race-mode check: every entry
            ' with a pass is closed, mailed and reset. Setting lastPassTime to 0 makes later
            ' forced or timeout checks skip it. _dirtyFlg is not set here.
            If lapDataWk.lastPassTime <> 0 Then

                lapDataWk.runFlg = 0

                Try
                    SyncLock mDBLock
                        With mDB_PassData
                            .OpenDB_TRS()
                            Try
                                .UpdateSessionH(lapDataWk)
                            Finally
                                .CloseDB_TRC()
                            End Try
                        End With
                    End SyncLock
                Catch ex As SQLite.SQLiteException
                    PostExceptionLog("CDecoder_Base.ChkTimeOutForce err_cd = " & ex.ErrorCode.ToString, ex.Message)
                Catch ex As Exception
                    PostExceptionLog("CDecoder_Base.ChkTimeOutForce", ex.Message)
                End Try

                If My.Settings.lapMail Then
                    mMailSender.SetMailQ(lapDataWk.sessionID)
                End If
                If My.Settings.enableLapD Then
                    With lapDataWk
                        mLapD.PutLapDataH(.sessionID, .TPNum, .sessionStartTime, .sessionTime, .laps, .bestLap, .bestLapAt)
                    End With
                End If
                lapDataWk.lastPassTime = 0
                lapDataWk.timeOutFlg = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called from SetPassData inside its open transaction while mDBLock is held, so the driver
    ''' lookup uses that same writer connection.
    ''' </summary>
    Private Sub PlaySoundAndMarquee(pLapData As LapData, pErrFlg As Boolean)
        Dim driverName As String = ""
        Dim className As String = ""
        Dim teamName As String = ""
        Dim carNum As Integer = 0
        Dim Attend As Boolean = False

        If Me.AppMode = AppModeType.amPractice Then
            mDB_PassData.GetDriverInfoPractice(pLapData.TPNum.ToString, driverName, className, teamName, Attend)
        ElseIf Me.AppMode = AppModeType.amRace Then
            mDB_PassData.GetDriverInfoRace(pLapData.eventID, pLapData.TPNum.ToString, Me._classId, pLapData.heatName, pLapData.roundCd, pLapData.roundNum, driverName, className, teamName, carNum)
            ' Race mode forces Attend to False, so secret mode never hides a pass in a race.
            Attend = False
        End If
        ' In secret mode, a practice driver whose Attend flag is set gets no list entry, sound or
        ' banner.
        If Attend And My.Settings.secretMode Then
        Else
            Dim displayList As New PassingDataForDisplay
            With displayList
                .driverName = driverName
                .className = className
                ' Lap times are held in milliseconds and shown in seconds: 34567 becomes 34.567.
                .lapTime = pLapData.lapTime / 1000
                .carNum = carNum
                .tpn = pLapData.TPNum.ToString
            End With
            PassListQ.Enqueue(displayList)
            If My.Settings.timeRead Then
                mMTSound.SetTimeSoundQ((pLapData.lapTime / 1000).ToString("0.000"))
            Else
                mMTSound.PlayPassSound()
            End If

            If pErrFlg Then
                Dim MarqData As New MarqueeData
                MarqData.color = Color.Red
                MarqData.messageStr = My.Resources.CDecoder1 & " " & driverName & " " & (pLapData.lapTime / 1000).ToString("0.000")
                MarqueeQ.Enqueue(MarqData)
            End If
            ' The best-lap banner needs this lap to equal the best and more than one lap counted,
            ' so the first timed lap never triggers it.
            If pLapData.bestLap = pLapData.lapTime And pLapData.laps > 1 Then
                Dim MarqData As New MarqueeData
                MarqData.color = Color.Yellow
                MarqData.messageStr = My.Resources.CDecoder2 & " " & driverName & " " & (pLapData.lapTime / 1000).ToString("0.000")
                MarqueeQ.Enqueue(MarqData)
            End If
            ' The slow-lap banner fires when the lap exceeds the session average by more than 10%.
            ' For example, 300000 over 10 laps averages 30000, so a lap above 33000 triggers it.
            If pLapData.laps > 0 AndAlso (pLapData.sessionTime / pLapData.laps * 1.1 < pLapData.lapTime) Then
                Dim MarqData As New MarqueeData
                MarqData.color = Color.Pink
                MarqData.messageStr = My.Resources.CDecoder3 & " " & driverName & " " & (pLapData.lapTime / 1000).ToString("0.000")
                MarqueeQ.Enqueue(MarqData)
            End If
            If pLapData.laps = 0 Then
                Dim MarqData As New MarqueeData
                MarqData.color = Color.LimeGreen
                MarqData.messageStr = My.Resources.CDecoder4 & " " & driverName
                MarqueeQ.Enqueue(MarqData)
            End If
            If pLapData.goalFlg = 1 Then
                Dim MarqData As New MarqueeData
                MarqData.color = Color.LimeGreen
                MarqData.messageStr = My.Resources.CDecoder5 & " " & driverName
                MarqueeQ.Enqueue(MarqData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies one pass to its transponder's LapData. It finds or creates the entry, closes a
    ''' practice session after a long gap, then opens a session or measures the lap. Next it updates
    ''' the best and rolling averages, writes the detail and header rows, and sets the goal for the
    ''' race mode. Only SQLite exceptions are caught here.
    ''' </summary>
    Public Sub SetPassData(pPassRecTime As String, pTPnum As String, pPassTime As Long, pNumOfHit As Integer, pSigStrength As Integer, pEventID As Integer, pClassID As Integer, pRoundCD As Integer, pRoundNum As Integer, pHeatName As String)
        ' Only SQLiteException is caught and logged here. Other exceptions propagate to
        ' PassDataProcess, which logs them.
        Try
            Dim lapD As LapData
            Dim ErrFlg As Boolean = False

            ' FindTP reads this key, so it must be set before Find.
            TPNumToFind = pTPnum

            SyncLock LapDatasLock
                ' Entries are matched by transponder number only. Event, class and round keep the
                ' values set at creation until RaceStart clears the list.
                lapD = LapDatas.Find(AddressOf FindTP)
                If lapD Is Nothing Then
                    lapD = New LapData
                    lapD.TPNum = pTPnum
                    lapD.eventID = pEventID
                    lapD.classID = pClassID
                    lapD.roundCd = pRoundCD
                    lapD.roundNum = pRoundNum
                    lapD.heatName = pHeatName

                    LapDatas.Add(lapD)
                End If
            End SyncLock


            ' In race modes, a transponder that has reached its goal is ignored. Practice
            ' processes every pass.
            If Me._raceMode = RaceModeType.Practice Or lapD.goalFlg = 0 Then
                Dim timeInfo As StartTimeInfo = StartTimeInfoNow
                lapD.runFlg = 1
                lapD.timeOutFlg = 0


                If _raceMode = RaceModeType.Practice Then
                    ' In practice, a gap longer than lapMax closes the old session first. With
                    ' lapMax 60, a last pass at 100000 and this pass at 170000 give 70000 > 60000,
                    ' so the old session is finalized and this pass opens a new one below.
                    If (pPassTime - lapD.lastPassTime > My.Settings.lapMax * 1000) AndAlso lapD.lastPassTime <> 0 Then

                        lapD.runFlg = 0
                        SyncLock mDBLock
                            With mDB_PassData
                                .OpenDB_TRS()
                                Try
                                    .UpdateSessionH(lapD)
                                Finally
                                    .CloseDB_TRC()
                                End Try
                            End With
                        End SyncLock

                        If My.Settings.lapMail Then
                            mMailSender.SetMailQ(lapD.sessionID)
                        End If
                        If My.Settings.enableLapD Then
                            With lapD
                                mLapD.PutLapDataH(.sessionID, .TPNum, .sessionStartTime, .sessionTime, .laps, .bestLap, .bestLapAt)
                            End With
                        End If

                        lapD.lastPassTime = 0
                    End If
                End If

                ' A lastPassTime of 0 means no open session: a first pass, or one after a practice
                ' timeout or forced completion.
                If lapD.lastPassTime = 0 Then
                    lapD.lapTime = 0
                    If _startMode = StartModeType.smStagger Then
                        lapD.sessionStartTime = pPassTime
                        lapD.sessionStartTimeStr = pPassRecTime
                    Else
                        ' A flag start dates the session from the shared start time, not from this
                        ' pass.
                        lapD.sessionStartTime = timeInfo.TimeInSecond
                        lapD.sessionStartTimeStr = timeInfo.TimeStr
                    End If

                    lapD.laps = 0

                    SyncLock mDBLock
                        With mDB_PassData
                            .OpenDB_TRS()
                            Try
                                ' The session id comes from the database sequence in its own short
                                ' transaction.
                                lapD.sessionID = .GetSeq("session_id")
                            Finally
                                .CloseDB_TRC()
                            End Try

                        End With
                    End SyncLock


                    ' 999999 stands for "no value yet", so any real lap or average below it
                    ' replaces it.
                    lapD.bestLap = 999999
                    lapD.bestLapAt = 0
                    lapD.contBestLap = 999999
                    lapD.contBestLapAt = 0
                    lapD.contBestLap1 = 999999
                    lapD.contBestLap2 = 999999
                    lapD.contBestLap3 = 999999

                    lapD.cont2BestLap = 999999
                    lapD.cont2BestLapAt = 0
                    lapD.cont2BestLap1 = 999999
                    lapD.cont2BestLap2 = 999999

                    lapD.errorCnt = 0
                    lapD.goalFlg = 0
                    lapD.runFlg = 1

                    If Me._startMode = StartModeType.smFlag Then
                        ' When ignoring the first lap, the start-to-line time is kept in lap0Time
                        ' and this pass counts as lap 0. For example, start 10000 and first pass
                        ' 15000 give lap0Time 5000, and with LapAndTime a next pass at 45000 gives
                        ' lap 1 = 30000 + 5000 = 35000. Otherwise the start is written as a row
                        ' and this pass becomes lap 1 measured from the start.
                        If My.Settings.ignoreFirstLapWhenFlagStart Then
                            lapD.lap0Time = pPassTime - timeInfo.TimeInSecond
                        Else
                            SyncLock mDBLock
                                With mDB_PassData
                                    .OpenDB_TRS()
                                    Try
                                        .WriteSessionH(lapD)
                                        .WriteSessionD(pTPnum, lapD.sessionID, timeInfo.TimeStr, timeInfo.TimeInSecond, 999, 99, 0, 0, 0, False)
                                    Finally
                                        .CloseDB_TRC()
                                    End Try

                                End With
                            End SyncLock

                            lapD.lastPassTime = timeInfo.TimeInSecond
                            lapD.sessionTime = 0
                            lapD.lapTime = pPassTime - lapD.lastPassTime
                            lapD.lastLapTime = lapD.lapTime
                            lapD.firstLapTime = lapD.lapTime
                            lapD.laps += 1
                            If lapD.laps > _nowLaps Then _nowLaps = lapD.laps
                        End If
                    End If

                Else
                    ' When this pass completes lap 2, lapTime still holds lap 1, which is saved as
                    ' firstLapTime.
                    If lapD.laps = 1 Then
                        lapD.firstLapTime = lapD.lapTime
                    End If
                    lapD.lapTime = pPassTime - lapD.lastPassTime
                    ' A negative difference means the clock wrapped past midnight, so one day in
                    ' milliseconds is added: last 86390000 and now 20000 give 30000.
                    If lapD.lapTime < 0 Then
                        lapD.lapTime += 86400000
                    End If
                    If _startMode = StartModeType.smFlag And _raceType = CRaceClass.RaceType.LapAndTime And lapD.laps = 0 Then
                        lapD.lapTime += lapD.lap0Time
                    End If
                    lapD.laps += 1
                    If lapD.laps > _nowLaps Then _nowLaps = lapD.laps
                End If


                lapD.lastLapTime = lapD.lapTime

                ' With a flag start that counts the start lap, lap 1 is exempt from the lapMin
                ' check; otherwise every counted lap is checked. A lap shorter than lapMin seconds
                ' is marked as an error and counted.
                If _startMode = StartModeType.smFlag And Not My.Settings.ignoreFirstLapWhenFlagStart Then
                    ' フラッグ スタート　かつ　１ラップ目を無視しない
                    If lapD.laps > 1 And lapD.lapTime < My.Settings.lapMin * 1000 Then
                        ErrFlg = True
                        lapD.errorCnt += 1
                    End If
                Else
                    ' スタガー スタート　または　フラッグ スタートで１ラップ目を無視
                    If lapD.laps > 0 And lapD.lapTime < My.Settings.lapMin * 1000 Then
                        ErrFlg = True
                        lapD.errorCnt += 1
                    End If
                End If

                ' Lap 1 of a counted flag start never becomes best. Zero-length and error laps are
                ' excluded as well.
                If Not (_startMode = StartModeType.smFlag And Not My.Settings.ignoreFirstLapWhenFlagStart And lapD.laps = 1) Then
                    '　１ラップ目じゃないか、スタガー スタートの場合　または　フラッグ スタートで１ラップ目を無視　の場合
                    If lapD.lapTime <> 0 And lapD.bestLap > lapD.lapTime And Not ErrFlg Then
                        lapD.bestLap = lapD.lapTime
                        lapD.bestLapAt = lapD.laps
                    End If
                End If

                ' ************************************************
                ' フラッグ スタートで１ラップ目を無視しない場合は下記処理
                If _startMode = StartModeType.smFlag And Not My.Settings.ignoreFirstLapWhenFlagStart Then
                    ' Three-lap rolling window: the newest lap shifts in and the oldest drops out.
                    ' An error lap enters as lapTime + 999999, so any window containing it cannot
                    ' win. contBestLapAt is the window's first lap, e.g. 3 when the window ends at
                    ' lap 5.
                    If lapD.laps > 1 Then
                        lapD.contBestLap3 = lapD.contBestLap2
                        lapD.contBestLap2 = lapD.contBestLap1
                        If Not ErrFlg Then
                            lapD.contBestLap1 = lapD.lapTime
                        Else
                            lapD.contBestLap1 = lapD.lapTime + 999999
                        End If
                        If lapD.contBestLap > (lapD.contBestLap1 + lapD.contBestLap2 + lapD.contBestLap3) / 3 Then
                            lapD.contBestLap = (lapD.contBestLap1 + lapD.contBestLap2 + lapD.contBestLap3) / 3
                            lapD.contBestLapAt = lapD.laps - 2
                        End If
                    End If
                Else
                    ' フラッグ スタートで１ラップ目を無視
                    ' 又は　スタガー スタート
                    If lapD.laps > 0 Then
                        lapD.contBestLap3 = lapD.contBestLap2
                        lapD.contBestLap2 = lapD.contBestLap1
                        If Not ErrFlg Then
                            lapD.contBestLap1 = lapD.lapTime
                        Else
                            lapD.contBestLap1 = lapD.lapTime + 999999
                        End If
                        If lapD.contBestLap > (lapD.contBestLap1 + lapD.contBestLap2 + lapD.contBestLap3) / 3 Then
                            ' CInt rounds the average to a whole millisecond before it is stored.
                            lapD.contBestLap = CInt((lapD.contBestLap1 + lapD.contBestLap2 + lapD.contBestLap3) / 3)
                            lapD.contBestLapAt = lapD.laps - 2
                        End If
                    End If
                End If
                ' ************************************************

                ' ************************************************
                ' フラッグ スタートで１ラップ目を無視しない場合は下記処理
                If _startMode = StartModeType.smFlag And Not My.Settings.ignoreFirstLapWhenFlagStart Then
                    ' Same scheme with a two-lap window. cont2BestLapAt is the window's first lap,
                    ' laps - 1.
                    If lapD.laps > 1 Then
                        lapD.cont2BestLap2 = lapD.cont2BestLap1
                        If Not ErrFlg Then
                            lapD.cont2BestLap1 = lapD.lapTime
                        Else
                            lapD.cont2BestLap1 = lapD.lapTime + 999999
                        End If
                        If lapD.cont2BestLap > (lapD.cont2BestLap1 + lapD.cont2BestLap2) / 2 Then
                            lapD.cont2BestLap = (lapD.cont2BestLap1 + lapD.cont2BestLap2) / 2
                            lapD.cont2BestLapAt = lapD.laps - 1
                        End If
                    End If
                Else
                    ' フラッグ スタートで１ラップ目を無視
                    ' 又は　スタガー スタート
                    If lapD.laps > 0 Then
                        lapD.cont2BestLap2 = lapD.cont2BestLap1
                        If Not ErrFlg Then
                            lapD.cont2BestLap1 = lapD.lapTime
                        Else
                            lapD.cont2BestLap1 = lapD.lapTime + 999999
                        End If
                        If lapD.cont2BestLap > (lapD.cont2BestLap1 + lapD.cont2BestLap2) / 2 Then
                            lapD.cont2BestLap = CInt((lapD.cont2BestLap1 + lapD.cont2BestLap2) / 2)
                            lapD.cont2BestLapAt = lapD.laps - 1
                        End If
                    End If
                End If
                ' ************************************************

                lapD.lastPassTime = pPassTime
                ' Session time is measured from sessionStartTime, with the same midnight
                ' correction as the lap time.
                lapD.sessionTime = pPassTime - lapD.sessionStartTime
                If lapD.sessionTime < 0 Then
                    lapD.sessionTime += 86400000
                End If
                ' The average counts only non-error laps: 300000 over 12 laps with 2 errors gives
                ' 30000. It is 999999 when there is no valid lap.
                If lapD.laps > 0 And lapD.laps - lapD.errorCnt <> 0 Then
                    lapD.AveLap = CInt(lapD.sessionTime / (lapD.laps - lapD.errorCnt))
                Else
                    lapD.AveLap = 999999
                End If

                SyncLock mDBLock
                    With mDB_PassData
                        .OpenDB_TRS()
                        Try
                            ' One detail row per pass, carrying the hit count and signal strength
                            ' from the decoder.
                            .WriteSessionD(pTPnum, lapD.sessionID, pPassRecTime, pPassTime, pNumOfHit, pSigStrength, lapD.lapTime, lapD.laps, lapD.sessionTime, ErrFlg)
                        Finally
                            .CloseDB_TRC()
                        End Try
                    End With
                End SyncLock

                Select Case _raceMode
                    Case RaceModeType.Endurance
                        ' Endurance finishes once session time reaches the race length in minutes.
                        ' An error lap cannot finish the session.
                        If lapD.sessionTime >= (_raceTime * 1000 * 60) And Not ErrFlg Then
                            lapD.goalFlg = 1
                        End If
                    Case RaceModeType.LAP
                        Select Case _startMode
                            Case StartModeType.smStagger
                                If lapD.laps >= _raceLaps Then
                                    lapD.goalFlg = 1
                                End If

                            Case StartModeType.smFlag
                                ' The first car to reach _raceLaps sets rsFinish for the whole
                                ' race. After that, each running car's next pass sets its goal.
                                ' PassDataProcess keeps timing passes while the status is
                                ' rsFinish.
                                If lapD.laps >= _raceLaps Then
                                    ' ユーザーの「強制完了」操作を待たず、規定Lapに達した車両から
                                    ' 順次完了にする（複数ドライバー同時完走時の誤ラップ減算を防ぐ）
                                    _raceStatus = RaceStatusType.rsFinish
                                End If
                                If _raceStatus = RaceStatusType.rsFinish Then
                                    lapD.goalFlg = 1
                                End If

                        End Select
                End Select

                SyncLock mDBLock
                    With mDB_PassData
                        .OpenDB_TRS()
                        Try
                            ' At lap 0 the session has no header row yet, so it is inserted. Later
                            ' passes update it, and reaching the goal also clears runFlg.
                            If lapD.laps = 0 Then
                                .WriteSessionH(lapD)
                            Else
                                If lapD.goalFlg = 1 Then
                                    lapD.runFlg = 0
                                End If
                                .UpdateSessionH(lapD)
                            End If


                            ' Runs inside the open transaction, since the driver lookup uses
                            ' mDB_PassData.
                            PlaySoundAndMarquee(lapD, ErrFlg)

                        Finally
                            .CloseDB_TRC()
                        End Try
                    End With
                End SyncLock


                ' Lap detail is forwarded only in practice and only when enableLapD is on.
                If My.Settings.enableLapD AndAlso Me._raceMode = RaceModeType.Practice Then
                    With lapD
                        mLapD.PutLapDataD(.sessionID, .TPNum, .lastPassTime, .sessionTime, .laps, .lapTime, ErrFlg)
                    End With
                End If
            End If

            ' Set even when a goal-reached transponder's pass was ignored above.
            _dirtyFlg = True

        Catch ex As SQLite.SQLiteException
            PostExceptionLog("CDecoder_Base.SetPassData err_cd = " & ex.ErrorCode.ToString, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Predicate for List.Find. It matches entries against the shared TPNumToFind key.
    ''' </summary>
    Private Function FindTP(ByVal pLap As LapData) As Boolean
        If pLap.TPNum = TPNumToFind Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
