' Gathers a snapshot of the host machine when constructed: host name, account domain SID, CPU name
' from the registry, OS name, current culture, physical memory and primary screen size. Each value
' is read once in the constructor and held in settable properties. The constructor does not set
' PGVersion, DecoderID or FirstDate, so they stay Nothing until assigned.
Imports System.Net
Imports Microsoft.Win32
Imports System.Security.Principal

Public Class CPCInfo
    Public Property HostName As String 'ホスト名
    Public Property SID As String
    Public Property CPUName As String 'CPU名称
    Public Property OSName As String 'OSの名称
    Public Property CurrentCultureName As String
    Public Property TotalPhysicalMemory As Integer '合計メモリー
    Public Property AvailablePhysicalMemory As Integer
    Public Property WindowSize As String 'GUIのサイズ

    Public Property PGVersion As String
    Public Property DecoderID As String
    Public Property FirstDate As String


    Public Sub New()
        HostName = GetHostName()
        SID = GetSID()
        CPUName = GetCPUName()
        OSName = GetOSName()
        CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name
        TotalPhysicalMemory = GetTotalPhysicalMemory()
        AvailablePhysicalMemory = GetAvailablePhysicalMemory()
        WindowSize = GetWindowSize()

    End Sub
    Public Function GetSID() As String
        Dim sid As String
        Using winID As WindowsIdentity = WindowsIdentity.GetCurrent()
            sid = winID.User.AccountDomainSid.Value
        End Using
        Return sid
    End Function
    Public Function GetCPUName() As String
        ' Opens the key for processor 0 with read access to its subtree, and the Object value it
        ' holds is returned as the CPU name.
        Dim myKey As RegistryKey = Registry.LocalMachine.CreateSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0", RegistryKeyPermissionCheck.ReadSubTree)
        Dim cpuName = myKey.GetValue("ProcessorNameString")
        myKey.Close()
        Return cpuName
    End Function
    Public Function GetOSName() As String
        Return My.Computer.Info.OSFullName

    End Function
    Public Function GetTotalPhysicalMemory() As Integer
        ' The byte count is divided by a decimal million and the Double result is rounded to an
        ' Integer, e.g. 8,589,934,592 bytes gives 8590.
        Return My.Computer.Info.TotalPhysicalMemory / 1000000

    End Function
    Public Function GetAvailablePhysicalMemory() As Integer
        Return My.Computer.Info.AvailablePhysicalMemory / 1000000

    End Function
    Public Function GetHostName() As String
        Return Dns.GetHostName()


    End Function
    Public Function GetWindowSize() As String
        Dim r As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        ' Gives the primary screen's pixel size as text, e.g. "1920 x 1080".
        Return r.Width.ToString & " x " & r.Height.ToString
    End Function

End Class
