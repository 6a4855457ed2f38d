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
    ''' <summary>
    ''' Message boxes and input boxes that came up during the test; they are closed so that the
    ''' test fails rather than waits.
    ''' </summary>
    Protected ReadOnly Dialogs As New List(Of String)
    Private WithEvents DialogTimer As New Timer With {.Interval = 500, .Enabled = True}

    Protected Sub New()
        OldDir = Directory.GetCurrentDirectory()
        WorkDir = Path.Combine(Path.GetTempPath(), "p2test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(WorkDir)
        Directory.SetCurrentDirectory(WorkDir)
    End Sub

    Private Sub DialogTimer_Tick(sender As Object, e As EventArgs) Handles DialogTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim owner As String = f.GetType().Assembly.GetName().Name
            If owner <> "Practice2" AndAlso owner <> "TimingBoardHD" Then
                ' The message box draws its text itself, so its text fields are read.
                Dim texts = f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
                Dialogs.Add(f.Text & ": " & String.Join(" ", texts))
                f.Close()
            End If
        Next
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        DialogTimer.Dispose()
        Directory.SetCurrentDirectory(OldDir)
        Try
            Directory.Delete(WorkDir, True)
        Catch
        End Try
        Assert.Empty(Dialogs)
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

    ''' <summary>
    ''' Raises a grid's CellClick (or pEvent) for its first cell, as a mouse click on it does.
    ''' </summary>
    Public Shared Sub CellClick(pGrid As DataGridView, Optional pEvent As String = "OnCellClick")
        GetType(DataGridView).GetMethod(pEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pGrid, New Object() {New DataGridViewCellEventArgs(0, 0)})
    End Sub

    ''' <summary>
    ''' Reads lap2.db of the working directory on a connection of its own.
    ''' </summary>
    Public Shared Function Query(pSql As String) As DataTable
        Dim dt As New DataTable
        Using con As New System.Data.SQLite.SQLiteConnection("Data Source=lap2.db;Password=YOUR_DB_PASSWORD;Read Only=True")
            con.Open()
            Using da As New System.Data.SQLite.SQLiteDataAdapter(pSql, con)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Puts Practice2's settings back to their defaults in memory. Reset would save and reload the
    ''' settings file, and Mono's settings are not safe while a timer thread of the program reads them.
    ''' </summary>
    Public Shared Sub ResetSettings()
        For Each p As Configuration.SettingsProperty In Practice2.My.Settings.Properties
            Practice2.My.Settings(p.Name) = New Configuration.SettingsPropertyValue(p).PropertyValue
        Next
    End Sub

    <Runtime.InteropServices.DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(pArgc As Integer, pArgv As String()) As Integer
    End Function

    ''' <summary>
    ''' Sets the command line that Mono reports. Application.StartupPath is the folder of its first
    ''' word, which in a test is the test host's, not the program's.
    ''' </summary>
    Public Shared Sub SetProgramArgs(ParamArray pArgs As String())
        mono_runtime_set_main_args(pArgs.Length, pArgs)
    End Sub

    Public Shared Function PrivateField(pObject As Object, pName As String) As Object
        Return pObject.GetType().GetField(pName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(pObject)
    End Function
End Class


''' <summary>
''' Practice2 started as the program starts itself (FormMain), with its settings at their defaults
''' and an IC tag reader on a pseudo-terminal, so that no decoder is missing unless a test picks
''' another.
''' </summary>
Public MustInherit Class FormMainTest
    Inherits TempDirTest

    Protected Pty As PtyPair
    Protected Main As Practice2.FormMain

    Protected Sub New()
        ResetSettings()
        Pty = New PtyPair(WorkDir)
        Practice2.My.Settings.decoderType = Practice2.DecoderType.ICTag
        Practice2.My.Settings.comPortName = Pty.A
    End Sub

    Protected Sub Start()
        Main = New Practice2.FormMain()
        Main.Show()
    End Sub

    Public Overrides Sub Dispose()
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then Main.Close()
        Pty.Dispose()
        MyBase.Dispose()
    End Sub

    Protected Sub Pass(pTP As String, pTime As Long)
        Practice2.FormMain.mDecoder.SetPassData(Today.AddMilliseconds(pTime).ToString("yyyy-MM-dd HH:mm:ss.fff"), pTP, pTime, 10, 100, 0, 0, 0, 0, "H0")
    End Sub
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
''' A stand-in program from stubs/, run under Mono; pWaitLine waits for its "listening" line.
''' </summary>
Public Class StandInProcess
    Implements IDisposable
    Private ReadOnly Proc As Process

    Public Sub New(pExe As String, pWaitLine As Boolean, ParamArray pArgs As String())
        Dim info As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pExe) & " " & String.Join(" ", pArgs))
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        Proc = Process.Start(info)
        If pWaitLine Then Proc.StandardOutput.ReadLine()
    End Sub

    Public Sub Send(pLine As String)
        Proc.StandardInput.WriteLine(pLine)
        Proc.StandardInput.Flush()
    End Sub

    Public Function ReadLine() As String
        Return Proc.StandardOutput.ReadLine()
    End Function

    Public Shared Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Proc.Kill()
            Proc.WaitForExit()
        Catch
        End Try
    End Sub
End Class

''' <summary>
''' The decoder stand-in program, fed passings on its standard input.
''' </summary>
Public Class DecoderDevice
    Inherits StandInProcess

    Public Sub New(ParamArray pArgs As String())
        MyBase.New("DecoderStandIn.exe", pArgs(0) = "tcp", pArgs)
    End Sub
End Class

''' <summary>
''' A program's windows on the X display, found by their names with xdotool; Close asks one to close as a
''' window manager's close button does (WM_DELETE_WINDOW).
''' </summary>
Public Module XWindow
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (pName As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (pDisplay As IntPtr, pName As String, pOnlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (pDisplay As IntPtr, pWindow As IntPtr, pPropagate As Boolean, pMask As IntPtr, pEvent As IntPtr()) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (pDisplay As IntPtr) As Integer

    ''' <summary>
    ''' The windows whose name matches pName.
    ''' </summary>
    Public Function Find(pName As String) As String()
        Dim info As New ProcessStartInfo("xdotool", "search --name """ & pName & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using search As Process = Process.Start(info)
            Find = search.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            search.WaitForExit()
        End Using
    End Function

    Public Sub Close(pWindow As String)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' An XClientMessageEvent as 24 longs: type, serial, send_event, display, window,
        ' message_type, format, then the data.
        Dim message(23) As IntPtr
        message(0) = New IntPtr(33)
        message(4) = New IntPtr(CLng(pWindow))
        message(5) = XInternAtom(display, "WM_PROTOCOLS", False)
        message(6) = New IntPtr(32)
        message(7) = XInternAtom(display, "WM_DELETE_WINDOW", False)
        XSendEvent(display, message(4), False, IntPtr.Zero, message)
        XCloseDisplay(display)
    End Sub
End Module
