' Talks to a timing decoder over a serial port, turns its text records into queued passing, status
' and time data, and watches whether the link is still alive. SerialConnect opens the port and may
' first run the RC2 start-up handshake or the iLap wake-up. Only then does it attach the receive
' handler and start the pass thread, the status timer and the watchdog. Each received line goes
' through ParseRecord, which fills PassDataQ, StatusDataQMylaps or TimeDataQMylaps, and timer
' handlers drain the status and time queues. RaceStart asks the decoder for its clock so that the
' next time record becomes the start reference; SerialClose detaches the handler, waits for the
' pass thread and closes the port.
Imports System.IO.Ports
Imports System.Text
Imports System.Threading
Imports System.Timers
Imports System.Data.SQLite

Public Class CDecoderMylaps
    Inherits CDecoder_Base

    ''' <summary>
    ''' The one port used for both the start-up handshake (direct ReadLine calls) and normal
    ''' event-driven receiving.
    ''' </summary>
    Protected SerialPortDecoder As New SerialPort

    ''' <summary>
    ''' Overall budget for InitRc2CmdSend, measured by one stopwatch across all of its phases; the
    ''' fixed 2500 and 5000 ms sleeps alone use half of it.
    ''' </summary>
    Private Const RC2InitTimeoutMsec As Integer = 15000

    Public Overrides ReadOnly Property DecoderTypeCode As DecoderType
        Get
            Return DecoderType.Mylaps
        End Get
    End Property

    Protected Overrides ReadOnly Property RawDataFilePrefix As String
        Get
            Return "mylaps-raw-data"
        End Get
    End Property

    Public Overrides ReadOnly Property ComPortName As String
        Get
            Return SerialPortDecoder.PortName
        End Get
    End Property

    Public Sub New(pMode As AppModeType)
        MyBase.New(pMode)
        ' Timer ハンドラー登録
        AddHandler TimerTimeDataProcess.Elapsed, AddressOf TimeDataProcess
        ' Every status tick drains the noise queue, and every time tick drains the time queue;
        ' both handlers run on timer threads.
        AddHandler TimerStatusDataProcess.Elapsed, Sub(ByVal a, ByVal e) StatusDataProcess()
        AddHandler TimerSendGetTimeCmd.Elapsed, Sub(ByVal a, ByVal e) SendGetTimeCmd()
        ' The get-time timer is wired here but not started by StartProcessing; SerialClose stops
        ' it.
        TimerSendGetTimeCmd.Interval = 5000
        AddHandler TimerWatchDog.Elapsed, AddressOf WatchDogProcess
        ' Watchdog period: if no '#' status record arrives within one 8000 ms interval, the
        ' decoder is marked disconnected.
        TimerWatchDog.Interval = 8000
    End Sub
    Private Sub SerialPortDecoder_DataReceived(sender As Object, e As SerialDataReceivedEventArgs)

        ' ここに Serial ポートのデータ受信イベントに対する処理コードを記述します
        Dim strData As String
        Try
            ' Reads whole lines while data is waiting; a line shorter than two characters makes
            ' ParseRecord's Substring throw, and the Catch below only logs it.
            While CType(sender, SerialPort).IsOpen And CType(sender, SerialPort).BytesToRead > 0
                ' データを読み込む
                strData = CType(sender, SerialPort).ReadLine()
                ParseRecord(strData)
            End While

        Catch ex As Exception
            ' この例外は，Serialポートクローズ時に頻繁に発生するが，対処方法が不明なので放置
            ' 以下の Write 文も，例外が発生する模様
            ' 正常終了の場合に発生する事象なので，すくなくともアプリダウンを避ける
            My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString() & " SerialPortDecoder_DataReceived " & ex.Message & vbNewLine, True, System.Text.Encoding.ASCII)
        End Try


    End Sub

    ''' <summary>
    ''' Handles one record line as the decoder sends it; the LAN decoder calls it too.
    ''' </summary>
    Protected Sub ParseRecord(ByVal strData As String)
        ' データをタブ区切りの文字列に変換
        strData = strData.Replace(" ", vbTab)

        ' 受信データの種別を判定
        ' Record types
        ' @	Transponder number and time
        If strData.Substring(1, 1) = "@" Then
            ' @を取得した場合
            Dim pd As PassingDataMylaps = New PassingDataMylaps
            With pd
                .ReceiveDateTime = Now()
                ' Fields are taken after spaces became tabs, so both space- and tab-separated
                ' input split the same way; field 0 holds the record-type marker.
                .DecoderID = strData.Split(vbTab)(1)
                .RecordSeqNum = strData.Split(vbTab)(2)
                .TransponderNumber = strData.Split(vbTab)(3)
                ' Seconds with a fraction become whole milliseconds, e.g. "12.345" gives 12345.
                .TimeInSeconds = CType(CDbl(strData.Split(vbTab)(4)) * 1000, Long)
                .NumberOfHit = strData.Split(vbTab)(5)
                .SignalStrength = strData.Split(vbTab)(6)
            End With
            ' The last decoder ID seen in any record type is reused by SendGetTimeCmd to address
            ' its query.
            DecoderIDMylaps = pd.DecoderID

            ' キューに入れる
            PassDataQ.Enqueue(pd)

        ElseIf strData.Substring(1, 1) = "#" Then
            ' #を取得した場合
            Dim sd As StatusDataMylaps = New StatusDataMylaps
            With sd
                .ReceiveDateTime = Now()
                .DecoderID = strData.Split(vbTab)(1)
                .RecordSeqNum = strData.Split(vbTab)(2)
                .NoiseValue = strData.Split(vbTab)(3)
            End With

            DecoderIDMylaps = sd.DecoderID

            ' キューに入れる
            StatusDataQMylaps.Enqueue(sd)

            ' 接続していることにする
            _DecoderConnected = True
            ' A status record is the heartbeat: it restores the connected flag and tells
            ' WatchDogProcess to restart its interval.
            WatchDogClear = True

        ElseIf strData.Substring(1, 1) = "$" Then

            ' $を取得し，タイプが10の場合
            If CInt(strData.Split(vbTab)(3)) = 10 Then
                ' Only type-10 '$' replies are kept; they answer the query sent by SendGetTimeCmd,
                ' and other '$' types are dropped.
                Dim td As TimeDataMylaps = New TimeDataMylaps
                With td
                    .ReceiveDateTime = Now()
                    .DecoderID = strData.Split(vbTab)(1)
                    .RecordSeqNum = strData.Split(vbTab)(2)
                    .TimeInSeconds = CType(CDbl(strData.Split(vbTab)(4)) * 1000, Long)
                End With

                DecoderIDMylaps = td.DecoderID

                ' キューに入れる
                TimeDataQMylaps.Enqueue(td)
            End If
        Else
            ' その他は保留

        End If
    End Sub

    Protected Overridable Sub SendGetTimeCmd()
        If SerialPortDecoder.IsOpen Then
            ' The command starts with Chr(1) like every other command sent here; the reply comes
            ' back as a '$' record with type 10 and is queued by ParseRecord.
            SerialPortDecoder.WriteLine(Chr(1) & "?;" & DecoderIDMylaps.ToString() & ";0;10;")
        End If

    End Sub


    Public Overrides Sub RaceStart(Optional pEvent As CEvent = Nothing)

        MyBase.RaceStart(pEvent)

        SetStartTimeForStart()

    End Sub

    ''' <summary>
    ''' StartTime情報取得処理
    ''' </summary>
    Private Sub SetStartTimeForStart()

        ' Clearing the old start reference first makes TimeDataProcess take the next time record
        ' as the new start.
        Me.ResetStartTimeInfo()

        ' 時刻取得開始
        Me.SendGetTimeCmd()

        ' TimeDataProcess now waits for the type-10 reply that the command just sent should
        ' produce.
        Me.TimerTimeDataProcess.Start()

    End Sub

    Public Overrides Function SerialConnect(Optional pComPortName As String = "") As Boolean

        '================ Qデータの削除 ================
        Me.PassDataQClear()
        '================ Qデータの削除 END ================

        If SerialPortDecoder.IsOpen Then
            ' Closing first removes the receive handler and stops the pass thread, so a second
            ' connect does not attach the handler twice.
            Me.SerialClose()
        End If

        If Not OpenSerialPort(Me.SerialPortDecoder, pComPortName) Then
            Return False
        End If

        ' The handshake runs before the DataReceived handler is attached, so its own SerialRead
        ' calls receive the replies instead of the handler.
        If My.Settings.rc2Mode Then
            If Not Me.InitRc2CmdSend() Then
                ' RC2初期化シーケンス失敗は 接続エラー
                SerialPortDecoder.Close()
                Return False
            End If
        End If

        If My.Settings.iLapMode Then
            Me.InitILAPCmdSend()
        End If

        ' データ受信ハンドラー登録
        AddHandler SerialPortDecoder.DataReceived, AddressOf Me.SerialPortDecoder_DataReceived

        Me.StartProcessing()

        Return True


    End Function

    ''' <summary>
    ''' Starts the pass thread and the status and watchdog timers once the decoder is reached.
    ''' </summary>
    Protected Sub StartProcessing()
        ' データ処理スレッド準備
        _passDataProgress = True
        ' The thread runs until SerialClose sets _passDataProgress to False and joins it.
        Me.threadPassDataProcess = New Threading.Thread(AddressOf Me.PassDataProcess)
        Me.threadPassDataProcess.Start()

        Me.WriteRawDataFile("データ処理を開始しました。")

        ' 時刻は GUI で取得する
        ' Statusタイマー処理
        Me.TimerStatusDataProcess.Start()

        ' Watch Dog Timer タイマー処理
        Me.TimerWatchDog.Start()
    End Sub

    ''' <summary>
    ''' Write failures are swallowed; the caller finds them later through an empty or unexpected
    ''' read.
    ''' </summary>
    Private Sub SerialWrite(ByVal pStr As String)
        Try

            SerialPortDecoder.WriteLine(Chr(1) & pStr)

        Catch ex As Exception
            ' 例外が発生した場合(タイムアウト等)無視し，処理を継続する
            ' SerialRead() の結果が異常な値となるなので，上位にて検知してリトライ等を行う
        End Try

    End Sub
    Private Function SerialRead() As String
        Dim strData As String = ""
        Try

            ' A read timeout or other failure yields "", which ChkChar treats as no match and
            ' which the first handshake phase treats as not connected.
            strData = SerialPortDecoder.ReadLine()

        Catch ex As Exception
            ' 例外が発生した場合(タイムアウト等)無視し，処理を継続する
            ' 上位にて戻り値(空文字列 等)を確認して 処理を行う

        End Try
        Return strData
    End Function

    Private Function InitILAPCmdSend() As Boolean
        ' ILAPの場合，
        SerialPortDecoder.Write(Chr(1) & vbCr & vbLf)

        Return True
    End Function

    Public Sub WriteDebugLog(message As String)
        Try
            ' カレントフォルダ直下
            Dim logDirectory As String = ".\debugLogs"
            If Not System.IO.Directory.Exists(logDirectory) Then
                System.IO.Directory.CreateDirectory(logDirectory)
            End If

            ' One file per day under debugLogs, relative to the current directory, always appended
            ' in UTF-8.
            Dim logFilePath As String = System.IO.Path.Combine(logDirectory, $"Log_{DateTime.Now:yyyyMMdd}.txt")
            Dim logEntry As String = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} - {message}"

            ' ファイルに追記
            Using writer As New System.IO.StreamWriter(logFilePath, True, System.Text.Encoding.UTF8)
                writer.WriteLine(logEntry)
            End Using
        Catch ex As Exception
            ' ログ書き込み失敗は無視
        End Try
    End Sub

    ''' <summary>
    ''' pStr の pIndex 文字目が char と一致するか判定する
    ''' </summary>
    ''' <param name="pStr">判定対象の文字列</param>
    ''' <param name="pIndex">判定文字の位置</param>
    ''' <param name="pChar">judge char</param>
    ''' <returns>True:Match False:not Match</returns>
    Private Function ChkChar(ByVal pStr As String, ByVal pIndex As Integer, _
                                ByVal pChar As String) As Boolean

        ' Guards Substring, so an empty string from a failed SerialRead is a plain mismatch, e.g.
        ' ChkChar("", 1, "$") is False.
        If pStr Is Nothing OrElse pStr.Length <= pIndex Then
            Return False
        End If

        If pStr.Substring(pIndex, 1) = pChar Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' pStr の pIndex フィールドが value と一致するか判定する
    ''' </summary>
    ''' <param name="pStr">判定対象の文字列</param>
    ''' <param name="pIndex">判定フィールドの位置</param>
    ''' <param name="pValue">judge value</param>
    ''' <returns>True:Match False:not Match</returns>
    Private Function ChkField(ByVal pStr As String, ByVal pIndex As Integer, _
                                ByVal pValue As String) As Boolean

        If pStr Is Nothing Then
            Return False
        End If

        ' Splits on tabs only, so space-separated replies will not match; e.g. for "a\tb\tc\t37",
        ' index 3 gives True and index 4 gives False.
        Dim fields As String() = pStr.Split(vbTab)
        If fields.Length <= pIndex Then
            Return False
        End If

        If fields(pIndex) = pValue Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function InitRc2CmdSend() As Boolean

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Dim sd As String
        Dim sdid As String
        Dim i As Integer

        ' Phase 1 sends "?00", then makes up to six reads 500 ms apart; if no '$' reply arrives in
        ' those six reads, it resends until the budget runs out.
        While (sw.ElapsedMilliseconds <= RC2InitTimeoutMsec)

            '1.トランスポンダ番号を取得してください。これにより、デコーダーの内部時計へのコマンド。
            'デコーダー応答は、現在のデコーダの時間に応じて（秒単位で）トランスポンダ数である必要があります。

            Me.SerialWrite("?00")
            Me.WriteDebugLog("SerialWrite: ?00")

            For i = 0 To 5
                If sw.ElapsedMilliseconds > RC2InitTimeoutMsec Then GoTo L_TIMEOUT
                Thread.Sleep(500)
                Me.WriteDebugLog("Sleep: 500")
                sd = Me.SerialRead

                Me.WriteDebugLog(sd)

                ' An empty read in this phase ends the handshake at once instead of retrying.
                If sd.Length < 1 Then
                    MessageBox.Show("AMB RC2 decoder not connect", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                ' *を取得した場合
                If Me.ChkChar(sd, 1, "*") Then
                    MessageBox.Show("decoder not connect 00", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                ' $を取得した場合
                If Me.ChkChar(sd, 1, "$") Then
                    GoTo L_00_NEXT
                End If
            Next
            '読めなかった場合は，最初からやり直し
        End While
        GoTo L_TIMEOUT

L_00_NEXT:
        ' The decoder ID is field 1 of the first '$' reply and addresses every later command in
        ' this handshake.
        sdid = sd.Split(vbTab)(1)

        '2.トランスポンダ時間を取得してください。これは，デコーダの時間に応じて（1 / 2 / 4 / 8 / 16）値256 / 384 / 1024 / 23 4048 / 21760であることを返さなければなりません、などのためにパス毎にトランスポンダ番号の情報

        Dim initCmd As String = "?;" & sdid & ";0;37;0;"
        Me.SerialWrite(initCmd)
        Me.WriteDebugLog("SerialWrite: " & initCmd)

        Do
            If sw.ElapsedMilliseconds > RC2InitTimeoutMsec Then GoTo L_TIMEOUT
            Thread.Sleep(500)
            Me.WriteDebugLog("Sleep: 500")
            sd = Me.SerialRead
            Me.WriteDebugLog(sd)

            If Me.ChkChar(sd, 1, "*") Then
                MessageBox.Show("decoder not connect 371", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            ' A passing record here means the decoder is already sending data instead of
            ' answering, which is treated as failure.
            If Me.ChkChar(sd, 1, "@") Then
                Me.WriteDebugLog("error A")
                Me.WriteDebugLog(sd)
                MessageBox.Show("error A")
                Return False
            End If

            ' $を取得し，タイプが37の場合
            ' $30 37
            If Me.ChkChar(sd, 1, "$") AndAlso Me.ChkField(sd, 3, "37") Then
                'ok
            Else
                Continue Do
            End If

            Exit Do

        Loop

        ' The type-37 command is sent twice, with a 2.5 s pause; each reply must be a '$' record
        ' whose field 3 is "37".
        Thread.Sleep(2500)
        Me.WriteDebugLog("Sleep: 2500")

        Me.SerialWrite(initCmd)
        Me.WriteDebugLog("SerialWrite: " & initCmd)

        Do
            If sw.ElapsedMilliseconds > RC2InitTimeoutMsec Then GoTo L_TIMEOUT
            Thread.Sleep(500)
            Me.WriteDebugLog("Sleep: 500")
            sd = Me.SerialRead
            Me.WriteDebugLog(sd)

            If Me.ChkChar(sd, 1, "*") Then
                MessageBox.Show("decoder not connect 372", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If Me.ChkChar(sd, 1, "@") Then
                Me.WriteDebugLog("error B")
                Me.WriteDebugLog(sd)
                MessageBox.Show("error B")
                Return False
            End If

            ' $を取得し，タイプが37の場合
            If Me.ChkChar(sd, 1, "$") AndAlso Me.ChkField(sd, 3, "37") Then
                'ok
            Else
                Continue Do
            End If

            Exit Do
        Loop

        '3. new タイム値を設定してください。
        ' "デコーダー・ボブ（0b11111111）への応答を検証し、デコーダーの内部時計（時、分、秒）コマンド。"

        ' タイマー設定
        Dim setNow As Date = Date.Now
        ' Seconds since midnight, e.g. 13:45:30 gives 30 + 45*60 + 13*3600 = 49530, sent as
        ' "?;id;0;9;49530;".
        Dim initVal As Integer = setNow.Second + (setNow.Minute * 60) + (setNow.Hour * 3600)
        Dim waitTran As String = "?;" & sdid & ";0;9;" & initVal.ToString & ";"

        Me.SerialWrite(waitTran)
        Me.WriteDebugLog("SerialWrite: " & waitTran)

        Do
            If sw.ElapsedMilliseconds > RC2InitTimeoutMsec Then GoTo L_TIMEOUT
            Thread.Sleep(500)
            Me.WriteDebugLog("Sleep: 500")
            sd = Me.SerialRead
            Me.WriteDebugLog(sd)

            If Me.ChkChar(sd, 1, "*") Then
                MessageBox.Show("decoder not connect 9", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            ' $を取得し，タイプが9の場合
            If Me.ChkChar(sd, 1, "$") AndAlso Me.ChkField(sd, 3, "9") Then
                'ok
            Else
                Continue Do
            End If

            Exit Do
        Loop

        ' The timeout is checked only at the top of each wait loop, so this pause and the reads
        ' after it can take the run past 15000 ms.
        Thread.Sleep(5000)
        Me.WriteDebugLog("Sleep: 5000")

        ' 以下Ver確認
        ' ?\t00\t0\t33\txBF30
        ' $30\t27\t1\t16\t16\t0\t33\t33\t0\t600\t146

        ' get decoder ver RC2=27
        Me.SerialWrite("?" & vbTab & sdid & vbTab & "0" & vbTab & "33" & vbTab & "xBF30")
        Me.WriteDebugLog("SerialWrite: ?" & vbTab & sdid & vbTab & "0" & vbTab & "33" & vbTab & "xBF30")

        Do
            If sw.ElapsedMilliseconds > RC2InitTimeoutMsec Then GoTo L_TIMEOUT
            Thread.Sleep(500)
            Me.WriteDebugLog("Sleep: 500")
            sd = Me.SerialRead
            Me.WriteDebugLog(sd)

            If Me.ChkChar(sd, 1, "*") Then
                MessageBox.Show("decoder not connect get ver", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            ' $を取得した場合
            If Me.ChkChar(sd, 1, "$") Then
                'ok
            Else
                Continue Do
            End If

            ' 今回は，$30 27 00 00他 を受け取るだけで終了とする
            Exit Do
        Loop

        Return True


' Every GoTo from a phase that runs out of time lands here, shows a blocking message and reports
' failure.
L_TIMEOUT:
        Me.WriteDebugLog("InitRc2CmdSend: timeout")
        MessageBox.Show("RC2 decoder not respond (timeout)", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False

    End Function

    Public Overrides Sub SerialClose()

        ' データ受信ハンドラー削除
        RemoveHandler SerialPortDecoder.DataReceived, AddressOf Me.SerialPortDecoder_DataReceived

        ' データ処理スレッド停止
        _passDataProgress = False

        If Me.threadPassDataProcess IsNot Nothing AndAlso Me.threadPassDataProcess.IsAlive Then
            ' スレッドの終了を待つ
            Me.threadPassDataProcess.Join()
        End If

        Me.WriteRawDataFile("データ処理を停止しました。")

        Me.TimerSendGetTimeCmd.Stop()

        Me.TimerWatchDog.Stop()

        SerialPortDecoder.Close()
        _DecoderConnected = False
        Me.ResetStartTimeInfo()

    End Sub
    Private Sub TimeDataProcess(sender As Object, e As EventArgs)

        Try

            Dim dt As TimeDataMylaps = Nothing

            While TimeDataQMylaps.Count > 0

                ' データをキューから取得する
                TimeDataQMylaps.TryDequeue(dt)

                ' Skips a failed dequeue rather than passing a null record on.
                If dt Is Nothing Then
                    Continue While
                End If

                If Me.StartTimeInfoNow.IsSet = False Then

                    Me.SetStartTimeInfo(dt.TimeInSeconds, False)
                    ' Only the first record after a reset sets the start reference; later records
                    ' stay queued until the next timer tick.
                    Exit Sub
                Else
                    ' オプションチェックは行わない

                    ' 繰り上がりチェック＆再計算リクエスト
                    ' 受取ったタイムデータを渡す(基準時刻に引き算される)
                    Me.RequestTimeOutChk(dt.TimeInSeconds)

                End If
            End While

        Catch ex As Exception
            PostExceptionLog("CDecoderMylaps.TimeDataProcess", ex.Message)
        End Try

    End Sub
    Private Sub StatusDataProcess()

        Dim sd As StatusDataMylaps
        While StatusDataQMylaps.Count > 0

            ' データをキューから取得する
            sd = Nothing
            If StatusDataQMylaps.TryDequeue(sd) Then
                mNoise.SetData(sd.NoiseValue)
            End If

        End While

        ' Summarises everything mNoise has collected so far, rebuilt on every tick even when no
        ' new record arrived.
        Me._noiseStatStr = "Last:" & mNoise.DataLast.ToString() &
                           " Max:" & mNoise.DataMax.ToString() &
                           " Min:" & mNoise.DataMin.ToString() &
                           " Ave:" & mNoise.DataAve.ToString() &
                           " CN:" & mNoise.DataCount.ToString()

    End Sub

    Private Sub WatchDogProcess(sender As Object, e As EventArgs)

        ' A status record arrived since the last tick: the flag is consumed, and Stop then Start
        ' restarts the full 8000 ms interval.
        If WatchDogClear Then
            WatchDogClear = False
            TimerWatchDog.Stop()
            TimerWatchDog.Start()
        Else
            ' The flag only goes back to True when ParseRecord sees the next '#' record.
            _DecoderConnected = False
        End If
    End Sub
End Class
