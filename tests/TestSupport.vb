Imports System.IO
Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs in a temporary working directory of its own, where the programs open lap2.db,
''' race2.db and noise.db.
''' </summary>
Public MustInherit Class TempDirTest
    Implements IDisposable

    Protected ReadOnly WorkDir As String
    Private ReadOnly OldDir As String

    Protected Sub New()
        OldDir = Directory.GetCurrentDirectory()
        WorkDir = Path.Combine(Path.GetTempPath(), "p2test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(WorkDir)
        Directory.SetCurrentDirectory(WorkDir)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Directory.SetCurrentDirectory(OldDir)
        Try
            Directory.Delete(WorkDir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs the window message loop until pDone is true or the time is up.
    ''' </summary>
    Public Shared Function WaitFor(pDone As Func(Of Boolean), Optional pSeconds As Integer = 10) As Boolean
        Dim deadline As DateTime = Now.AddSeconds(pSeconds)
        While Now < deadline
            Application.DoEvents()
            If pDone() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return pDone()
    End Function

    ''' <summary>
    ''' Raises a control's Click event, as a mouse click does.
    ''' </summary>
    Public Shared Sub Click(pControl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pControl, New Object() {EventArgs.Empty})
    End Sub

    Public Shared Function PrivateField(pObject As Object, pName As String) As Object
        Return pObject.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pObject)
    End Function
End Class

''' <summary>
''' A socat pseudo-terminal pair: the program opens A, the decoder stand-in or the test uses B.
''' </summary>
Public Class PtyPair
    Implements IDisposable
    Public ReadOnly A As String
    Public ReadOnly B As String
    Private ReadOnly Socat As Process

    Public Sub New(pDir As String)
        A = Path.Combine(pDir, "ptyA")
        B = Path.Combine(pDir, "ptyB")
        Socat = Process.Start("socat", "pty,raw,echo=0,link=" & A & " pty,raw,echo=0,link=" & B)
        TempDirTest.WaitFor(Function() File.Exists(A) AndAlso File.Exists(B), 5)
    End Sub

    Public Sub Write(pText As String)
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(pText & vbCrLf)
        Using device As New FileStream(B, FileMode.Open, FileAccess.Write)
            device.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Socat.Kill()
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' The decoder stand-in program, fed passings on its standard input.
''' </summary>
Public Class DecoderDevice
    Implements IDisposable
    Private ReadOnly Device As Process

    Public Sub New(ParamArray pArgs As String())
        Dim info As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DecoderStandIn.exe") & " " & String.Join(" ", pArgs))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        Device = Process.Start(info)
        If pArgs(0) = "tcp" Then Device.StandardOutput.ReadLine()
    End Sub

    Public Sub Send(pLine As String)
        Device.StandardInput.WriteLine(pLine)
        Device.StandardInput.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Device.Kill()
        Catch
        End Try
    End Sub
End Class
