' Stand-in for System.Security.Principal.WindowsIdentity, whose User Mono does not implement.
' It gives the account of this machine a stable SID built from /etc/machine-id:
' S-1-5-21-<three numbers from the id>-1000. Compiled into Practice2, it replaces the
' framework class for CLicense, CLapDaemon and CPCInfo.
Imports System.IO
Imports System.Security.Principal

Public Class WindowsIdentity
    Implements IDisposable

    Private ReadOnly _user As SecurityIdentifier

    Private Sub New(pSid As String)
        _user = New SecurityIdentifier(pSid)
    End Sub

    Public Shared Function GetCurrent() As WindowsIdentity
        Dim machineId As String = File.ReadAllText("/etc/machine-id").Trim().PadRight(24, "0"c)
        Dim sid As String = "S-1-5-21"
        For i As Integer = 0 To 2
            sid &= "-" & Convert.ToUInt32(machineId.Substring(i * 8, 8), 16).ToString()
        Next
        Return New WindowsIdentity(sid & "-1000")
    End Function

    Public ReadOnly Property User As SecurityIdentifier
        Get
            Return _user
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
