' Enforces a time-limited license for the practice or race application. Expiry, user name, plan
' and SID are kept as parameters through FormMain.mDecoder's database objects, while first-use and
' last-use dates live under a per-application HKCU registry key. ChkPCDate rejects a clock earlier
' than the executable's write time, the first-use date or the last-use date, and it records the
' first-use date on the first run. ChkExpireDate derives a 180-day trial from that date when no
' expiry is stored, so it should run after ChkPCDate or the trial counts from today.
' LicecseRegistPost sends a pass code to the license server and, on success, stores the returned
' user, plan and expiry.
Imports Microsoft.Win32
Imports System.Net
Imports System.IO
Imports System.Security.Principal
Imports System.Text

Public Class CLicense

    Public Enum AppCodeType
        Practice
        Race
    End Enum

    Private RegKeyBase As String

    Private _UserName As String
    Private _ExpireDate As String
    Private _FirstDate As String
    Private _LicensePlan As String
    Private _LicenseText As String
    Private _AppCode As AppCodeType

    Public ReadOnly Property UserName As String
        Get
            Return _UserName
        End Get
    End Property

    Public ReadOnly Property ExpireDate As String
        Get
            Return _ExpireDate
        End Get
    End Property

    Public ReadOnly Property FirstDate As String
        Get
            Return _FirstDate
        End Get
    End Property

    Public ReadOnly Property LicensePlan As String
        Get
            Return _LicensePlan
        End Get
    End Property

    Public ReadOnly Property LicenseText As String
        Get
            Return _LicenseText
        End Get
    End Property

    Public ReadOnly Property AppCode As AppCodeType
        Get
            Return _AppCode
        End Get
    End Property


    ''' <summary>
    ''' Each application type gets its own registry subkey, so practice and race keep separate
    ''' dates.
    ''' </summary>
    Public Sub New(pAppCode As AppCodeType)
        _AppCode = pAppCode
        Select Case _AppCode
            Case AppCodeType.Practice
                RegKeyBase = "SOFTWARE\sytenix-studio\Practice\2.0"
            Case AppCodeType.Race
                RegKeyBase = "SOFTWARE\sytenix-studio\Race\2.0"
        End Select
    End Sub

    ''' <summary>
    ''' Returns False only when a stored expiry is already past. An expiry created during this call
    ''' always yields True.
    ''' </summary>
    Public Function ChkExpireDate() As Boolean
        Dim result As Boolean = True
        _ExpireDate = GetParam("ExpireDate")
        If ExpireDate = "" Then
            Dim regFirstDate As String = GetRegValueID()
            ' Example: if first use was 10 days ago, the stored expiry lands 170 days from today;
            ' with no first-use record, it lands 180 days from today.
            If regFirstDate = "" Then
                SetParam("ExpireDate", Date.Today.AddDays(180).ToString("yyyyMMdd"))
            Else
                SetParam("ExpireDate", Date.ParseExact(regFirstDate, "yyyyMMdd", Nothing).AddDays(180).ToString("yyyyMMdd")) '初回起動から180日'
            End If
        Else
            ' yyyyMMdd digits run from year to day, so comparing them as integers orders them like
            ' dates; an expiry equal to today still passes.
            If CInt(ExpireDate) < CInt(Date.Today.ToString("yyyyMMdd")) Then
                result = False
            End If
        End If

        ' The cached properties are refilled from storage after any write above.
        _UserName = GetParam("UserName")
        _FirstDate = GetRegValueID()
        _ExpireDate = GetParam("ExpireDate")
        _LicensePlan = GetParam("LicensePlan")

        If _LicensePlan = "" Then
            _LicenseText = "License: Free 180-Day Trial " + vbCrLf + "ends on " + Date.ParseExact(ExpireDate, "yyyyMMdd", Nothing).ToString("yyyy/MM/dd")
        Else
            _LicenseText = "License: " + GetParam("UserName") + vbCrLf + " " + _LicensePlan + vbCrLf + " ends on " + Date.ParseExact(ExpireDate, "yyyyMMdd", Nothing).ToString("yyyy/MM/dd")
        End If

        ' Warns only while the license is still valid and expiry is less than 40 days away; an
        ' expired license returns False with no message here.
        If result And Date.ParseExact(ExpireDate, "yyyyMMdd", Nothing) < Date.Today.AddDays(40) Then
            MessageBox.Show(My.Resources.MainString7 + " " + Date.ParseExact(ExpireDate, "yyyyMMdd", Nothing).ToString("yyyy/MM/dd"), "info", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return result

    End Function

    ''' <summary>
    ''' The first call stores the current account's domain SID, and later calls require a match. Any
    ''' exception, such as a storage failure, shows a message and counts as a mismatch.
    ''' </summary>
    Public Function ChkSID() As Boolean
        Dim result As Boolean

        Try
            Dim sid As String
            result = True
            sid = GetParam("SID")
            If sid = "" Then
                'DBのデータがない場合は書き込む'
                SetParam("SID", GetSID())
            Else
                If sid <> GetSID() Then
                    result = False
                End If
            End If

        Catch ex As Exception
            MsgBox("SID Error")
            result = False
        End Try

        Return result
    End Function

    Public Function GetSID() As String
        Using wi As WindowsIdentity = WindowsIdentity.GetCurrent()
            Return wi.User.AccountDomainSid.Value
        End Using
    End Function

    ''' <summary>
    ''' Returns -1 when offline or when the request throws. Otherwise it returns the reply's first
    ''' character as a number, with 0 meaning success. On success, the reply is split on colons into
    ''' user name, plan and a yyyyMMdd expiry.
    ''' </summary>
    Public Function LicecseRegistPost(pPassCode As String) As Integer

        If CNetwork.IsInternetConnected = False Then
            Return -1
        End If

        Dim ServerName As String = My.Settings.licenseServerName
        Select Case _AppCode
            Case AppCodeType.Practice
                ServerName += "/service/practice1.php"
            Case AppCodeType.Race
                ServerName += "/service/race2.php"
        End Select


        Dim textEncoding As Encoding = Encoding.GetEncoding("utf-8")
        Dim key As String = "YOUR_SERVICE_KEY"
        Dim postData As String = "s_id=" & GetSID() & "&key=" & key & "&pass_code=" & pPassCode
        Dim client As New WebClient()
        client.Encoding = textEncoding
        client.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
        Dim reply As String = ""
        Try
            reply = client.UploadString(ServerName, postData)
        Catch ex As Exception
            client.Dispose()
            Return -1
        End Try
        client.Dispose()
        ' The first character is converted to Integer implicitly.
        Dim result As Integer = reply.Substring(0, 1)

        Dim re As String() = reply.Split(":")
        If result = 0 Then
            Dim newUserName As String = re(1)
            Dim licencePlan As String = re(2)
            Dim newExpireDate As String = re(3)
            SetParam("UserName", newUserName)
            SetParam("LicensePlan", licencePlan)
            SetParam("ExpireDate", newExpireDate)
            ' Re-running refreshes the cached properties and license text from the newly stored
            ' values.
            ChkExpireDate()
        End If

        Return result

    End Function

    '日付チェック'
    Public Function ChkPCDate()
        If Now < File.GetLastWriteTime(System.Reflection.Assembly.GetExecutingAssembly().Location) Then
            Return False
        End If
        If ChkPCDateFirstUse() = False Then
            Return False
        End If
        If GetRegValue("LastUse") <> "" Then
            If CInt(GetRegValue("LastUse")) > CInt(Date.Today.ToString("yyyyMMdd")) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only moves the stored date forward, so LastUse keeps the latest day the program ran.
    ''' </summary>
    Public Sub SetLastUse()
        If GetRegValue("LastUse") <> "" Then
            If CInt(GetRegValue("LastUse")) < CInt(Date.Today.ToString("yyyyMMdd")) Then
                SetRegValue("LastUse", Date.Today.ToString("yyyyMMdd"))
            End If
        Else
            SetRegValue("LastUse", Date.Today.ToString("yyyyMMdd"))
        End If
    End Sub

    Public Function GetRegValue(pKey As String) As String
        ' CreateSubKey opens the key or creates it, so reading a missing key cannot fail; a
        ' missing value returns an empty string.
        Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(RegKeyBase)
        Dim value As String
        value = regKey.GetValue(pKey)
        regKey.Close()
        If value IsNot Nothing Then
            Return value
        End If
        Return ""
    End Function

    Public Sub SetRegValue(pKey As String, pValue As String)
        Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(RegKeyBase)
        regKey.SetValue(pKey, pValue)
    End Sub

    ''' <summary>
    ''' On the first run, today is stored as the first-use date and True is returned. Later runs
    ''' return False when the stored date is after today.
    ''' </summary>
    Public Function ChkPCDateFirstUse() As Boolean
        If GetRegValueID() = "" Then
            '初回起動時'
            SetRegValueID(Date.Today.ToString("yyyyMMdd"))
        Else
            If CInt(GetRegValueID()) > CInt(Date.Today.ToString("yyyyMMdd")) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty string when no ID is stored. Otherwise it reads eight characters at fixed
    ''' positions and joins them back into the yyyyMMdd date in order.
    ''' </summary>
    Public Function GetRegValueID() As String

        If GetRegValue("ID") = "" Then
            Return ""
        End If

        Dim id As String = GetRegValue("ID")

        Return id.Substring(6, 1) + id.Substring(7, 1) + id.Substring(17, 1) + id.Substring(14, 1) + id.Substring(34, 1) + id.Substring(26, 1) + id.Substring(37, 1) + id.Substring(22, 1)

    End Function

    Private Sub SetRegValueID(pValue As String)
        ' Expects an 8-character yyyyMMdd value. Digits 0, 1, 3, 2, 7, 5, 4 and 6 are placed at
        ' positions 6, 7, 14, 17, 22, 26, 34 and 37 among fixed text, and GetRegValueID reads
        ' those positions back in date order.
        SetRegValue("ID", "S-1-5-" + pValue.Substring(0, 1) + pValue.Substring(1, 1) + "-10086" + pValue.Substring(3, 1) + "88" + pValue.Substring(2, 1) + "6-18" + pValue.Substring(7, 1) + "776" + pValue.Substring(5, 1) + "015-330" + pValue.Substring(4, 1) + "47" + pValue.Substring(6, 1) + "07")
    End Sub

    ''' <summary>
    ''' Reads go through the mDB_UI_ReadOnly handle, while SetParam writes through mDB_PassData.
    ''' </summary>
    Public Function GetParam(pKey As String) As String
        Return FormMain.mDecoder.mDB_UI_ReadOnly.GetParam(pKey)
    End Function

    Public Sub SetParam(pKey As String, pValue As String)
        FormMain.mDecoder.mDB_PassData.SetParam(pKey, pValue)
    End Sub

End Class
