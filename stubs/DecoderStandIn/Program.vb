' Stand-in for the decoder device. It speaks the record protocol that Practice2's decoder classes
' read, on a serial device file (one end of a socat pseudo-terminal pair) or on a TCP listener at
' 127.0.0.1:
'   DecoderStandIn serial <device> [ictag]    DecoderStandIn tcp <port>
' Mylaps records are Chr(1) followed by tab-separated fields and CRLF: "@" passing, "#" status
' (every 3 seconds) and "$" replies to the requests it reads (RC2 handshake, GETTIME). It keeps its
' own clock in milliseconds since midnight. Each line on standard input is a passing,
' "transponder [hits] [strength]", or "noise N" to set the noise value of the status records;
' "fail" makes it answer the next requests with "*" and says "failing" on standard output. In
' ictag mode each input line is a tag serial number sent as it is.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Private Const DecoderId As String = "30"
    Private Port As Stream
    Private ReadOnly WriteLock As New Object
    Private Seq As Integer = 0
    Private Noise As Integer = 20
    Private Failing As Boolean = False
    Private ClockBase As Long = CLng(Now.TimeOfDay.TotalMilliseconds)
    Private ReadOnly Clock As Stopwatch = Stopwatch.StartNew()

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: DecoderStandIn serial <device> [ictag] | tcp <port>")
            Return 2
        End If
        Dim icTag As Boolean = args.Length > 2 AndAlso args(2) = "ictag"
        If args(0) = "tcp" Then
            Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
            listener.Start()
            Console.Out.WriteLine("listening on 127.0.0.1:" & args(1))
            Console.Out.Flush()
            Port = listener.AcceptTcpClient().GetStream()
        Else
            Port = New FileStream(args(1), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        End If

        If Not icTag Then
            Dim reader As New Thread(AddressOf ReadRequests) With {.IsBackground = True}
            reader.Start()
            Dim status As New Thread(AddressOf SendStatus) With {.IsBackground = True}
            status.Start()
        End If

        Dim line As String = Console.In.ReadLine()
        While line IsNot Nothing
            Dim f As String() = line.Trim().Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 0 Then
            ElseIf icTag Then
                Send(f(0))
            ElseIf f(0) = "noise" AndAlso f.Length > 1 Then
                Noise = CInt(f(1))
            ElseIf f(0) = "fail" Then
                Failing = True
                Console.Out.WriteLine("failing")
                Console.Out.Flush()
            Else
                Dim hits As String = If(f.Length > 1, f(1), "10")
                Dim strength As String = If(f.Length > 2, f(2), "100")
                Send(Record("@", f(0), NowSeconds(), hits, strength))
            End If
            line = Console.In.ReadLine()
        End While
        Return 0
    End Function

    Private Function NowMsec() As Long
        Return (ClockBase + Clock.ElapsedMilliseconds) Mod 86400000
    End Function

    Private Function NowSeconds() As String
        Return (NowMsec() / 1000).ToString("0.000", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Record(pType As String, ParamArray pFields As String()) As String
        Seq += 1
        Return Chr(1) & pType & vbTab & DecoderId & vbTab & Seq.ToString & vbTab & String.Join(vbTab, pFields)
    End Function

    Private Sub Send(pLine As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(pLine & vbCrLf)
        SyncLock WriteLock
            Port.Write(bytes, 0, bytes.Length)
            Port.Flush()
        End SyncLock
    End Sub

    Private Sub SendStatus()
        While True
            Thread.Sleep(3000)
            Send(Record("#", Noise.ToString))
        End While
    End Sub

    ''' <summary>
    ''' Answers each request line: "?00" (decoder id), "?;id;0;type;..." or "?\tid\t0\ttype\t...".
    ''' Type 9 sets the clock to the given second of the day; type 10 asks for the time.
    ''' </summary>
    Private Sub ReadRequests()
        Dim buffer As New StringBuilder
        Dim b As Integer = Port.ReadByte()
        While b >= 0
            If b = 10 Then
                Dim request As String = buffer.ToString().Trim(Chr(1), vbCr, " "c)
                buffer.Clear()
                If request.StartsWith("?") Then Answer(request)
            Else
                buffer.Append(ChrW(b))
            End If
            b = Port.ReadByte()
        End While
    End Sub

    Private Sub Answer(pRequest As String)
        If Failing Then
            Send(Chr(1) & "*" & vbTab & DecoderId)
            Exit Sub
        End If
        Dim f As String() = pRequest.Split(";"c, vbTab)
        Dim type As String = If(f.Length > 3, f(3), "00")
        If type = "9" AndAlso f.Length > 4 Then
            ClockBase = CLng(f(4)) * 1000 - Clock.ElapsedMilliseconds
        End If
        If type = "10" Then
            Send(Record("$", type, NowSeconds()))
        Else
            Send(Record("$", type, "0"))
        End If
    End Sub
End Module
