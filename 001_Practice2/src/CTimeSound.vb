' Plays timing sounds from WAV files and speaks queued lap times. A background thread started by
' the constructor drains SoundQ every 20 ms. It plays each lap-time string as a seconds-digit clip
' joined to a tenths clip. The public Play methods play one file, either on the caller's thread or
' on a new background thread. Every path wraps playback in BeginPlay and EndPlay, so NowPlay is
' true while any playback on any thread is underway. WavUtil splits RIFF bytes into fmt and data
' chunks and rebuilds minimal PCM files, both to normalize pass.wav at load and to join two clips
' into one buffer.
Option Strict On

Imports System.IO
Imports System.Text
Imports System.Threading
Public Class CTimeSound
    ''' <summary>
    ''' Filled once by LoadSoundFile. It stays Nothing when pass.wav is absent or cannot be read,
    ''' and PlayPassSound then plays nothing.
    ''' </summary>
    Private PassSoundBytes As Byte() = Nothing

    Dim SoundQ As New Concurrent.ConcurrentQueue(Of String)
    Dim Lang As String
    Dim PlaySoundThread As Thread = New Thread(AddressOf PlaySoundT)
    ''' <summary>
    ''' A count rather than a flag, since asynchronous plays can overlap. It is changed only through
    ''' Interlocked and read with Volatile.Read, so every thread sees the current value.
    ''' </summary>
    Private _playingCount As Integer = 0

    Public ReadOnly Property NowPlay() As Boolean
        Get
            Return Volatile.Read(_playingCount) > 0
        End Get
    End Property

    Sub New()
        LoadSoundFile()
        ' As a background thread it does not keep the process alive, and its loop has no other
        ' exit.
        PlaySoundThread.IsBackground = True
        PlaySoundThread.Start()

    End Sub

    Private Sub LoadSoundFile()
        Try
            Dim passPath As String = System.Windows.Forms.Application.StartupPath & "\wave\pass.wav"
            If Not File.Exists(passPath) Then
                Return
            End If
            Dim rawBytes As Byte() = File.ReadAllBytes(passPath)

            Dim info As WavUtil.WavInfo = WavUtil.Parse(rawBytes)
            ' A PCM file is rebuilt with only a 16-byte fmt chunk and its data chunk, dropping any
            ' other chunks; anything else is kept byte for byte.
            If info IsNot Nothing AndAlso info.IsPcm Then
                PassSoundBytes = WavUtil.Normalize(info)
            Else
                'WAVとして解析できない場合は、ファイルをそのまま保持する
                PassSoundBytes = rawBytes
            End If
        Catch ex As Exception
            PostSoundLog("CTimeSound.LoadSoundFile", ex.Message)
        End Try
    End Sub
    Public Sub SetSoundQ(pSoundString As String)
        ' Requests are dropped while more than five strings wait, so a burst of lap times cannot
        ' build a long backlog of speech.
        If SoundQ.Count > 5 Then
            Return
        End If
        SoundQ.Enqueue(pSoundString)
    End Sub

    Private Sub PostSoundLog(ByVal pFunctionName As String, ByVal pErrorMsg As String)
        Try
            ' Logging failures are swallowed so that a log error never ends a sound thread.
            My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString() & " " & pFunctionName & " " & pErrorMsg & vbCrLf, True, System.Text.Encoding.UTF8)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BeginPlay()
        Interlocked.Increment(_playingCount)
    End Sub

    Private Sub EndPlay()
        Interlocked.Decrement(_playingCount)
    End Sub

    Private Sub PlayFileCore(ByVal pFileName As String)
        WavPlayer.PlayFileSync(pFileName)
    End Sub

    Private Sub PlayBytesCore(ByVal pWavBytes As Byte())
        WavPlayer.PlayBytesSync(pWavBytes)
    End Sub

    Private Sub PlayFileSync(ByVal pTag As String, ByVal pFileName As String)
        ' Blocks the caller until the file ends. The Finally lowers the counter even when playback
        ' throws.
        BeginPlay()
        Try
            PlayFileCore(pFileName)
        Catch ex As Exception
            PostSoundLog(pTag, ex.Message)
        Finally
            EndPlay()
        End Try
    End Sub

    Private Sub PlayFileAsync(ByVal pTag As String, ByVal pFileName As String)
        ' The counter is raised on the calling thread before the new thread starts. NowPlay is
        ' therefore already true when this returns, so a Mute check made right after sees the
        ' sound as playing.
        BeginPlay()
        Dim playThread As New Thread(
        Sub()
            Try
                PlayFileCore(pFileName)
            Catch ex As Exception
                PostSoundLog(pTag, ex.Message)
            Finally
                EndPlay()
            End Try
        End Sub)
        playThread.IsBackground = True
        playThread.Start()
    End Sub

    Private Function LangWavePath(ByVal pFileName As String) As String
        ' The setting is read on each call, so a language change applies to the next sound, e.g.
        ' start.wav resolves to StartupPath\wave\<language>\start.wav.
        Lang = My.Settings.timeReadLang.ToString()
        Return System.Windows.Forms.Application.StartupPath & "\wave\" & Lang & "\" & pFileName
    End Function

    Private Function WavePath(ByVal pFileName As String) As String
        Return System.Windows.Forms.Application.StartupPath & "\wave\" & pFileName
    End Function

    Public Sub PlayPassSound()
        '起動時に整形したバイト列を呼び出し時に再生するため、再生中のフラグとUI用スレッドを止めないためのスレッドを使う
        BeginPlay()
        Dim playThread As New Thread(
        Sub()
            Try
                PlayPassSoundCore()
            Catch ex As Exception
                PostSoundLog("CTimeSound.PlayPassSound", ex.Message)
            Finally
                EndPlay()
            End Try
        End Sub)
        playThread.IsBackground = True
        playThread.Start()
    End Sub

    Private Sub PlayPassSoundCore()
        Dim wavBytes As Byte() = PassSoundBytes
        If wavBytes Is Nothing Then
            Return
        End If
        PlayBytesCore(wavBytes)
    End Sub

    Public Sub PlayBeepSound()
        PlayFileAsync("CTimeSound.PlayBeepSound", WavePath("beep.wav"))
    End Sub

    Public Sub PlayStartSound()
        PlayFileAsync("CTimeSound.PlayStartSound", LangWavePath("start.wav"))
    End Sub

    Public Sub PlayTrackOpen()
        PlayFileSync("CTimeSound.PlayTrackOpen", WavePath("TrackOpen.wav"))
    End Sub

    Public Sub PlayStartHorn()
        PlayFileAsync("CTimeSound.PlayStartHorn", WavePath("start.wav"))
    End Sub

    Public Sub PlayStartHorn2()
        PlayFileAsync("CTimeSound.PlayStartHorn2", WavePath("start2.wav"))
    End Sub

    Public Sub PlayStartHorn3()
        PlayFileAsync("CTimeSound.PlayStartHorn3", WavePath("start3.wav"))
    End Sub

    Public Sub PlayStartHorn3CountDown()
        PlayFileSync("CTimeSound.PlayStartHorn3CountDown", WavePath("start3countdown.wav"))
    End Sub

    Public Sub PlayTimeUp()
        PlayFileAsync("CTimeSound.PlayTimeUp", LangWavePath("timeup.wav"))
    End Sub

    Public Sub SayMinToGo(pMin As Double)
        ' The file name comes from Double.ToString in the current culture, e.g. 3 gives
        ' 3min_to_go.wav.
        PlayFileAsync("CTimeSound.SayMinToGo", LangWavePath(pMin.ToString() & "min_to_go.wav"))
    End Sub

    Private Sub PlaySoundT()
        Try
            While True
                Dim message As String = Nothing
                ' Drains everything queued before sleeping. Each PlaySound returns only after its
                ' audio ends, so queued lap times are spoken one after another.
                While SoundQ.TryDequeue(message)
                    Try
                        PlaySound(message)
                    Catch ex As Exception
                        PostSoundLog("CTimeSound.PlaySound", ex.Message)
                    End Try
                End While
                Thread.Sleep(20)
            End While

        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' An abort ends the thread without logging. Any other exception that reaches here is
            ' logged and the queue loop stops, since the inner catch has already handled PlaySound
            ' failures.
            PostSoundLog("CTimeSound.PlaySoundT", ex.Message)
        End Try
    End Sub


    Private Sub PlaySound(pLapTime As String)
        ' An empty string plays nothing and does not touch the counter.
        If pLapTime = "" Then
            Return
        End If
        Lang = My.Settings.timeReadLang.ToString()
        ' A lap time of exactly "0.000" plays the language's start.wav instead of digits.
        If pLapTime = "0.000" Then
            PlayFileSync("CTimeSound.PlaySound(start)", LangWavePath("start.wav"))
            Return
        End If

        BeginPlay()
        Try
            ' Uses the last digit of the whole seconds and the first digit after the point, e.g.
            ' "63.482" gives 3 and 4, so jihou_3byou_01.wav and num004_01.wav are played. A string
            ' with no point, or with an empty whole part, throws here. The Finally still lowers
            ' the counter, and PlaySoundT logs the error.
            Dim s_sec As String = pLapTime.Split(CChar("."))(0).Substring(Len(pLapTime.Split(CChar("."))(0)) - 1, 1)
            Dim num As Integer = CInt(s_sec)
            Dim jihouWavePath As String = System.Windows.Forms.Application.StartupPath & "\wave\" & Lang & "\jihou_" & num.ToString("0") & "byou_01.wav"
            Dim fraction As String = pLapTime.Split(CChar("."))(1).Substring(0, 1)
            Dim num2 As Integer = CInt(fraction)
            Dim fractionWavePath As String = System.Windows.Forms.Application.StartupPath & "\wave\" & Lang & "\num" & num2.ToString("000") & "_01.wav"

            ' If either clip is missing, the lap time is skipped silently.
            If IO.File.Exists(jihouWavePath) AndAlso IO.File.Exists(fractionWavePath) Then
                PlayJoinedWav(jihouWavePath, fractionWavePath)
            End If
        Finally
            EndPlay()
        End Try

    End Sub

    Private Sub PlayJoinedWav(ByVal pFileName1 As String, ByVal pFileName2 As String)
        '読み込み時に解析したフォーマットが一致する場合のみ連結し、一致しなければ分けて再生する
        Dim info1 As WavUtil.WavInfo = WavUtil.Parse(File.ReadAllBytes(pFileName1))
        Dim info2 As WavUtil.WavInfo = WavUtil.Parse(File.ReadAllBytes(pFileName2))

        ' When a file cannot be parsed, is not PCM or differs in format, the two clips are played
        ' one after the other on this thread instead.
        If info1 Is Nothing OrElse info2 Is Nothing Then
            PostSoundLog("CTimeSound.PlayJoinedWav", "WAVとして解析できないため個別に再生する: " & pFileName1 & " / " & pFileName2)
            PlayFileCore(pFileName1)
            PlayFileCore(pFileName2)
            Return
        End If

        If Not info1.IsPcm OrElse Not info2.IsPcm Then
            PostSoundLog("CTimeSound.PlayJoinedWav", "PCM以外のため連結しない: " & info1.FormatText() & " / " & info2.FormatText())
            PlayFileCore(pFileName1)
            PlayFileCore(pFileName2)
            Return
        End If

        If Not WavUtil.IsSameFormat(info1, info2) Then
            PostSoundLog("CTimeSound.PlayJoinedWav", "形式が一致しないため連結しない: " & info1.FormatText() & " / " & info2.FormatText())
            PlayFileCore(pFileName1)
            PlayFileCore(pFileName2)
            Return
        End If

        ' Concat writes info1's format into the header. That header fits both clips only because
        ' IsSameFormat has matched tag, channels, rate and bit depth.
        Dim joinedBytes As Byte() = WavUtil.Concat(info1, info2)
        Try
            PlayBytesCore(joinedBytes)
        Catch ex As Exception
            '連結に失敗した場合は、次回が無音とならないよう調査用にログを残す
            PostSoundLog("CTimeSound.PlayJoinedWav", ex.Message & " : " & pFileName1 & " + " & pFileName2 & " / " & info1.FormatText() & " / 連結後 " & joinedBytes.Length.ToString() & "byte")
            ' Rethrown so PlaySoundT also logs the failure.
            Throw
        End Try
    End Sub

End Class

Public Module WavUtil

    Public Class WavInfo
        Public FormatTag As Integer
        Public Channels As Integer
        Public SampleRate As Integer
        Public BitsPerSample As Integer
        Public FmtBytes As Byte()
        Public DataBytes As Byte()

        Public ReadOnly Property IsPcm() As Boolean
            Get
                Return FormatTag = 1
            End Get
        End Property

        Public Function FormatText() As String
            Return "tag=" & FormatTag.ToString() & " " & SampleRate.ToString() & "Hz " & BitsPerSample.ToString() & "bit " & Channels.ToString() & "ch"
        End Function
    End Class

    Private Function ChunkId(ByVal pBytes As Byte(), ByVal pPos As Integer) As String
        Return Encoding.ASCII.GetString(pBytes, pPos, 4)
    End Function

    Private Function CopyRange(ByVal pBytes As Byte(), ByVal pStart As Integer, ByVal pLength As Integer) As Byte()
        Dim result As Byte() = New Byte(pLength - 1) {}
        If pLength > 0 Then
            Array.Copy(pBytes, pStart, result, 0, pLength)
        End If
        Return result
    End Function

    Public Function Parse(ByVal pBytes As Byte()) As WavInfo
        ' Twelve bytes hold the RIFF id, the overall size and the WAVE id; the overall size at
        ' offset 4 is never read.
        If pBytes Is Nothing OrElse pBytes.Length < 12 Then
            Return Nothing
        End If

        'RIFFヘッダーの検証
        If ChunkId(pBytes, 0) <> "RIFF" OrElse ChunkId(pBytes, 8) <> "WAVE" Then
            Return Nothing
        End If

        Dim fmtBytes As Byte() = Nothing
        Dim dataBytes As Byte() = Nothing

        Dim pos As Integer = 12
        ' Walks the chunks, each a 4-byte id and a 4-byte size followed by its body. A size past
        ' the end is clipped to the bytes present, a negative size stops the walk, and a later fmt
        ' or data chunk replaces an earlier one. Odd bodies skip one padding byte, e.g. a 7-byte
        ' chunk at 12 puts the next one at 28.
        While pos + 8 <= pBytes.Length
            Dim id As String = ChunkId(pBytes, pos)
            ' BitConverter reads in the machine's byte order, which matches the file's
            ' little-endian fields on little-endian hardware.
            Dim size As Integer = BitConverter.ToInt32(pBytes, pos + 4)
            If size < 0 Then
                Exit While
            End If
            Dim bodyStart As Integer = pos + 8
            If bodyStart + size > pBytes.Length Then
                size = pBytes.Length - bodyStart
            End If

            If id = "fmt " Then
                fmtBytes = CopyRange(pBytes, bodyStart, size)
            ElseIf id = "data" Then
                dataBytes = CopyRange(pBytes, bodyStart, size)
            End If

            '奇数サイズのチャンクはパディングバイトを含む
            pos = bodyStart + size + (size And 1)
        End While

        ' The fields read below reach offset 15 of fmt, hence the 16-byte minimum; an empty data
        ' chunk is accepted.
        If fmtBytes Is Nothing OrElse fmtBytes.Length < 16 OrElse dataBytes Is Nothing Then
            Return Nothing
        End If

        ' Average bytes per second and block align, at fmt offsets 8 and 12, are skipped because
        ' BuildPcmFmt recomputes them.
        Return New WavInfo With {
            .FormatTag = BitConverter.ToInt16(fmtBytes, 0),
            .Channels = BitConverter.ToInt16(fmtBytes, 2),
            .SampleRate = BitConverter.ToInt32(fmtBytes, 4),
            .BitsPerSample = BitConverter.ToInt16(fmtBytes, 14),
            .FmtBytes = fmtBytes,
            .DataBytes = dataBytes
        }
    End Function

    Public Function IsSameFormat(ByVal pA As WavInfo, ByVal pB As WavInfo) As Boolean
        If pA Is Nothing OrElse pB Is Nothing Then
            Return False
        End If
        Return pA.FormatTag = pB.FormatTag AndAlso
               pA.Channels = pB.Channels AndAlso
               pA.SampleRate = pB.SampleRate AndAlso
               pA.BitsPerSample = pB.BitsPerSample
    End Function

    Private Function BuildPcmFmt(ByVal pInfo As WavInfo) As Byte()
        ' E.g. 2 channels of 16 bits give a block align of 4 and, at 44100 Hz, 176400 bytes per
        ' second. The bit depth is divided down to whole bytes.
        Dim blockAlign As Integer = pInfo.Channels * (pInfo.BitsPerSample \ 8)
        Dim avgBytesPerSec As Integer = pInfo.SampleRate * blockAlign
        Using ms As New MemoryStream()
            Using bw As New BinaryWriter(ms)
                ' The tag is always written as 1 and the fmt body is always 16 bytes, dropping any
                ' extension bytes of the source.
                bw.Write(CShort(1))
                bw.Write(CShort(pInfo.Channels))
                bw.Write(pInfo.SampleRate)
                bw.Write(avgBytesPerSec)
                bw.Write(CShort(blockAlign))
                bw.Write(CShort(pInfo.BitsPerSample))
                bw.Flush()
                Return ms.ToArray()
            End Using
        End Using
    End Function

    Private Function Build(ByVal pInfo As WavInfo, ByVal pDataList As Byte()()) As Byte()
        Dim fmtBytes As Byte() = BuildPcmFmt(pInfo)

        Dim dataSize As Integer = 0
        For Each d As Byte() In pDataList
            dataSize += d.Length
        Next
        ' Chunk bodies of odd length take one padding byte, which the data size field leaves out.
        ' E.g. 1001 data bytes with a 16-byte fmt give pad 1 and a RIFF size of 4 + 24 + 1010 =
        ' 1038, for a 1046-byte file.
        Dim pad As Integer = dataSize And 1

        Using ms As New MemoryStream()
            Using bw As New BinaryWriter(ms)
                bw.Write(Encoding.ASCII.GetBytes("RIFF"))
                bw.Write(4 + (8 + fmtBytes.Length) + (8 + dataSize + pad))
                bw.Write(Encoding.ASCII.GetBytes("WAVE"))
                bw.Write(Encoding.ASCII.GetBytes("fmt "))
                bw.Write(fmtBytes.Length)
                bw.Write(fmtBytes)
                bw.Write(Encoding.ASCII.GetBytes("data"))
                bw.Write(dataSize)
                For Each d As Byte() In pDataList
                    bw.Write(d)
                Next
                If pad = 1 Then
                    bw.Write(CByte(0))
                End If
                bw.Flush()
                Return ms.ToArray()
            End Using
        End Using
    End Function

    Public Function Normalize(ByVal pInfo As WavInfo) As Byte()
        Return Build(pInfo, New Byte()() {pInfo.DataBytes})
    End Function

    Public Function Concat(ByVal pA As WavInfo, ByVal pB As WavInfo) As Byte()
        ' Only pA's format reaches the header, and pB's samples follow pA's, so the caller must
        ' first check that both share one format.
        Return Build(pA, New Byte()() {pA.DataBytes, pB.DataBytes})
    End Function

End Module
