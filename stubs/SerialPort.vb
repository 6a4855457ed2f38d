' Stand-in for System.IO.Ports.SerialPort, whose Open fails on a pseudo-terminal under Mono and
' which never raises DataReceived there. The port name is a device file (one end of a socat
' pseudo-terminal pair); a reader thread buffers what arrives and raises DataReceived.
' Compiled into Practice2, it replaces the framework class for CDecoderMylaps and CDecoderICTag.
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Threading

Public Class SerialPort
    Public Property PortName As String = ""
    Public Property BaudRate As Integer
    Public Property Parity As Parity
    Public Property StopBits As StopBits
    Public Property DataBits As Integer
    Public Property Handshake As Handshake
    Public Property NewLine As String = vbLf
    Public Property ReadTimeout As Integer = Timeout.Infinite
    Public Property RtsEnable As Boolean

    Public Event DataReceived As SerialDataReceivedEventHandler

    Private Shared ReadOnly OpenPorts As New HashSet(Of String)
    Private stream As FileStream
    Private ReadOnly received As New StringBuilder
    Private readerThread As Thread
    Private ReadOnly eventLock As New Object

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return stream IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property BytesToRead As Integer
        Get
            SyncLock received
                Return received.Length
            End SyncLock
        End Get
    End Property

    Public Sub Open()
        If IsOpen Then Throw New InvalidOperationException("The port is already open.")
        If Not File.Exists(PortName) Then Throw New IOException("The port '" & PortName & "' does not exist.")
        SyncLock OpenPorts
            If Not OpenPorts.Add(PortName) Then Throw New UnauthorizedAccessException("Access to the port '" & PortName & "' is denied.")
        End SyncLock
        stream = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        readerThread = New Thread(AddressOf ReadLoop)
        readerThread.IsBackground = True
        readerThread.Start(stream)
    End Sub

    Public Sub Close()
        If Not IsOpen Then Exit Sub
        Dim s As FileStream = stream
        stream = Nothing
        SyncLock OpenPorts
            OpenPorts.Remove(PortName)
        End SyncLock
        SyncLock received
            Monitor.PulseAll(received)
        End SyncLock
        Try
            s.Dispose()
        Catch
        End Try
    End Sub

    Private Sub ReadLoop(pStream As Object)
        Dim s As FileStream = CType(pStream, FileStream)
        Dim buffer(255) As Byte
        Try
            While stream Is s
                Dim n As Integer = s.Read(buffer, 0, buffer.Length)
                If n <= 0 Then Exit While
                SyncLock received
                    received.Append(Encoding.ASCII.GetString(buffer, 0, n))
                    Monitor.PulseAll(received)
                End SyncLock
                ' Raised off the reader thread, as the real port does, so a handler waiting in
                ' ReadLine for the rest of a line does not hold up the reading.
                ThreadPool.QueueUserWorkItem(AddressOf RaiseDataReceived)
            End While
        Catch
            ' The stream was closed under the read.
        End Try
    End Sub

    Private Sub RaiseDataReceived(pState As Object)
        SyncLock eventLock
            RaiseEvent DataReceived(Me, Nothing)
        End SyncLock
    End Sub

    Public Function ReadLine() As String
        Dim deadline As DateTime = If(ReadTimeout < 0, DateTime.MaxValue, DateTime.Now.AddMilliseconds(ReadTimeout))
        SyncLock received
            Do
                If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
                Dim text As String = received.ToString()
                Dim pos As Integer = text.IndexOf(NewLine, StringComparison.Ordinal)
                If pos >= 0 Then
                    received.Remove(0, pos + NewLine.Length)
                    Return text.Substring(0, pos)
                End If
                Dim wait As TimeSpan = deadline - DateTime.Now
                If wait <= TimeSpan.Zero Then Throw New TimeoutException("The operation has timed out.")
                Monitor.Wait(received, If(wait.TotalMilliseconds > 1000, 1000, CInt(wait.TotalMilliseconds) + 1))
            Loop
        End SyncLock
    End Function

    Public Sub Write(pText As String)
        If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(pText)
        stream.Write(bytes, 0, bytes.Length)
        stream.Flush()
    End Sub

    Public Sub WriteLine(pText As String)
        Write(pText & NewLine)
    End Sub
End Class
