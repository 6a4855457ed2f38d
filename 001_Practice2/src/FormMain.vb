''' <summary>
''' Main window of the practice timing: starts the decoder and the databases, checks the licence,
''' and shows passings, marquee messages, the decoder state and today's results.
''' </summary>
Public Class FormMain

    ''' <summary>
    ''' Shared, because worker threads and other forms reach them through the class.
    ''' </summary>
    Public Shared mDecoder As CDecoder_Base
    ''' <summary>
    ''' Runs the practice timing window. On load it creates the decoder for the configured type,
    ''' opens the databases and checks the licence, asking once for a pass code if any check fails.
    ''' It then starts the logger, connects and starts the decoder, and binds three tables to the
    ''' grids. A UI timer drains the decoder's passing and marquee queues and refills the tables
    ''' whenever the decoder sets DirtyFlg. The grids form a chain: a transponder click sets
    ''' mSelectedTP and resets mSelectedSession, a session click sets mSelectedSession, and
    ''' RefreshLists reloads all three from those two fields. Closing stops the timer, then the
    ''' race, the connection and the databases.
    ''' </summary>
    Public Shared mMain As CMain

    Private mLicense As CLicense
    Private mLogger As CLogger

    ''' <summary>
    ''' Kept for the form's life and refilled by RefreshLists through mMain, so the grids bound to
    ''' them are never rebound.
    ''' </summary>
    Private MainTable As New DataTable
    Private SessionTable As New DataTable
    Private LapTable As New DataTable
    ''' <summary>
    ''' "" and 0 mean nothing has been chosen yet. They are passed to FillSessions and FillLaps as
    ''' they stand.
    ''' </summary>
    Private mSelectedTP As String = ""
    Private mSelectedSession As Integer = 0

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs before the decoder, databases or port are touched.
        WaitForPrevProcessIfRestarted()

        mDecoder = CreateDecoder(My.Settings.decoderType, CDecoder_Base.AppModeType.amPractice)
        mMain = New CMain
        mDecoder.DBOpen()
        mDecoder.mNoise.CheckDB()

        mLicense = New CLicense(CLicense.AppCodeType.Practice)
        ' AndAlso stops at the first failing check. Any failure gives exactly one chance to
        ' register a pass code.
        If Not (mLicense.ChkPCDate() AndAlso mLicense.ChkSID() AndAlso mLicense.ChkExpireDate()) Then
            If Not RegisterPassCode() Then
                Me.Close()
                ' Needed after Close, because Load would otherwise go on to start the logger and
                ' connect the decoder on a form that is closing.
                Exit Sub
            End If
        End If
        ' Reached only once the licence has passed or a pass code was accepted.
        mLicense.SetLastUse()
        LabelLicense.Text = mLicense.LicenseText

        mLogger = New CLogger(mLicense, mDecoder.mDB_UI_ReadOnly, CLogger.AppCodeType.Practice, mDecoder.TypeSuffix)
        mLogger.PostPGStatus("Start", "")

        ' The Boolean result is ignored; the timer shows the connection state from
        ' DecoderConnected instead.
        mDecoder.SerialConnect(My.Settings.comPortName)
        mDecoder.RaceStart()

        ' Filled before they are bound, so the grids take their columns from the tables.
        RefreshLists()
        DataGridViewMain.DataSource = MainTable
        DataGridViewSessions.DataSource = SessionTable
        DataGridViewLaps.DataSource = LapTable
        TimerDisplay.Start()
    End Sub

    Private Sub FormMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The timer stops first so no tick reads the queues of a decoder that is being shut down.
        ' After that the race stops, then the connection, then the databases.
        TimerDisplay.Stop()
        mDecoder.RaceStop()
        mDecoder.SerialClose()
        mDecoder.DBClose()
    End Sub

    ''' <summary>
    ''' Asks for a pass code and sends it to the licence service. True only when it is accepted.
    ''' </summary>
    Private Function RegisterPassCode() As Boolean
        Dim passCode As String = InputBox("Pass code", "License")
        ' An empty answer, which is also what Cancel gives, returns False without contacting the
        ' licence service.
        If passCode = "" Then
            Return False
        End If
        Dim result As Integer = mLicense.LicecseRegistPost(passCode)
        ' 0 is the only accepted result. Any other value is shown to the user in the warning.
        If result = 0 Then
            LabelLicense.Text = mLicense.LicenseText
            MessageBox.Show(mLicense.LicenseText, "License", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
        MessageBox.Show("The pass code was not accepted (" & result.ToString & ")", "License", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
    End Function

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' The queue is emptied on every tick. Each line goes in at index 0, so if passings A then
        ' B arrive in one tick, B ends up above A and the newest is always on top.
        While mDecoder.PassListQ.Count > 0
            Dim pd As PassingDataForDisplay = mDecoder.PassListQ.Dequeue()
            ListBoxPass.Items.Insert(0, pd.tpn & "  " & pd.driverName & "  " & pd.className & "  " & pd.lapTime.ToString("0.000"))
        End While
        ' Only the last message dequeued in a tick stays on the label; earlier ones in the same
        ' tick are overwritten.
        While mDecoder.MarqueeQ.Count > 0
            Dim md As MarqueeData = mDecoder.MarqueeQ.Dequeue()
            LabelMarquee.ForeColor = md.color
            LabelMarquee.Text = md.messageStr
        End While
        LabelDecoder.Text = If(mDecoder.DecoderConnected, "Decoder: connected", "Decoder: not connected") & "  " & mDecoder.NoiseStatStr
        If mDecoder.DirtyFlg Then
            ' The flag is cleared before the refresh, so a change flagged while the refresh runs
            ' causes one more refresh on the next tick.
            mDecoder.DirtyFlg = False
            RefreshLists()
        End If
    End Sub

    ''' <summary>
    ''' Today's list per transponder, the chosen driver's sessions and the chosen session's laps.
    ''' </summary>
    Public Sub RefreshLists()
        ' Today's local date as text limits the main list and the sessions.
        Dim since As String = Today.ToString("yyyy-MM-dd")
        mMain.FillMainList(MainTable, 0, "", since, My.Settings.secretMode)
        mMain.FillSessions(SessionTable, mSelectedTP, since)
        mMain.FillLaps(LapTable, mSelectedSession)
    End Sub

    Private Sub DataGridViewMain_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewMain.CellClick
        ' A click on the header row gives RowIndex -1 and is ignored.
        If e.RowIndex < 0 Then Exit Sub
        mSelectedTP = MainTable.Rows(e.RowIndex)("TPNum").ToString
        ' The session is reset so the laps of the previous transponder's session are not shown
        ' under a new driver.
        mSelectedSession = 0
        RefreshLists()
    End Sub

    ''' <summary>
    ''' Names the chosen transponder's driver, registered or only seen on the track; the secret
    ''' flag stays with the driver list's admin mode.
    ''' </summary>
    Private Sub DataGridViewMain_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewMain.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Using f As New FormTP
            f.SetTPNum(MainTable.Rows(e.RowIndex)("TPNum").ToString)
            ' The lists are refreshed only when the dialog saved.
            If f.ShowDialog() = DialogResult.OK Then RefreshLists()
        End Using
    End Sub

    Private Sub DataGridViewSessions_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewSessions.CellClick
        If e.RowIndex < 0 Then Exit Sub
        ' The session grid's session_id column picks the laps shown by FillLaps.
        mSelectedSession = CInt(SessionTable.Rows(e.RowIndex)("session_id"))
        RefreshLists()
    End Sub

    Private Sub DataGridViewLaps_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewLaps.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Using f As New FormLap
            ' The session and lap are passed as text, and the lists are refreshed whatever the
            ' dialog returns.
            f.SetLap(mSelectedSession.ToString, LapTable.Rows(e.RowIndex)("Lap").ToString)
            f.ShowDialog()
        End Using
        RefreshLists()
    End Sub

    Private Sub DriverListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DriverListToolStripMenuItem.Click
        ' Filled before it is shown, so the default instance does not display stale rows from an
        ' earlier opening.
        FormDriverList.UpdateList()
        FormDriverList.ShowDialog()
        RefreshLists()
    End Sub

    Private Sub ImportDriverListToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportDriverListToolStripMenuItem.Click
        Using dialog As New OpenFileDialog
            If dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            If New TPInfo().Import(dialog.FileName) Then
                MessageBox.Show("Imported", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Import failed", "info", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Using
        RefreshLists()
    End Sub

    Private Sub LapMailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LapMailToolStripMenuItem.Click
        ' Nothing happens until a session has been picked.
        If mSelectedSession = 0 Then Exit Sub
        If Not My.Settings.lapMail Then
            MessageBox.Show("Lap mail is off in the settings (lapMail)", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf mDecoder.LapMailNow(mSelectedSession) Then
            MessageBox.Show("Lap mail sent", "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Lap mail not sent", "info", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub BackupLapDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackupLapDataToolStripMenuItem.Click
        mDecoder.DBBackupLapData()
    End Sub

    Private Sub DeleteAllLapDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteAllLapDataToolStripMenuItem.Click
        If MessageBox.Show("Delete all lap data?", "info", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            mDecoder.DBDeleteAllLapData()
            RefreshLists()
        End If
    End Sub

    Private Sub DeleteOldLapDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteOldLapDataToolStripMenuItem.Click
        Dim months As String = InputBox("Delete lap data older than how many months?", "Lap data", "6")
        ' Cancel ("") or text fails IsNumeric and deletes nothing. A decimal such as 2.5 is
        ' rounded by CInt to 2.
        If IsNumeric(months) Then
            mDecoder.DeleteLapDataEarlier(CInt(months))
            RefreshLists()
        End If
    End Sub

    Private Sub BackupNoiseDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackupNoiseDataToolStripMenuItem.Click
        mDecoder.DBBackupNoiseData()
    End Sub

    Private Sub DeleteNoiseDataToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteNoiseDataToolStripMenuItem.Click
        If MessageBox.Show("Delete all noise data?", "info", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            mDecoder.DBDeleteAllNoiseData()
        End If
    End Sub

    Private Sub PassCodeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PassCodeToolStripMenuItem.Click
        RegisterPassCode()
    End Sub

    Private Sub RestartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestartToolStripMenuItem.Click
        ' The new instance is started before this one closes, and FormClosing then releases the
        ' decoder and databases.
        StartNewInstance()
        Me.Close()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

End Class
