Imports System.IO
Imports Practice2
Imports Xunit

''' <summary>
''' Practice2 started as the program starts itself, with an IC tag reader.
''' </summary>
Public Class PracticeTests
    Inherits FormMainTest

    <Fact>
    Public Sub P1_StartMakesTheDatabasesShowsTheTrialAndStopClosesSessions()
        ' Start makes both databases in the working directory; on this first start the licence
        ' label shows the trial.
        Start()
        Assert.True(File.Exists("lap2.db"))
        Assert.True(File.Exists("noise.db"))
        Assert.StartsWith("License: Free 180-Day Trial", Main.LabelLicense.Text)
        Assert.True(FormMain.mDecoder.DecoderConnected)
        ' One tag read is one crossing, and it opens a session with run_flg 1.
        Pty.Write("E200001")
        Assert.True(WaitFor(Function() Main.ListBoxPass.Items.Count = 1))
        Assert.Equal("1", Query("select run_flg from session_h").Rows(0)(0).ToString)
        ' Closing the main window sets the open session's run_flg to 0 and disconnects the
        ' decoder.
        Main.Close()
        Assert.Equal("0", Query("select run_flg from session_h").Rows(0)(0).ToString)
        Assert.False(FormMain.mDecoder.DecoderConnected)
    End Sub

    <Fact>
    Public Sub P1_TrialDatesAndExpiry()
        Start()
        ' A second CLicense, checked against the values stored during Start.
        Dim license As New CLicense(CLicense.AppCodeType.Practice)
        ' The first-use date is kept as yyyyMMdd, and the expiry is that date plus 180 days.
        Dim first As Date = Date.ParseExact(license.GetRegValueID(), "yyyyMMdd", Nothing)
        Assert.True(license.ChkExpireDate())
        Assert.Equal(first.AddDays(180).ToString("yyyyMMdd"), license.ExpireDate)
        Assert.True(license.ChkPCDate())
        ' The expiry is read from the ExpireDate parameter in lap2.db, so setting it to yesterday
        ' expires the trial.
        FormMain.mDecoder.mDB_PassData.SetParam("ExpireDate", Today.AddDays(-1).ToString("yyyyMMdd"))
        Assert.False(license.ChkExpireDate())
        ' A last use after today means the clock was set back.
        license.SetRegValue("LastUse", Today.AddDays(1).ToString("yyyyMMdd"))
        Assert.False(license.ChkPCDate())
        license.SetRegValue("LastUse", Today.ToString("yyyyMMdd"))
        ' The stored SID matches the one WindowsIdentity.GetCurrent builds from /etc/machine-id,
        ' so writing another SID into the parameter fails the check.
        Assert.True(license.ChkSID())
        FormMain.mDecoder.mDB_PassData.SetParam("SID", "S-1-5-21-1-2-3")
        Assert.False(license.ChkSID())
    End Sub

    <Fact>
    Public Sub P3_LapScoringBestContAverageAndErrorLaps()
        ' At lapMin 10 the 5 s lap below becomes the one error lap.
        Practice2.My.Settings.lapMin = 10
        Start()
        ' Opening crossing, then 31, 30, 5 (error), 32, 29 seconds.
        Dim t As Long = 36000000
        ' 36000000 ms since midnight is 10:00:00.000.
        Pass("7", t)
        For Each lapTime As Integer In {31000, 30000, 5000, 32000, 29000}
            t += lapTime
            Pass("7", t)
        Next
        Dim h As DataRow = Query("select * from session_h").Rows(0)
        ' laps counts the clean laps.
        Assert.Equal(4L, h("laps"))
        Assert.Equal(29000L, h("best_lap"))
        ' best_lap_at counts the error lap too: the 29 s lap is the fifth after the opening
        ' crossing.
        Assert.Equal(5L, h("best_lap_at"))
        ' Windows holding the error lap lose; 2-lap best is (32+29)/2.
        Assert.Equal(30500L, h("cont2_best_lap"))
        ' The total of all five laps, 127 s with the error lap, over the 4 clean laps: 127000 / 4
        ' = 31750 ms.
        Assert.Equal(127000L / 4, CLng(h("ave_lap")))
        Assert.Equal(1L, Query("select count(*) from session_d where error_flg=1").Rows(0)(0))
        Dim colors As New List(Of Color)
        For Each m As MarqueeData In FormMain.mDecoder.MarqueeQ
            colors.Add(m.color)
        Next
        ' Each of the three colours appears at least once among the marquee messages queued for
        ' these crossings.
        Assert.Contains(Color.Red, colors)
        Assert.Contains(Color.Yellow, colors)
        Assert.Contains(Color.LimeGreen, colors)

        ' A gap over lapMax opens a new session; the timeout check closes an open one.
        Pass("7", t + 61000)
        ' The second session, opened by the crossing 61 s after the last one.
        Assert.Equal(2L, Query("select count(*) from session_h").Rows(0)(0))
        ' At 61 s past the new session's only crossing, the check closes that one session and
        ' returns 1; the first session was already closed, so no run_flg stays set.
        Assert.Equal(1, FormMain.mDecoder.ChkTimeOutAll(t + 61000 + 61000))
        Assert.Equal(0L, Query("select sum(run_flg) from session_h").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub P3_PassingsWhileAnotherConnectionHoldsLap2db()
        Start()
        ' A second connection to the same file, so its locks compete with the program's writes.
        Using other As New System.Data.SQLite.SQLiteConnection("Data Source=lap2.db;Password=YOUR_DB_PASSWORD")
            other.Open()
            Dim exec = Sub(pSql As String)
                           Using command As New System.Data.SQLite.SQLiteCommand(pSql, other)
                               command.ExecuteNonQuery()
                           End Using
                       End Sub
            ' A reader's open transaction: the crossing is written, its COMMIT is busy, and the
            ' next crossing's commit takes both.
            exec("BEGIN") : exec("select count(*) from session_h")
            Pass("7", 36000000)
            exec("COMMIT")
            Pass("7", 36030000)
            Assert.Equal(2L, Query("select count(*) from session_d").Rows(0)(0))
            ' A writer's lock: the crossing fails, and the failure is logged.
            exec("BEGIN IMMEDIATE")
            Pass("7", 36060000)
            exec("COMMIT")
            ' Exception.log in the working directory names the method that failed.
            Assert.Contains("SetPassData", File.ReadAllText("Exception.log"))
        End Using
    End Sub

    <Fact>
    Public Sub P7_MainListSessionsAndLapsOnScreen()
        Start()
        ' Driver 8 is saved with the hide flag, the last argument, set to 1.
        FormMain.mDecoder.mDB_PassData.SaveTPInfo("8", "Hidden", "", "", "GT", "", 1)
        Pass("7", 36000000) : Pass("7", 36030000)
        Pass("8", 36000000) : Pass("8", 36031000)
        ' Without secret mode both drivers are listed.
        Assert.True(WaitFor(Function() Main.DataGridViewMain.Rows.Count = 2))
        Main.Close()
        ' Secret mode takes effect at the next Start, which leaves out the hidden driver 8.
        Practice2.My.Settings.secretMode = True
        Start()
        Assert.Equal(1, Main.DataGridViewMain.Rows.Count)
        Assert.Equal("7", Main.DataGridViewMain.Rows(0).Cells("TPNum").Value.ToString)
        ' The first cell is selected before the click; clicking the driver fills the sessions
        ' grid, and clicking the session fills its laps.
        Main.DataGridViewMain.Rows(0).Cells(0).Selected = True
        CellClick(Main.DataGridViewMain)
        Assert.Equal(1, Main.DataGridViewSessions.Rows.Count)
        CellClick(Main.DataGridViewSessions)
        ' Two rows: the opening crossing and the lap of 36030000 − 36000000 = 30000 ms, shown as
        ' 30.0 seconds.
        Assert.Equal(2, Main.DataGridViewLaps.Rows.Count)
        Assert.Equal(30.0, CDbl(Main.DataGridViewLaps.Rows(1).Cells("LapTime").Value))
    End Sub

    <Fact>
    Public Sub P8_VoidAndRestoreALapRecalculatesTheSession()
        Start()
        ' Laps of 30 s and 29 s, so lap 2 holds the best.
        Pass("7", 36000000) : Pass("7", 36030000) : Pass("7", 36059000)
        Dim id As String = Query("select session_id from session_h").Rows(0)(0).ToString
        Using f As New FormLap
            f.SetLap(id, "2")
            Assert.Equal("Void this lap?", f.LabelMessage.Text)
            ' Button.PerformClick only clicks a button that can be selected, which needs the form
            ' shown.
            f.Show()
            f.ButtonOK.PerformClick()
        End Using
        ' With lap 2 void, lap 1's 30 s is the best; restoring lap 2 brings back 29 s.
        Assert.Equal(30000L, Query("select best_lap from session_h").Rows(0)(0))
        Using f As New FormLap
            f.SetLap(id, "2")
            Assert.Equal("Restore this lap?", f.LabelMessage.Text)
            f.Show()
            f.ButtonOK.PerformClick()
        End Using
        Assert.Equal(29000L, Query("select best_lap from session_h").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub P9_DriverRegisterAndImport()
        Start()
        ' The driver list leaves the default dialog in admin mode; the main window is not in it.
        Practice2.My.MyProject.Forms.FormTP.mAdminMode = True
        Pass("7", 36000000)
        Assert.True(WaitFor(Function() Main.DataGridViewMain.Rows.Count = 1))
        ' Starts True, so the False below shows the handler ran and read the box.
        Dim secretEnabled As Boolean = True
        ' The double click opens FormTP as a dialog and blocks; the timer's Tick still runs in the
        ' dialog's message loop, fills the form once because Stop comes first, and presses OK.
        Using namer As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler namer.Tick, Sub()
                                       For Each f As FormTP In Application.OpenForms.OfType(Of FormTP)().ToList()
                                           namer.Stop()
                                           secretEnabled = f.CheckBoxSecret.Enabled
                                           f.TextBoxDriverName.Text = "Dana"
                                           f.TextBoxClass.Text = "GT"
                                           f.CheckBoxSecret.Checked = True
                                           f.ButtonOK.PerformClick()
                                       Next
                                   End Sub
            CellClick(Main.DataGridViewMain, "OnCellDoubleClick")
        End Using
        Assert.False(secretEnabled)
        Assert.Equal("Dana", Main.DataGridViewMain.Rows(0).Cells("Driver").Value)
        Dim row As DataRow = Query("select * from m_tp where tp_no='7'").Rows(0)
        Assert.Equal("Dana", row("driver_name"))
        Assert.Equal(0L, row("data_hide"))

        ' Tab-separated lines: TP, class and name, then further fields; driver 9's line also
        ' carries a team and a mail address.
        File.WriteAllText("drivers.txt", "7" & vbTab & "F1" & vbTab & "Dana" & vbCrLf & "9" & vbTab & "GT" & vbTab & "Eve" & vbTab & "E" & vbTab & "Team" & vbTab & "eve@example.com" & vbCrLf)
        Assert.True(New TPInfo().Import("drivers.txt"))
        ' The import overwrites the class of driver 7, already registered, and adds driver 9.
        Assert.Equal("F1", Query("select class from m_tp where tp_no='7'").Rows(0)(0))
        Assert.Equal("eve@example.com", Query("select mail_add from m_tp where tp_no='9'").Rows(0)(0))
        Using list As New FormDriverList
            list.UpdateList()
            ' Drivers 7 and 9.
            Assert.Equal(2, list.DataGridView1.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub P13_BackUpAndDeleteLapAndNoiseData()
        Start()
        ' A crossing on an old day for TP 5 makes a session that DeleteLapDataEarlier removes,
        ' keeping today's.
        FormMain.mDecoder.SetPassData("2020-01-01 10:00:00.000", "5", 36000000, 10, 100, 0, 0, 0, 0, "H0")
        Pass("7", 36000000) : Pass("7", 36030000)
        FormMain.mDecoder.DeleteLapDataEarlier(1)
        Assert.Equal(1L, Query("select count(*) from session_h").Rows(0)(0))
        ' The backup writes a second lap2*.db file beside lap2.db, so the count of 2 holds after
        ' the tables are emptied.
        FormMain.mDecoder.DBBackupLapData()
        FormMain.mDecoder.DBDeleteAllLapData()
        Assert.Equal(0L, Query("select count(*) from session_h").Rows(0)(0))
        Assert.Equal(0L, Query("select count(*) from session_d").Rows(0)(0))
        Assert.Equal(2, Directory.GetFiles(".", "lap2*.db").Length)
        FormMain.mDecoder.mNoise.SetData(20)
        ' Shutdown puts the single reading into noise.db, one row as P14 counts, so the noise
        ' backup has data.
        FormMain.mDecoder.mNoise.Shutdown()
        FormMain.mDecoder.DBBackupNoiseData()
        Assert.Equal(2, Directory.GetFiles(".", "noise*.db").Length)
        FormMain.mDecoder.DBDeleteAllNoiseData()
        Assert.Equal(0, FormMain.mMain.SelectNoiseData(Today.ToString("yyyy-MM-dd")).Rows.Count)
    End Sub

    <Fact>
    Public Sub P14_ReportCalls()
        Start()
        FormMain.mDecoder.mDB_PassData.SaveTPInfo("7", "Dana", "", "", "GT", "", 0)
        ' Laps of 30 s and 28 s, so the best lap is 28.0 seconds.
        Pass("7", 36000000) : Pass("7", 36030000) : Pass("7", 36058000)
        FormMain.mDecoder.mNoise.SetData(20)
        FormMain.mDecoder.mNoise.Shutdown()
        Dim since As String = Date.Today.ToString("yyyy-MM-dd")
        Dim day As String = since
        Assert.Equal("GT", FormMain.mMain.SelectClassCounts(since, "", True).Rows(0)(0))
        Assert.Equal(1, FormMain.mMain.SelectSessionDates(7).Rows.Count)
        Assert.Equal(28.0, CDbl(FormMain.mMain.SelectBestList("", day, "GT", False).Rows(0)("BestLap")))
        Assert.Equal(1, FormMain.mMain.SelectDriverHistory("7", since, "").Rows.Count)
        ' One signal-strength row per crossing, three in all.
        Assert.Equal(3, FormMain.mMain.SelectSignalStrength(day).Rows.Count)
        Assert.Equal(1, FormMain.mMain.SelectNoiseData(day).Rows.Count)
        Assert.Equal(1, FormMain.mMain.SelectNoiseDates(7).Rows.Count)
    End Sub

    <Fact>
    Public Sub P15_EachSoundPlaysToItsEnd()
        ' The program finds wave\ beside its own file.
        Dim hostArgs As String() = Environment.GetCommandLineArgs()
        ' Points the program's own path at Practice2.exe in the test output folder; the Finally
        ' puts the host's arguments back for later tests.
        SetProgramArgs(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Practice2.exe"))
        Try
            Start()
            Dim sound As CMTSound = FormMain.mDecoder.mMTSound
            ' A play that never returns keeps Mute on, and every later sound is skipped.
            For Each play As Action In {AddressOf sound.PlayPassSound, Sub() sound.SetTimeSoundQ("31.234"), AddressOf sound.PlayStartSound,
                                        AddressOf sound.PlayBeepSound, AddressOf sound.PlayTrackOpen, AddressOf sound.PlayStartHorn,
                                        AddressOf sound.PlayStartHorn2, AddressOf sound.PlayStartHorn3, AddressOf sound.PlayStartHorn3Countdown,
                                        AddressOf sound.PlayTimeUp, Sub() sound.SayMinToGo("3")}
                ' Each sound gets up to 5 s to finish and clear Mute before the next one starts.
                play()
                Assert.True(WaitFor(Function() Not sound.Mute, 5))
            Next
            sound.SetStartOrderSoundQ("3")
            sound.SetStartOrderSoundQ("1")
            ' Queuing leaves Mute on; it clears only when PlayStartOrderSound has played the
            ' queued clips, within 10 s.
            Assert.True(sound.Mute)
            sound.PlayStartOrderSound()
            Assert.True(WaitFor(Function() Not sound.Mute, 10))
            ' Every clip was found and played.
            Assert.False(File.Exists("Exception.log"))
        Finally
            SetProgramArgs(hostArgs)
        End Try
    End Sub

    <Fact>
    Public Sub P16_RestartedInstanceWaitsForThePreviousOne()
        ' A process that ends after 3 s plays the previous instance, and its id goes to /restart:.
        Dim previous As System.Diagnostics.Process = System.Diagnostics.Process.Start("sleep", "3")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Practice2.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ /restart:" & previous.Id.ToString)
        info.UseShellExecute = False
        info.WorkingDirectory = WorkDir
        Using restarted As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
            Try
                Threading.Thread.Sleep(1500)
                ' After 1.5 s the restarted program is still waiting, so it has not made lap2.db
                ' yet.
                Assert.False(File.Exists("lap2.db"))
                Assert.True(WaitFor(Function() File.Exists("lap2.db"), 20))
                ' The database appears only once the sleep process has ended.
                Assert.True(previous.HasExited)
            Finally
                ' Killed in the Finally so the program never outlives the test.
                restarted.Kill()
            End Try
        End Using
    End Sub
End Class
