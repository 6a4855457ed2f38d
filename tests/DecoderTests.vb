Imports System.IO
Imports Practice2
Imports Xunit

''' <summary>
''' Each decoder started from Practice2's own start against the decoder stand-in.
''' </summary>
Public Class DecoderTests
    Inherits FormMainTest

    ''' <summary>
    ''' Set only by the tests that need a decoder device; a test that ends the device itself sets it
    ''' to Nothing, so Dispose skips it.
    ''' </summary>
    Private Device As DecoderDevice

    Public Sub New()
        ' Zero so the short laps made here, about 1.5 s and 4 s, are kept; PracticeTests shows a 5
        ' s lap turned into an error lap at lapMin 10.
        Practice2.My.Settings.lapMin = 0
    End Sub

    Public Overrides Sub Dispose()
        ' Closes the main window only if a test started it and nothing has closed it yet.
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then Main.Close()
        If Device IsNot Nothing Then Device.Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Two passings 1.5 s apart make one lap of about 1.5 s on the decoder's clock.
    ''' </summary>
    Private Sub TwoPassings()
        Device.Send("123 5 80")
        ' A condition that never holds turns WaitFor into a plain pause, here of 1 s.
        WaitFor(Function() False, 1)
        Device.Send("123 6 90")
        Assert.True(WaitFor(Function() Main.ListBoxPass.Items.Count = 2))
        ' Lap 1 is the lap that ends at the second passing; the range allows for the 1 s pause
        ' plus the time the sends and the polling add.
        Dim lapTime As Long = CLng(Query("select lap_time from session_d where lap=1").Rows(0)(0))
        Assert.InRange(lapTime, 900, 3000)
    End Sub

    <Fact>
    Public Sub P3_SerialMylapsWithRc2Handshake()
        Practice2.My.Settings.decoderType = DecoderType.Mylaps
        ' rc2Mode makes the connect run the handshake, and the noise status must show Last:20
        ' before any passing is sent.
        Practice2.My.Settings.rc2Mode = True
        Device = New DecoderDevice("serial", Pty.B)
        Start()
        Assert.True(WaitFor(Function() FormMain.mDecoder.DecoderConnected, 8))
        Assert.True(WaitFor(Function() ("" & FormMain.mDecoder.NoiseStatStr).Contains("Last:20"), 8))
        TwoPassings()
        ' The strength 80 of the first send is stored on lap 0, the opening crossing.
        Assert.Equal(80L, Query("select strength from session_d where lap=0").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub P4_MylapsLanClosesSessionsOnTheDecodersTime()
        ' An unused port, given both to the device and to the decoder settings.
        Dim port As Integer = StandInProcess.FreePort()
        Practice2.My.Settings.decoderType = DecoderType.MylapsLAN
        Practice2.My.Settings.decoderIPAddress = "127.0.0.1"
        Practice2.My.Settings.decoderPort = port
        ' A small lapMax lets the open session expire within seconds of the second passing.
        Practice2.My.Settings.lapMax = 2
        Device = New DecoderDevice("tcp", port.ToString)
        Start()
        Assert.Equal("127.0.0.1", FormMain.mDecoder.ConnectedIPAddress)
        TwoPassings()
        ' GETTIME every 5 s; the reply past lapMax closes the session.
        Assert.True(WaitFor(Function() CLng(Query("select run_flg from session_h").Rows(0)(0)) = 0, 15))
    End Sub

    <Fact>
    Public Sub P5_ICTagRepeatedReadsAreOneCrossing()
        Practice2.My.Settings.decoderType = DecoderType.ICTag
        Start()
        ' Two reads of the same tag at once make only one crossing, and the count stays 1 through
        ' the 2 s pause below.
        Pty.Write("E2001")
        Pty.Write("E2001")
        Assert.True(WaitFor(Function() Main.ListBoxPass.Items.Count = 1))
        WaitFor(Function() False, 2)
        Assert.Equal(1, Main.ListBoxPass.Items.Count)
        WaitFor(Function() False, 2)
        ' This read comes about 4 s after the first and makes the second crossing, so lap 1 falls
        ' in the 3 to 6 s range.
        Pty.Write("E2001")
        Assert.True(WaitFor(Function() Main.ListBoxPass.Items.Count = 2))
        Assert.InRange(CLng(Query("select lap_time from session_d where lap=1").Rows(0)(0)), 3000, 6000)
    End Sub

    <Fact>
    Public Sub P6_WatchdogAndNoise()
        Practice2.My.Settings.decoderType = DecoderType.Mylaps
        Device = New DecoderDevice("serial", Pty.B)
        Start()
        Device.Send("noise 35")
        Assert.True(WaitFor(Function() Main.LabelDecoder.Text.Contains("connected") AndAlso Main.LabelDecoder.Text.Contains("Last:35"), 10))
        Assert.StartsWith("Decoder: connected", Main.LabelDecoder.Text)
        ' Ending the device stops its answers; the decoder must then report itself disconnected
        ' within 20 s.
        Device.Dispose()
        Device = Nothing
        Assert.True(WaitFor(Function() Not FormMain.mDecoder.DecoderConnected, 20))

        ' Every 12 readings add one row to noise.db, which the first of them makes.
        File.Delete("noise.db")
        Dim noise As New CNoiseData
        For i As Integer = 1 To 12
            noise.SetData(i)
        Next
        Dim rows As DataTable = FormMain.mMain.SelectNoiseData(Today.ToString("yyyy-MM-dd"))
        Assert.Equal(1, rows.Rows.Count)
    End Sub

    <Fact>
    Public Sub P3_Rc2HandshakeFailureReplyAndTimeOut()
        Practice2.My.Settings.decoderType = DecoderType.Mylaps
        Practice2.My.Settings.rc2Mode = True
        ' Made directly rather than by Start, so each SerialConnect result and its dialog can be
        ' checked alone.
        Dim decoder As CDecoder_Base = CreateDecoder(DecoderType.Mylaps, CDecoder_Base.AppModeType.amPractice)
        Device = New DecoderDevice("serial", Pty.B)
        ' "fail" sets the device to answer the handshake with a failure, and its "failing" line
        ' confirms this before the connect.
        Device.Send("fail")
        Assert.Equal("failing", Device.ReadLine())
        Assert.False(decoder.SerialConnect(Pty.A))
        Assert.Contains("decoder not connect 00", Dialogs.Single())
        ' Cleared after each check so that Single below sees only the next dialog.
        Dialogs.Clear()
        ' Nothing answers: the first read times out.
        Device.Dispose()
        Device = Nothing
        Assert.False(decoder.SerialConnect(Pty.A))
        Assert.Contains("AMB RC2 decoder not connect", Dialogs.Single())
        Dialogs.Clear()
        ' The port was closed again, so a later connect can open it.
        Assert.False(decoder.SerialConnect(Path.Combine(WorkDir, "missing")))
        Assert.Contains("Comポートが見つかりません", Dialogs.Single())
        Dialogs.Clear()
    End Sub
End Class
