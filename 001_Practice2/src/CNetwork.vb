Public Class CNetwork
    Public Shared ServerName As String = My.Settings.serverName
    ''' <summary>
    ''' True only if a HEAD request to ServerName gets a response. Any exception from GetResponse,
    ''' including HTTP error statuses, gives False.
    ''' </summary>
    Public Shared Function IsInternetConnected() As Boolean

        If Not System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable Then
            'ネットワークが無効にされている場合
            Return False
        End If
        Dim webResponse As System.Net.HttpWebResponse = Nothing
        Try
            Dim webRequest As System.Net.HttpWebRequest = _
                 CType(System.Net.HttpWebRequest.Create(ServerName), System.Net.HttpWebRequest)

            webRequest.Method = "HEAD"
            'サーバーからの応答を受信する
            webResponse = CType(webRequest.GetResponse(), System.Net.HttpWebResponse)

            Return True
        Catch ex As System.Net.WebException
            ' An HTTP error status comes with a response of its own, closed here.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            Return False
        Catch
            Return False
        Finally
            ' Closing the response releases its connection on the success path.
            If webResponse IsNot Nothing Then
                webResponse.Close()
            End If
        End Try

    End Function
End Class
