''' <summary>
''' Sends lap mails for sessions, from a queue or at once. SetMailQ queues session IDs. Once
''' MailTimerStart has run, each 100 ms tick stops the timer and starts the background worker, which
''' dequeues and sends only the entries present when it begins. The completion handler logs any
''' error and restarts the timer for the next batch. SendMail reads the recipient, lap header and
''' body from the read-only database and posts them as a URL-encoded form to the server's
''' lap_mail.php. It returns True only when the reply is exactly "OK". LapMailNow sends at once when
''' the lapMail setting is on and otherwise reports True.
''' </summary>
Public Class CMailSender

    ' Session IDs are queued on the decoder's threads and taken on the worker's, so the queue is a
    ' thread-safe one.
    Private MailQ As New Concurrent.ConcurrentQueue(Of Integer)
    Private SendTimer As New Timer
    Private BWSendMail As New System.ComponentModel.BackgroundWorker


    Sub New()
        AddHandler SendTimer.Tick, AddressOf Me.SendTimer_Tick
        SendTimer.Interval = 100
        AddHandler BWSendMail.DoWork, AddressOf BWSendMail_DoWork
        AddHandler BWSendMail.RunWorkerCompleted, AddressOf BWSendMail_RunWorkerCompleted

    End Sub

    Private Sub SendTimer_Tick(sender As System.Object, e As EventArgs)

        Try
            SendTimer.Stop()
            BWSendMail.RunWorkerAsync(0)
        Catch ex As Exception
            My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString() & " " & "CLapData_SendTimer_Timer_Tick " & vbCrLf, True, System.Text.Encoding.ASCII)
        End Try
    End Sub

    Private Sub BWSendMail_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim bw As System.ComponentModel.BackgroundWorker =
            CType(sender, System.ComponentModel.BackgroundWorker)
        'バックグラウンドで実行する長い処理
        Dim arg As Integer = Fix(e.Argument)
        Dim result As Integer = SendQueuedMails(bw, arg)
        e.Result = result
        If bw.CancellationPending Then
            e.Cancel = True
        End If

    End Sub

    Private Sub BWSendMail_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        If e.Cancelled Then
        ElseIf e.Error IsNot Nothing Then
            My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString() & " BWSendMail " & e.Error.Message & vbCrLf, True, System.Text.Encoding.UTF8)
        End If
        SendTimer.Start()
    End Sub

    Private Function SendQueuedMails(bw As System.ComponentModel.BackgroundWorker, sleepPeriod As Integer) As Integer
        Dim result As Integer = 0

        While True
            If bw.CancellationPending Then
                Exit While
            End If
            Dim Count As Integer = MailQ.Count
            For i As Integer = 0 To Count - 1
                Dim sessionId As Integer
                If MailQ.TryDequeue(sessionId) Then SendMail(sessionId)
            Next
            result = Count
            Exit While
        End While

        Return result


    End Function
    Public Sub MailTimerStart()
        SendTimer.Start()

    End Sub
    Public Sub MailTimerStop()
        SendTimer.Stop()

    End Sub

    Public Sub SetMailQ(pSessionID As Integer)
        MailQ.Enqueue(pSessionID)
    End Sub
    Public Function LapMailNow(pSessionId As Integer) As Boolean
        If My.Settings.lapMail = True Then
            Return SendMail(pSessionId)
        Else
            Return True
        End If

    End Function

    Private Function SendMail(ByVal pSessionID As Integer) As Boolean

        If Not System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable Then
            Return False
        End If

        '使用するURI
        Dim URI As String = CNetwork.ServerName & "/practice/lap_mail.php"

        'URLエンコーディングを指定 UTF-8にする 
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")

        'LapTimeの送り先アドレスを取得する
        Dim sendFrom As String = My.Settings.mailAddress
        FormMain.mDecoder.mDB_UI_ReadOnly.OpenDBReadOnly()
        Dim sendTo As String = FormMain.mDecoder.mDB_UI_ReadOnly.GetMailTo(pSessionID)
        FormMain.mDecoder.mDB_UI_ReadOnly.CloseDBReadOnly()
        'POSTデータ(クエリ文字列)を指定
        '「名前=値」の形式で指定し、複数ある場合は「&」で連結する

        Dim key As String = "YOUR_MAIL_API_KEY"

        Dim subject As String = "Lap Time Mail Service - " & My.Settings.trackName & " -"

        Dim Header As String
        Dim Text As String
        Dim cult As String = System.Globalization.CultureInfo.CurrentCulture.Name
        If sendTo = "" Then
            Return False
        End If
        FormMain.mDecoder.mDB_UI_ReadOnly.OpenDBReadOnly()
        Header = FormMain.mDecoder.mDB_UI_ReadOnly.GetLapHeader(pSessionID)
        Text = FormMain.mDecoder.mDB_UI_ReadOnly.GetLapBody(pSessionID)
        FormMain.mDecoder.mDB_UI_ReadOnly.CloseDBReadOnly()
        ' Each value is URL encoded, so that an ampersand, equals, plus or percent sign stays in its
        ' field. The mail text is the header directly followed by the body.
        Dim postData As String = "to=" & System.Net.WebUtility.UrlEncode(sendTo) & "&from=" & System.Net.WebUtility.UrlEncode(sendFrom) & "&key=" & System.Net.WebUtility.UrlEncode(key) & "&mail_subject=" & System.Net.WebUtility.UrlEncode(subject) & "&cult=" & System.Net.WebUtility.UrlEncode(cult) & "&mail_text=" & System.Net.WebUtility.UrlEncode(Header & Text)

        'WebClientオブジェクトを作成する
        Dim hWC = New System.Net.WebClient()

        'エンコードを指定する
        hWC.Encoding = enc
        'HTMLフォームとしてContent-Typeを指定する
        hWC.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
        Dim Res As String = ""
        Try
            Res = hWC.UploadString(URI, postData)
        Catch ex As Exception
            My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString() & " SendMail " & pSessionID & vbCrLf, True, System.Text.Encoding.ASCII)
            hWC.Dispose()
            Return False

        End Try
        hWC.Dispose()

        If Res = "OK" Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
