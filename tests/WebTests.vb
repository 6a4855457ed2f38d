Imports System.IO
Imports Practice2
Imports Xunit

''' <summary>
''' Practice2 pointed at the web service stand-in.
''' </summary>
Public Class WebTests
    Inherits FormMainTest

    Private Web As StandInProcess
    Private ReadOnly Url As String

    Public Sub New()
        Dim port As Integer = StandInProcess.FreePort()
        Web = New StandInProcess("WebStandIn.exe", True, port.ToString, WorkDir)
        Url = "http://127.0.0.1:" & port.ToString
        With Practice2.My.Settings
            .serverName = Url : .licenseServerName = Url : .logServerName = Url : .lapDServerName = Url
        End With
        CNetwork.ServerName = Url
    End Sub

    Public Overrides Sub Dispose()
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then Main.Close()
        Web.Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Returning an empty string for a file not yet written lets WaitFor poll before the first
    ''' request arrives.
    ''' </summary>
    Private Function Logged(pFile As String) As String
        Dim fileName As String = Path.Combine(WorkDir, pFile)
        Return If(File.Exists(fileName), File.ReadAllText(fileName), "")
    End Function

    <Fact>
    Public Sub P2_PassCodeIsRefusedAndTheTrialGoesOn()
        Start()
        Dim license As New CLicense(CLicense.AppCodeType.Practice)
        Assert.Equal(1, license.LicecseRegistPost("1234-5678"))
        Assert.True(license.ChkExpireDate())
        Assert.StartsWith("License: Free 180-Day Trial", license.LicenseText)
        ' Unreachable service: -1.
        Web.Dispose()
        Assert.Equal(-1, license.LicecseRegistPost("1234-5678"))
    End Sub

    <Fact>
    Public Sub P12_StartStatusCarriesTodaysCounts()
        Start()
        ' Two passings of driver 7 make one run with two laps, which the next start must report.
        Pass("7", 36000000) : Pass("7", 36030000)
        Main.Close()
        Start()
        ' Splitting on LF leaves an empty last piece, so more than two pieces means at least two
        ' full lines. The second line is the one checked.
        Assert.True(WaitFor(Function() Logged("status.log").Split(CChar(vbLf)).Length > 2))
        Dim second As String = Logged("status.log").Split(CChar(vbLf))(1)
        Assert.StartsWith("/practice/pg_status.php host_name=", second)
        Assert.Contains("&pg_status=Start&", second)
        Assert.Contains("&cnt_driver=1&cnt_run=1&cnt_lap=2&", second)
    End Sub

    <Fact>
    Public Sub P10_LapMailWhenASessionClosesAndOnDemand()
        Practice2.My.Settings.lapMail = True
        Practice2.My.Settings.lapMailClassResult = True
        Practice2.My.Settings.mailAddress = "track@example.com"
        Start()
        ' Only driver 7 gets an address. Its name and address hold & and +, which must reach the
        ' mail unchanged.
        FormMain.mDecoder.mDB_PassData.SaveTPInfo("7", "Dana & Co", "", "", "GT", "dana+gt@example.com", 0)
        ' Driver 7 laps 30000 and 29000 ms, so the best is lap 2, ending 59 s after the first
        ' passing. Driver 8 has one 31000 lap.
        Pass("7", 36000000) : Pass("7", 36030000) : Pass("7", 36059000)
        Pass("8", 36000000) : Pass("8", 36031000)
        ' A time 61 s after the last passing closes both sessions, which sends the session mail.
        FormMain.mDecoder.ChkTimeOutAll(36059000 + 61000)
        Dim outbox As String = Path.Combine(WorkDir, "outbox")
        Assert.True(WaitFor(Function() Directory.GetFiles(outbox).Length = 1))
        Dim mail As String = File.ReadAllText(Directory.GetFiles(outbox)(0))
        Assert.StartsWith("To: dana+gt@example.com" & vbLf & "From: track@example.com" & vbLf & "Subject: Lap Time Mail Service", mail)
        Assert.Contains("Best Lap: 29.000 (2)", mail)
        Assert.Contains("Forecast Pace:", mail)
        Assert.Contains("LAP 002  00:59.000  29.000  -- BL --", mail)
        Assert.Contains("P1 29.000 Dana & Co", mail)

        ' Sent on demand with the argument 1. With 2, no address is found, so no mail is sent.
        Assert.True(FormMain.mDecoder.LapMailNow(1))
        Assert.Equal(2, Directory.GetFiles(outbox).Length)
        ' No address registered: no mail.
        Assert.False(FormMain.mDecoder.LapMailNow(2))
        Assert.Equal(2, Directory.GetFiles(outbox).Length)

        ' With lap mail off, the menu says that nothing was sent.
        Practice2.My.Settings.lapMail = False
        ' Two drivers give two rows. The first row and its session are selected before the menu
        ' click.
        Assert.True(WaitFor(Function() Main.DataGridViewMain.Rows.Count = 2))
        CellClick(Main.DataGridViewMain)
        CellClick(Main.DataGridViewSessions)
        Main.LapMailToolStripMenuItem.PerformClick()
        Assert.Equal(2, Directory.GetFiles(outbox).Length)
        Assert.Contains("Lap mail is off", Dialogs.Single())
        ' Cleared because Dispose asserts that no dialog came up.
        Dialogs.Clear()
    End Sub

    <Fact>
    Public Sub P11_LapDataUploadAndPauseAfterThreeFailures()
        Practice2.My.Settings.enableLapD = True
        Start()
        Pass("7", 36000000) : Pass("7", 36030000)
        ' A time 61 s after the last passing closes the session, which uploads the header and the
        ' one 30000 ms lap.
        FormMain.mDecoder.ChkTimeOutAll(36030000 + 61000)
        Assert.True(WaitFor(Function() Logged("lapd.log").Contains("/lapD/reciveH.php")))
        Assert.Contains("/lapD/reciveD.php key=", Logged("lapd.log"))
        Assert.Contains("&lap=1&lapTime=30000&errorFlg=0", Logged("lapd.log"))
        Assert.Contains("&laps=1&bestLap=30000&bestLapAt=1", Logged("lapd.log"))

        Web.Dispose()
        For i As Integer = 1 To 3
            Pass("9", 36000000 + i * 30000)
            WaitFor(Function() False, 1)
        Next
        Assert.True(WaitFor(Function() File.Exists("Exception-LapD.log") AndAlso File.ReadAllText("Exception-LapD.log").Contains("連続3回失敗")))
    End Sub
End Class
