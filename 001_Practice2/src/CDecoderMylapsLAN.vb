Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' The Mylaps decoder on the LAN: the same records as the serial decoder, over a TCP connection
''' to My.Settings decoderIPAddress and decoderPort.
''' </summary>
Public Class CDecoderMylapsLAN
    Inherits CDecoderMylaps

    ''' <summary>
    ''' Connects to the decoder over TCP and hands each line it sends to ParseRecord on a background
    ''' thread, while SendGetTimeCmd writes queries to the same stream. SerialConnect closes any
    ''' earlier client, connects to the configured address and port, starts the reader thread and
    ''' then StartProcessing. SerialClose runs the base close before dropping the client. TcpDecoder
    ''' is shared by connect, close and SendGetTimeCmd, and _connectedIPAddress is set on connect
    ''' and cleared both by SerialClose and by the reader thread when its stream ends.
    ''' </summary>
    Private TcpDecoder As TcpClient
    Private TcpReader As StreamReader
    Private threadTcpReceive As Thread
    Private _connectedIPAddress As String = ""

    Public Overrides ReadOnly Property DecoderTypeCode As DecoderType
        Get
            Return DecoderType.MylapsLAN
        End Get
    End Property

    Protected Overrides ReadOnly Property RawDataFilePrefix As String
        Get
            Return "mylapslan-raw-data"
        End Get
    End Property

    ''' <summary>
    ''' The decoder's address while connected, "" otherwise.
    ''' </summary>
    Public Overrides ReadOnly Property ConnectedIPAddress As String
        Get
            Return _connectedIPAddress
        End Get
    End Property

    Public Sub New(pMode As AppModeType)
        MyBase.New(pMode)
    End Sub

    ''' <summary>
    ''' Connects to the decoder; pComPortName is not used.
    ''' </summary>
    Public Overrides Function SerialConnect(Optional pComPortName As String = "") As Boolean
        Me.PassDataQClear()

        ' A client left from an earlier connect is closed first, so no second connection stays
        ' open beside the new one.
        If TcpDecoder IsNot Nothing Then
            Me.SerialClose()
        End If

        Try
            TcpDecoder = New TcpClient()
            TcpDecoder.Connect(My.Settings.decoderIPAddress, My.Settings.decoderPort)
        Catch ex As SocketException
            ' Set back to Nothing, so SerialConnect and SerialClose treat it as no connection.
            ' _connectedIPAddress stays "" on this path.
            TcpDecoder = Nothing
            MessageBox.Show("Decoderに接続できません " & My.Settings.decoderIPAddress & ":" & My.Settings.decoderPort.ToString, "info",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Try
        _connectedIPAddress = My.Settings.decoderIPAddress

        ' Records are CRLF-terminated lines, as on the serial port.
        TcpReader = New StreamReader(TcpDecoder.GetStream(), Encoding.ASCII)
        threadTcpReceive = New Thread(AddressOf Me.TcpReceive)
        ' A background thread, so a ReadLine blocked on an idle connection does not keep the
        ' process alive at exit.
        threadTcpReceive.IsBackground = True
        ' The reader goes in as the thread's argument, so each thread keeps the stream it started
        ' with even after a reconnect replaces TcpReader.
        threadTcpReceive.Start(TcpReader)

        Me.StartProcessing()

        Return True
    End Function

    ''' <summary>
    ''' ReadLine returns Nothing when the decoder ends the connection, which ends the loop. A record
    ''' that fails to parse is logged and the next line is still read, while a failing read ends the
    ''' thread.
    ''' </summary>
    Private Sub TcpReceive(pReader As Object)
        Dim reader As StreamReader = CType(pReader, StreamReader)
        Try
            Dim strData As String = reader.ReadLine()
            While strData IsNot Nothing
                Try
                    ParseRecord(strData)
                Catch ex As Exception
                    PostExceptionLog("CDecoderMylapsLAN.TcpReceive", ex.Message)
                End Try
                strData = reader.ReadLine()
            End While
        Catch ex As Exception
            ' The connection was closed under the read.
        End Try
        ' ConnectedIPAddress turns "" as soon as the stream ends, even before SerialClose is
        ' called.
        _connectedIPAddress = ""
    End Sub

    Protected Overrides Sub SendGetTimeCmd()
        Try
            If TcpDecoder IsNot Nothing AndAlso TcpDecoder.Connected Then
                ' The query is sent only while the client reports Connected, and it is one
                ' CRLF-terminated line like the records. A failed write is logged and not raised.
                Dim cmd As Byte() = Encoding.ASCII.GetBytes(Chr(1) & "?;" & DecoderIDMylaps.ToString() & ";0;10;" & vbCrLf)
                TcpDecoder.GetStream().Write(cmd, 0, cmd.Length)
            End If
        Catch ex As Exception
            PostExceptionLog("CDecoderMylapsLAN.SendGetTimeCmd", ex.Message)
        End Try
    End Sub

    Public Overrides Sub SerialClose()
        ' Runs the base close first, then closes the client, which ends the stream under
        ' TcpReceive's pending ReadLine so its thread finishes.
        MyBase.SerialClose()
        If TcpDecoder IsNot Nothing Then
            TcpDecoder.Close()
            TcpDecoder = Nothing
        End If
        _connectedIPAddress = ""
    End Sub

End Class
