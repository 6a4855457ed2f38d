' Sends lap records to a remote server as form POSTs without blocking the caller. PutLapDataD
' reports a single lap, and PutLapDataH reports a session summary with laps and best lap; both go
' through Post. Post skips sending when no network interface is up or while a suspension window
' shared by all instances is active. It then starts an asynchronous upload, and the completion
' handler disposes the client and updates a failure counter under one lock. Three consecutive
' failures suspend posting for five minutes and log once. The next success resets the counter, and
' the account's domain SID is read once in the constructor and sent with every record.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Security.Principal
Imports System.Text

Public Class CLapDaemon

    Private ServerName As String
    Private mSID As String

    ''' <summary>
    ''' Number of consecutive failed uploads that triggers a suspension.
    ''' </summary>
    Private Const FailLimit As Integer = 3
    Private Const SuspendMinutes As Integer = 5
    ''' <summary>
    ''' FailCount and SuspendUntil are shared across all instances and are only touched while
    ''' SyncObj is held.
    ''' </summary>
    Private Shared FailCount As Integer = 0
    Private Shared SuspendUntil As DateTime = DateTime.MinValue
    Private Shared ReadOnly SyncObj As New Object()

    Public Sub PutLapDataD(pSessionID As Integer, pTPNum As String, pPassTime As Int64, pSessionTime As Int64, pLap As Integer, pLapTime As Integer, pErrFlg As Integer)
        Dim key As String = "YOUR_SERVICE_KEY"
        Dim postData As String = "key=" & key & "&sId=" & mSID & "&sessionId=" & pSessionID.ToString & "&tpNum=" & pTPNum & "&passTime=" & pPassTime.ToString & "&sessionTime=" & pSessionTime.ToString & "&lap=" & pLap.ToString & "&lapTime=" & pLapTime.ToString & "&errorFlg=" & pErrFlg.ToString
        Post(ServerName & "/lapD/reciveD.php", postData, "PutLapDataD")
    End Sub

    Public Sub PutLapDataH(pSessionID As Integer, pTPNum As String, pSessionStartTime As Int64, pSessionTime As Int64, pLaps As Integer, pBestLap As Integer, pBestLapAt As Integer)
        Dim key As String = "YOUR_SERVICE_KEY"
        Dim postData As String = "key=" & key & "&sId=" & mSID & "&sessionId=" & pSessionID.ToString & "&tpNum=" & pTPNum & "&sessionStartTime=" & pSessionStartTime.ToString & "&sessionTime=" & pSessionTime.ToString & "&laps=" & pLaps.ToString & "&bestLap=" & pBestLap.ToString & "&bestLapAt=" & pBestLapAt.ToString
        Post(ServerName & "/lapD/reciveH.php", postData, "PutLapDataH")
    End Sub

    Private Sub Post(pUrl As String, pPostData As String, pTag As String)
        If IsInternetConnected() = False Then Exit Sub

        SyncLock SyncObj
            ' The suspension is checked only before starting a send, so uploads already in flight
            ' still complete and report.
            If Now < SuspendUntil Then Exit Sub
        End SyncLock

        Dim client As New WebClient()
        client.Encoding = Encoding.GetEncoding("utf-8")
        client.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
        ' The handler disposes the client when the upload finishes, which is why Post does not
        ' dispose it on the normal path.
        AddHandler client.UploadStringCompleted, AddressOf OnUploadCompleted
        Try
            ' pTag travels as the user state so the completion handler can name the failing call
            ' in its log.
            client.UploadStringAsync(New Uri(pUrl), "POST", pPostData, pTag)
        Catch ex As Exception
            ' The upload never started, so no completion event will arrive to dispose the client.
            client.Dispose()
            PostLog(pTag & " 送信開始失敗: " & ex.Message)
        End Try
    End Sub

    Private Sub OnUploadCompleted(sender As Object, e As UploadStringCompletedEventArgs)
        Dim wc As WebClient = TryCast(sender, WebClient)
        If wc IsNot Nothing Then wc.Dispose()

        SyncLock SyncObj
            If e.Error Is Nothing Then
                ' A recovery is logged only if the failures had reached the limit. Below the
                ' limit, a success just resets the count silently.
                If FailCount >= FailLimit Then
                    PostLog("送信復旧")
                End If
                FailCount = 0
                Exit Sub
            End If

            FailCount = FailCount + 1
            ' Example: failures 1 and 2 only count. Failure 3 sets SuspendUntil to now plus 5
            ' minutes and logs. A 4th failure from an upload already in flight pushes the window
            ' forward again without a second log, because FailCount is then above FailLimit.
            If FailCount >= FailLimit Then
                SuspendUntil = Now.AddMinutes(SuspendMinutes)
                If FailCount = FailLimit Then
                    Dim tag As String = ""
                    If e.UserState IsNot Nothing Then tag = e.UserState.ToString()
                    PostLog(tag & " 連続" & FailLimit.ToString() & "回失敗のため" & SuspendMinutes.ToString() & "分間送信停止: " & e.Error.Message)
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Appends to Exception-LapD.log in the working directory. Write errors are swallowed so
    ''' logging cannot throw from the completion handler.
    ''' </summary>
    Private Sub PostLog(pMsg As String)
        Try
            My.Computer.FileSystem.WriteAllText("Exception-LapD.log", Now.ToString() & " " & pMsg & vbCrLf, True, Encoding.UTF8)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only reports whether some network interface is up; it does not test whether the server is
    ''' reachable.
    ''' </summary>
    Private Function IsInternetConnected() As Boolean
        If NetworkInterface.GetIsNetworkAvailable = False Then
            Return False
        End If
        Return True
    End Function

    'ユーザーID取得'
    Private Function GetSID() As String
        Using wi As WindowsIdentity = WindowsIdentity.GetCurrent()
            Return wi.User.AccountDomainSid.Value
        End Using
    End Function

    Public Sub New()
        ServerName = My.Settings.lapDServerName
        mSID = GetSID()
    End Sub

End Class
