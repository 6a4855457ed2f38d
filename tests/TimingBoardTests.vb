Imports System.IO
Imports TimingBoardHD
Imports Xunit

''' <summary>
''' Each test builds lap2.db in the working directory, then copies it into the board program's own
''' folder. The best laps are 29.000 for 102, 30.000 for 101 and 33.000 for 103, and the tests'
''' expected orders follow from these.
''' </summary>
Public Class TimingBoardTests
    Inherits TempDirTest

    ''' <summary>
    ''' The board program's folder. The test database is copied here and deleted again in Dispose.
    ''' </summary>
    Private ReadOnly BoardDir As String = TimingBoardHD.My.MyProject.Application.Info.DirectoryPath
    Private Board As FormMain

    Public Sub New()
        Dim data As New LapData()
        data.Driver("101", "Alice", "GT", "Red")
        data.Driver("102", "Bob", "GT", "Blue")
        data.Driver("103", "Carol", "F1", "Green")
        data.Laps("101", 36000000, 31000, 30000, 32000)
        data.Laps("102", 36001000, 29000, 35000, 36000)
        data.Laps("103", 36002000, 33000, 33000, 33000)
        ' An older day, shown only when today-only is off.
        data.Pass("104", 36000000, "2020-01-01 10:00:00.000")
        ' These two passings are 28000 ms apart, so they make one 28.000 lap, faster than any lap
        ' of today's drivers.
        data.Pass("104", 36028000, "2020-01-01 10:00:28.000")
        ' The database is closed first, so the copy is taken of the finished file.
        data.Close()
        File.Copy("lap2.db", Path.Combine(BoardDir, "lap2.db"), True)
        With TimingBoardHD.My.Settings
            ' A fixed window place and size, track length 300 and AddInfo 0 (the Ave Lap column,
            ' as T5 shows) give every test the same layout. Single tests change one value before
            ' opening.
            .FormPosX = 0 : .FormPosY = 0 : .FormWidth = 1366 : .FormHight = 738 : .MaxScreen = False
            .AddInfo = 0 : .SpeedUnit = 0 : .TrackLength = 300 : .TrackName = "Test Track"
        End With
    End Sub

    Private Sub OpenBoard()
        Board = New FormMain()
        Board.Show()
        ' The best-lap header click selects best-lap order, which is the starting view the tests
        ' assume.
        Click(Board.LabelBestLap)
    End Sub

    ''' <summary>
    ''' The board is closed before the copied database is deleted, so no later test opens a stale
    ''' file.
    ''' </summary>
    Public Overrides Sub Dispose()
        If Board IsNot Nothing Then Board.Close()
        File.Delete(Path.Combine(BoardDir, "lap2.db"))
        MyBase.Dispose()
    End Sub

    <Fact>
    Public Sub T1_WindowPlaceRestoredCheckedAndSaved()
        ' X 9000 lies off any screen, so the board puts the window back at 0,0 but keeps the 1000
        ' width.
        TimingBoardHD.My.Settings.FormPosX = 9000
        TimingBoardHD.My.Settings.FormWidth = 1000
        OpenBoard()
        Assert.Equal(New Point(0, 0), Board.Location)
        Assert.Equal(1000, Board.Width)
        Board.Location = New Point(20, 30)
        ' Closing saves the moved location. Board is set to Nothing so Dispose does not close it a
        ' second time.
        Board.Close()
        Board = Nothing
        Assert.Equal(20, TimingBoardHD.My.Settings.FormPosX)
        Assert.Equal(30, TimingBoardHD.My.Settings.FormPosY)
    End Sub

    <Fact>
    Public Sub T1_T6_SettingsKeptFromRunToRunOfTheProgram()
        ' The program's own process on a new HOME, closed and started again: its title still shows
        ' the default track name, and that is what it saves again.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(BoardDir, "TimingBoardHD.exe") & """") With {.UseShellExecute = False}
        ' HOME points at the temp directory so the program writes its user.config where the final
        ' check searches for it. Removing XDG_DATA_HOME keeps that variable from redirecting the
        ' file.
        info.EnvironmentVariables("HOME") = WorkDir
        info.EnvironmentVariables.Remove("XDG_DATA_HOME")
        ' Windows of the test's own process are left out.
        Dim stale As String() = XWindow.Find(".")
        ' There are two runs, so the second run starts from the file the first one saved, and the
        ' final match shows the default name survived both.
        For run As Integer = 1 To 2
            Using boardProcess As Process = Process.Start(info)
                Dim window As String = Nothing, title As String = Nothing
                WaitFor(Function()
                            ' Both the main window and a window titled exactly Track Name must
                            ' appear. Windows found before the start are excluded, so only the new
                            ' process counts.
                            window = XWindow.Find("Timing Board").Except(stale).FirstOrDefault()
                            title = XWindow.Find("^Track Name$").Except(stale).FirstOrDefault()
                            Return window IsNot Nothing AndAlso title IsNot Nothing
                        End Function, 20)
                ' With no window the process is killed so the test cannot hang. Otherwise it is
                ' asked to close as a user would, which lets it save its settings.
                If window Is Nothing Then boardProcess.Kill() Else XWindow.Close(window)
                Assert.True(boardProcess.WaitForExit(20000))
                Assert.NotNull(title)
            End Using
        Next
        ' Single fails if the runs left no config file or more than one.
        Dim config As String = File.ReadAllText(Directory.GetFiles(WorkDir, "user.config", SearchOption.AllDirectories).Single())
        Assert.Matches("name=""TrackName"" serializeAs=""String"">\s*<value>Track Name</value>", config)
    End Sub

    <Fact>
    Public Sub T2_OverallBoardInBestLapOrderWithAddedColumn()
        OpenBoard()
        Assert.Equal("OVERALL", Board.LabelClassName.Text)
        Assert.Equal("P1", Board.LabelPos1.Text)
        Assert.Equal("Bob", Board.LabelName1.Text)
        Assert.Equal("Blue", Board.LabelTeam1.Text)
        Assert.Equal("GT", Board.LabelClass1.Text)
        Assert.Equal("3L", Board.LabelLap1.Text)
        Assert.Equal("29.000", Board.LabelLastLapTime1.Text)
        Assert.Equal("33.333", Board.LabelBestLap1.Text)
        Assert.Equal("Alice", Board.LabelName2.Text)
        Assert.Equal("Carol", Board.LabelName3.Text)
        Assert.Equal("", Board.LabelName4.Text)
    End Sub

    <Fact>
    Public Sub T2_PagesTurnWhenRowsDoNotFit()
        TimingBoardHD.My.Settings.FormHight = 330
        OpenBoard()
        ' At height 330 only one or two rows fit. The count is read from the board's private
        ' field.
        Dim rows As Integer = CInt(PrivateField(Board, "DispRowCount"))
        Assert.InRange(rows, 1, 2)
        Assert.Equal("P1", Board.LabelPos1.Text)
        ' The timer is stopped so that only the click below turns the page. With two rows per page
        ' the first row then shows P3.
        Board.TimerUpdate.Stop()
        Click(Board.LabelBestLap)
        Assert.Equal("P" & (rows + 1).ToString, Board.LabelPos1.Text)
        Assert.Equal(10000, Board.TimerUpdate.Interval)
    End Sub

    <Fact>
    Public Sub T3_ClassModeShowsEachClassInTurnWhenNoneIsRunning()
        OpenBoard()
        Click(Board.LabelClassName)
        ' Closing the decoder ended every session, so the classes take turns alphabetically.
        Assert.Equal("F1", Board.LabelClassName.Text)
        ' F1 holds only driver 103, so the second row stays empty.
        Assert.Equal("Carol", Board.LabelName1.Text)
        Assert.Equal("", Board.LabelName2.Text)
        ' This click moves on to GT, where 102's 29.000 beats 101's 30.000.
        Click(Board.LabelBestLap)
        Assert.Equal("GT", Board.LabelClassName.Text)
        Assert.Equal("Bob", Board.LabelName1.Text)
        Assert.Equal(10000, Board.TimerUpdate.Interval)
        ' A second click on the class name goes back to the overall board.
        Click(Board.LabelClassName)
        Assert.Equal("OVERALL", Board.LabelClassName.Text)
    End Sub

    <Fact>
    Public Sub T4_TodayOnlyOnAndOff()
        OpenBoard()
        Assert.Equal("Bob", Board.LabelName1.Text)
        Click(Board.LabelTime)
        ' The older driver's 28 s lap leads once every day counts.
        Assert.Equal("104", Board.LabelName1.Text)
        Click(Board.LabelTime)
        Assert.Equal("Bob", Board.LabelName1.Text)
    End Sub

    <Fact>
    Public Sub T5_SortByNameBestLapOrAddedColumn()
        OpenBoard()
        ' Sorting by name clears the position column and lists names alphabetically. The asterisk
        ' marks the sort column.
        Click(Board.LabelName)
        Assert.Equal("Name*", Board.LabelName.Text)
        Assert.Equal("", Board.LabelPos1.Text)
        Assert.Equal("Alice", Board.LabelName1.Text)
        ' By average lap 101 leads: (31000+30000+32000)/3 = 31000 ms, against 33000 for 103 and
        ' 33333 for 102.
        Click(Board.LabelBestC3Lap)
        Assert.Equal("Ave Lap*", Board.LabelBestC3Lap.Text)
        Assert.Equal("Alice", Board.LabelName1.Text)
        Click(Board.LabelBestLap)
        Assert.Equal("Best Lap*", Board.LabelBestLap.Text)
        Assert.Equal("Bob", Board.LabelName1.Text)
    End Sub

    <Fact>
    Public Sub T6_ConfigurationDialogSavesTheSettings()
        OpenBoard()
        Using dialog As New DialogConfig()
            dialog.Show()
            dialog.TextBoxTrackName.Text = "Night Track"
            dialog.ComboBoxSpeedUnit.SelectedIndex = 1
            dialog.NumericUpDownTrackLength.Value = 1000
            dialog.ComboBoxAddInfo.SelectedIndex = 2
            ' OK writes the dialog's values to the settings, as the AddInfo check below shows.
            dialog.OK_Button.PerformClick()
        End Using
        Assert.Equal(2, TimingBoardHD.My.Settings.AddInfo)
        ' The click redraws the board with the new settings.
        Click(Board.LabelBestLap)
        Assert.Equal("Night Track", Board.GroupBoxTitle.Text)
        Assert.Equal("MPH", Board.LabelBestC3Lap.Text)
        ' 1000 over a 29 s best lap, per hour, in the setting's own unit.
        Assert.Equal((1000 / 29.0 * 3600).ToString("0.000"), Board.LabelBestLap1.Text)

        Using dialog As New DialogConfig()
            dialog.Show()
            dialog.TextBoxTrackName.Text = "Not Saved"
            ' Cancel must leave the saved track name unchanged.
            dialog.Cancel_Button.PerformClick()
        End Using
        Assert.Equal("Night Track", TimingBoardHD.My.Settings.TrackName)
    End Sub

    <Fact>
    Public Sub T7_PictureBarShownOnlyWithTimingBoardPng()
        OpenBoard()
        ' With no timingBoard.png in the working directory the bar stays hidden. The 8 by 2 bitmap
        ' saved below makes it appear on the next opening.
        Assert.False(Board.PictureBoxBar.Visible)
        Board.Close()
        Using bmp As New Bitmap(8, 2)
            bmp.Save("timingBoard.png", Imaging.ImageFormat.Png)
        End Using
        OpenBoard()
        Assert.True(Board.PictureBoxBar.Visible)
    End Sub
End Class
