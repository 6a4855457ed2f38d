' Stand-in for the web services that Practice2 posts to, on HttpListener at 127.0.0.1:
'   WebStandIn <port> <folder>
' The licence service always refuses (reply "1"). The status log and the lap data service append
' each form they receive, a line each, to status.log and lapd.log in the folder. The mail service
' writes each mail (to, from, subject, text) into the folder's outbox and answers "OK". A HEAD
' request, the program's connectivity check, gets an empty answer.
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: WebStandIn <port> <folder>")
            Return 2
        End If
        Dim folder As String = args(1)
        Directory.CreateDirectory(Path.Combine(folder, "outbox"))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.Out.WriteLine("listening on http://127.0.0.1:" & args(0) & "/")
        Console.Out.Flush()
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Dim body As String
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using
            Dim reply As String = Handle(folder, context.Request.HttpMethod, context.Request.Url.AbsolutePath, body)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply)
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End While
    End Function

    Private Function Handle(pFolder As String, pMethod As String, pPath As String, pBody As String) As String
        If pMethod = "HEAD" Then Return ""
        Select Case True
            Case pPath.StartsWith("/service/")
                Return "1"
            Case pPath.EndsWith("/pg_status.php")
                File.AppendAllText(Path.Combine(pFolder, "status.log"), pPath & " " & pBody & vbLf)
                Return "OK"
            Case pPath.StartsWith("/lapD/")
                File.AppendAllText(Path.Combine(pFolder, "lapd.log"), pPath & " " & pBody & vbLf)
                Return "OK"
            Case pPath.EndsWith("/lap_mail.php")
                Dim form As Dictionary(Of String, String) = ParseForm(pBody)
                Dim count As Integer = Directory.GetFiles(Path.Combine(pFolder, "outbox")).Length + 1
                File.WriteAllText(Path.Combine(pFolder, "outbox", count.ToString("0000") & ".txt"),
                    "To: " & Field(form, "to") & vbLf & "From: " & Field(form, "from") & vbLf &
                    "Subject: " & Field(form, "mail_subject") & vbLf & vbLf & Field(form, "mail_text"))
                Return "OK"
        End Select
        Return "NG"
    End Function

    ''' <summary>
    ''' The fields of a URL-encoded form.
    ''' </summary>
    Private Function ParseForm(pBody As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each pair As String In pBody.Split("&"c)
            Dim eq As Integer = pair.IndexOf("="c)
            If eq > 0 Then form(WebUtility.UrlDecode(pair.Substring(0, eq))) = WebUtility.UrlDecode(pair.Substring(eq + 1))
        Next
        Return form
    End Function

    Private Function Field(pForm As Dictionary(Of String, String), pKey As String) As String
        Dim value As String = Nothing
        If pForm.TryGetValue(pKey, value) Then Return value
        Return ""
    End Function
End Module
