' Displays a lap-timing leaderboard window backed by an SQLite connection, refreshed by
' TimerUpdateDo either for all entries or one class at a time. DispMode, SortOrder, TodayDataOnly
' and CurrentClassNo are shared state that the header and clock label clicks change before forcing
' an immediate refresh, while UpdateTitleBar keeps the header captions in step with SortOrder.
' Loading restores and validates the saved window placement before opening the database, and
' closing saves it again. Resizing recomputes how many board rows fit above the bottom picture
' bar.
Imports System.Data
Imports System.Data.SQLite
Imports System.Reflection
Imports System.Threading

Public Class FormMain

    ' ---------------------------------------------------------------------------
    ' Class Variable
    ' ---------------------------------------------------------------------------
    Dim fileName As String = "timingBoard.txt"

    ' For DB connection
    Dim Connection As New SQLiteConnection()
    Dim ResultTable As New DataTable()
    Dim ClassTable As New DataTable()
    Dim ClassAllTable As New DataTable()
    ''' <summary>
    ''' Index into ClassAllTable of the class to show on the next class-mode refresh; it advances
    ''' once per refresh and wraps to 0.
    ''' </summary>
    Dim CurrentClassNo As Integer = 0
    ''' <summary>
    ''' One of "best_lap", "ave_lap", "cont3", "speed" or "name", set by the header label clicks.
    ''' </summary>
    Dim SortOrder As String = "best_lap"
    Dim TodayDataOnly As Boolean = True

    ''' <summary>
    ''' Rows that fit on screen, recomputed on every resize and capped at 20.
    ''' </summary>
    Dim DispRowCount As Integer = 10
    Dim CurDispRow As Integer = 0
    ''' <summary>
    ''' Either "all" for the overall board or "class" for per-class boards.
    ''' </summary>
    Dim DispMode As String = "all"

    ''' <summary>
    ''' Does nothing while minimised. Each run first resets the interval to 1 s, and raises it to 10
    ''' s only when rotating through ClassAllTable, so each class stays on screen for 10 s.
    ''' </summary>
    Private Sub TimerUpdateDo()
        If Me.WindowState <> FormWindowState.Minimized Then
            Try
                TimerUpdate.Interval = 1000

                If DispMode = "all" Then
                    GetResult("")
                    LabelClassName.Text = "OVERALL"
                Else
                    ' A row from GetClass takes precedence, and its first row's class is shown
                    ' without rotation.
                    GetClass()
                    If ClassTable.Rows.Count > 0 Then
                        GetResult(ClassTable.Rows(0).Item("class").ToString)
                        LabelClassName.Text = ClassTable.Rows(0).Item("class").ToString
                    Else
                        GetClassAll()
                        If ClassAllTable.Rows.Count > 0 Then
                            ' Wraps before indexing, which also covers a list that shrank since
                            ' the last tick; with 3 classes the shown index runs 0, 1, 2, then 3
                            ' resets to 0.
                            If CurrentClassNo >= ClassAllTable.Rows.Count Then
                                CurrentClassNo = 0
                            End If
                            GetResult(ClassAllTable.Rows(CurrentClassNo).Item("class").ToString)
                            LabelClassName.Text = ClassAllTable.Rows(CurrentClassNo).Item("class").ToString

                            CurrentClassNo = CurrentClassNo + 1
                            TimerUpdate.Interval = 10000
                        Else
                            ' With no classes at all, the next tick falls back to the overall
                            ' board.
                            DispMode = "all"
                        End If
                    End If
                End If
                UpdateBoard()
            Catch ex As Exception
                ' The failure is appended to the log, and the title shows "error" until
                ' UpdateTitleBar next rewrites it.
                PostExceptionLog("TimerUpdateDo ", ex.Message)
                GroupBoxTitle.Text = "error"
            End Try
        End If
    End Sub

    '---------------------------------------------------------------------------
    'タイマー
    '---------------------------------------------------------------------------
    Private Sub TimerTime_Tick(sender As Object, e As EventArgs) Handles TimerTime.Tick
        LabelTime.Text = Now.ToString("HH:mm:ss")
    End Sub


    Private Sub FormMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' 画面サイズ保存
        SaveScreenPos()
    End Sub

    '========================================================================
    '開始
    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ver As FileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly.Location)
        Me.Text = Me.Text + "  " + ver.FileVersion

        ' ChkWindowPos must follow LoadScreenPos so that a saved position on a monitor no longer
        ' attached is corrected before the form appears.
        UpdateTitleBar()

        LoadPict()

        LoadScreenPos()

        ChkWindowPos()


        OpenDB()

    End Sub

    '起動位置チェック
    Private Sub ChkWindowPos()
        ' The form counts as visible if its top-left corner lies inside any screen's bounds, edges
        ' included. For example, X=3000 with a single 1920-wide screen at 0 matches nothing and is
        ' moved to 0,0.
        For idx As Integer = 0 To System.Windows.Forms.Screen.AllScreens.Count - 1
            Dim ofsX = System.Windows.Forms.Screen.AllScreens(idx).Bounds.X
            Dim ofsY = System.Windows.Forms.Screen.AllScreens(idx).Bounds.Y
            Dim screenWidth = System.Windows.Forms.Screen.AllScreens(idx).Bounds.Width
            Dim screenHeight = System.Windows.Forms.Screen.AllScreens(idx).Bounds.Height

            If (ofsX <= Me.Location.X And Me.Location.X <= ofsX + screenWidth And
            ofsY <= Me.Location.Y And Me.Location.Y <= ofsY + screenHeight) Then
                Exit Sub
            End If
        Next

        ' モニタにない場合
        Me.Location = New System.Drawing.Point(0, 0)
        ' Also leaves a restored maximised state, so the window comes back at its saved size.
        Me.WindowState = FormWindowState.Normal
    End Sub


    '位置保存
    Private Sub SaveScreenPos()
        ' A maximised window's own corner sits off the screen's edge, so its normal place and size
        ' are saved.
        Dim normalBounds As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
        My.Settings.FormHight = normalBounds.Height
        My.Settings.FormWidth = normalBounds.Width
        My.Settings.FormPosX = normalBounds.X
        My.Settings.FormPosY = normalBounds.Y
        If Me.WindowState = FormWindowState.Maximized Then
            My.Settings.MaxScreen = True
        Else
            My.Settings.MaxScreen = False
        End If
        My.Settings.Save()
    End Sub

    '起動位置復帰
    Private Sub LoadScreenPos()
        ' Size and location are applied first, then the window state, so a maximised form is laid
        ' over its saved normal bounds.
        Me.Size = New Size(My.Settings.FormWidth, My.Settings.FormHight)
        Me.Location = New Point(My.Settings.FormPosX, My.Settings.FormPosY)
        If My.Settings.MaxScreen Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub

    Private Sub FormMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Below 1249 pixels of width the team column is hidden.
        If Me.Width < 1249 Then
            LabelTeam.Visible = False
        Else
            LabelTeam.Visible = True
        End If
        If PictureBoxBar.Visible Then
            ' The bar keeps a 160 px height at 1366 px width and scales with width; at 1920 wide,
            ' 160*1920/1366 ≈ 224.9 rounds to 225.
            PictureBoxBar.Height = CInt(160 * (Me.Width / 1366))
        Else
            PictureBoxBar.Height = 0
        End If
        PictureBoxBar.Top = Me.Height - PictureBoxBar.Height - 38

        ' 表示行数の変更
        DispRowCount = CInt(Fix((PictureBoxBar.Top - PanelL01.Top) / PanelL01.Height))
        If DispRowCount > 20 Then DispRowCount = 20
    End Sub


    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        BoardAllClear()
    End Sub

    Private Sub LabelClassName_Click(sender As Object, e As EventArgs) Handles LabelClassName.Click
        If DispMode = "all" Then
            DispMode = "class"
        Else
            DispMode = "all"
        End If
        ' Refreshes at once instead of waiting for the next timer tick.
        TimerUpdateDo()
    End Sub

    ''' <summary>
    ''' Clicking the clock toggles whether only today's data is used.
    ''' </summary>
    Private Sub TodayDataOnlyChange(sender As Object, e As EventArgs) Handles LabelTime.Click
        If TodayDataOnly Then
            TodayDataOnly = False
        Else
            TodayDataOnly = True
        End If
        TimerUpdateDo()
    End Sub

    Private Sub LabelBestC3Lap_Click(sender As Object, e As EventArgs) Handles LabelBestC3Lap.Click
        ' The fourth column's sort key follows what that column currently shows; an AddInfo
        ' outside 0 to 2 leaves SortOrder unchanged.
        Select Case My.Settings.AddInfo
            Case 0
                SortOrder = "ave_lap"
            Case 1
                SortOrder = "cont3"
            Case 2
                SortOrder = "speed"
        End Select
        TimerUpdateDo()
        UpdateTitleBar()
    End Sub

    Private Sub LabelName_Click(sender As Object, e As EventArgs) Handles LabelName.Click
        SortOrder = "name"
        UpdateTitleBar()
        TimerUpdateDo()
    End Sub

    Private Sub LabelBestLap_Click(sender As Object, e As EventArgs) Handles LabelBestLap.Click
        SortOrder = "best_lap"
        UpdateTitleBar()
        TimerUpdateDo()
    End Sub

    '------------------------------------------------------------------------------------------------------
    'メニュー
    '------------------------------------------------------------------------------------------------------
    Private Sub ConfigToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigToolStripMenuItem.Click
        DialogConfig.ShowDialog()
        ' The dialog may change the track name, speed unit or AddInfo, so the captions are
        ' rebuilt, while SortOrder is kept.
        UpdateTitleBar()
    End Sub

    Private Sub UpdateTitleBar()
        GroupBoxTitle.Text = My.Settings.TrackName

        ' Stays empty when the SpeedUnit setting is neither 0 nor 1.
        Dim SpeedUnit As String = ""
        Dim IdxSpeedUnit As Integer = My.Settings.SpeedUnit

        Select Case IdxSpeedUnit
            Case 0
                SpeedUnit = "km/h"
            Case 1
                SpeedUnit = "MPH"
        End Select

        ' An asterisk marks the caption of the column currently used for sorting.
        If SortOrder = "best_lap" Then
            LabelPos.Text = "Pos"
            LabelName.Text = "Name"
            LabelBestLap.Text = "Best Lap*"
            Select Case My.Settings.AddInfo
                Case 0
                    LabelBestC3Lap.Text = "Ave Lap"
                Case 1
                    LabelBestC3Lap.Text = "Cont 3 Best"
                Case 2
                    LabelBestC3Lap.Text = SpeedUnit
            End Select
        ElseIf SortOrder = "ave_lap" Or SortOrder = "cont3" Or SortOrder = "speed" Then
            LabelPos.Text = "Pos"
            LabelName.Text = "Name"
            LabelBestLap.Text = "Best Lap"
            Select Case My.Settings.AddInfo
                Case 0
                    LabelBestC3Lap.Text = "Ave Lap*"
                Case 1
                    LabelBestC3Lap.Text = "Cont 3 Best*"
                Case 2
                    LabelBestC3Lap.Text = SpeedUnit + "*"
            End Select
        ElseIf SortOrder = "name" Then
            ' The position caption is blanked while sorting by name.
            LabelPos.Text = ""
            LabelName.Text = "Name*"
            LabelBestLap.Text = "Best Lap"
            Select Case My.Settings.AddInfo
                Case 0
                    LabelBestC3Lap.Text = "Ave Lap"
                Case 1
                    LabelBestC3Lap.Text = "Cont 3 Best"
                Case 2
                    LabelBestC3Lap.Text = SpeedUnit
            End Select
        End If
    End Sub


    '----------------------------------------------------------------
    '------ Log出力用   Exception時に LogFileに書き込み
    '----------------------------------------------------------------
    Public Sub PostExceptionLog(ByVal pFunctionName As String, ByVal pErrorMsg As String)
        ' Appends a timestamped line in UTF-8 to ExceptionTB.log, a relative path resolved against
        ' the current directory.
        My.Computer.FileSystem.WriteAllText(
            "ExceptionTB.log",
            Now.ToString + " " + pFunctionName + " " + pErrorMsg + vbCrLf,
            True,
            System.Text.Encoding.UTF8
            )
    End Sub

End Class
