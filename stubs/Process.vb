' Stand-in for System.Diagnostics.Process, for the calls AppRestartHelper makes: under Mono,
' WaitForExit on a process that this one did not start returns at once. This one waits while
' /proc/<pid> holds a live process. Compiled into Practice2, it replaces the framework class.
Imports System.IO

Public Class Process
    Implements IDisposable

    Private ReadOnly _id As Integer

    Private Sub New(pId As Integer)
        _id = pId
    End Sub

    Public ReadOnly Property Id As Integer
        Get
            Return _id
        End Get
    End Property

    Public Shared Function GetCurrentProcess() As Process
        Return New Process(Diagnostics.Process.GetCurrentProcess().Id)
    End Function

    Public Shared Function Start(pFileName As String, pArguments As String) As Process
        Return New Process(Diagnostics.Process.Start(pFileName, pArguments).Id)
    End Function

    Public Shared Function GetProcessById(pId As Integer) As Process
        If Not IsRunning(pId) Then Throw New ArgumentException("Process with an Id of " & pId.ToString & " is not running.")
        Return New Process(pId)
    End Function

    Public Function WaitForExit(pMilliseconds As Integer) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddMilliseconds(pMilliseconds)
        While IsRunning(_id)
            If DateTime.Now >= deadline Then Return False
            Threading.Thread.Sleep(100)
        End While
        Return True
    End Function

    ''' <summary>
    ''' A process that has ended but is not yet reaped shows state Z in /proc/pid/stat.
    ''' </summary>
    Private Shared Function IsRunning(pId As Integer) As Boolean
        Try
            Dim stat As String = File.ReadAllText("/proc/" & pId.ToString & "/stat")
            Return stat.Substring(stat.LastIndexOf(")"c) + 2, 1) <> "Z"
        Catch ex As IOException
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
