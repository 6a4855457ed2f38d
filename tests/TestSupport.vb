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
