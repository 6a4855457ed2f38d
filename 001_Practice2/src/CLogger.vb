' Reports program status to a logging server and keeps a local exception log. PostPGStatus gathers
' machine details from CPCInfo, license details from CLicense, and today's driver, session and lap
' counts from the database reader. It sends them as one form POST to a per-application script
' without waiting for a reply. PostExceptionLog routes an error through PostPGStatus with status
' Error and also appends it to Exception.log. The count helpers fall back to 0 when a query
' throws, so a database failure does not stop the report.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Text

Public Class CLogger

    ''' <summary>
    ''' This is a separate type from CLicense.AppCodeType, even though its member names match.
    ''' </summary>
    Public Enum AppCodeType
        Practice
        Race
    End Enum

    Private mPCInfo As CPCInfo
    Private mLicense As CLicense
    Private _dbRead As CDatabaseRead
    Private _AppCode As AppCodeType
    Private _typeSuffix As String

    Public ReadOnly Property AppCode As AppCodeType
        Get
            Return _AppCode
        End Get
    End Property

    ''' <summary>
    ''' pTypeSuffix is sent as the type field of every status post.
    ''' </summary>
    Public Sub New(pLicense As CLicense, pDbRead As CDatabaseRead, pAppCode As AppCodeType, Optional pTypeSuffix As String = "")
        mPCInfo = New CPCInfo()
        mLicense = pLicense
        _dbRead = pDbRead
        _AppCode = pAppCode
        _typeSuffix = pTypeSuffix
    End Sub

    Public Sub PostExceptionLog(pFunctionName As String, pErrorMsg As String)
        ' The file append happens whether or not the remote post was sent; PostPGStatus returns
        ' False when offline.
        PostPGStatus("Error", pFunctionName & " " & pErrorMsg)
        My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString & " " & pFunctionName & " " & pErrorMsg & vbCrLf, True, Encoding.UTF8)
    End Sub

    Public Function PostPGStatus(pPGStat As String, pMemo As String)

        ' Returns False and sends nothing when no network interface is up.
        If NetworkInterface.GetIsNetworkAvailable = False Then
            Return False
        End If

        Dim ServerName As String = My.Settings.logServerName
        Select Case _AppCode
            Case AppCodeType.Practice
                ServerName += "/practice/pg_status.php"
            Case AppCodeType.Race
                ServerName += "/race/pg_status.php"
        End Select
        Dim postUri As New Uri(ServerName)

        Dim textEncoding As Encoding = Encoding.GetEncoding("utf-8")
        Dim key As String = "YOUR_SERVICE_KEY"
        Dim typeSuffix As String = _typeSuffix
        ' Fields are joined as key=value pairs with & between them. An & in the track name is
        ' replaced by "and" so the track field stays whole, and decoder_id is always 0.
        Dim postData As String = "host_name=" & mPCInfo.HostName &
            "&pg_status=" & pPGStat &
            "&key=" & key &
            "&sid=" & mPCInfo.SID &
            "&cpu_name=" & mPCInfo.CPUName &
            "&os_name=" & mPCInfo.OSName &
            "&cult_name=" & mPCInfo.CurrentCultureName &
            "&total_mem=" & mPCInfo.TotalPhysicalMemory.ToString &
            "&available_mem=" & mPCInfo.AvailablePhysicalMemory.ToString &
            "&window_size=" & mPCInfo.WindowSize &
            "&memo=" & pMemo &
            "&pg_ver=" & My.Application.Info.Version.ToString &
            "&type=" + typeSuffix + "&decoder_id=0" +
            "&first_date=" + mLicense.FirstDate +
            "&cnt_driver=" + GetCntDriver().ToString +
            "&cnt_run=" + GetCntRun().ToString +
            "&cnt_lap=" + GetCntLap().ToString +
            "&user_name=" + mLicense.UserName +
            "&license_plan=" + mLicense.LicensePlan +
            "&expire_date=" + mLicense.ExpireDate +
            "&track_name=" + My.Settings.trackName.Replace("&", "and")


        Dim client As New WebClient()
        client.Encoding = textEncoding
        client.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
        Try
            ' The upload is asynchronous, so True means the send was started, not that the server
            ' accepted it.
            client.UploadStringAsync(postUri, postData)
        Catch ex As Exception
            client.Dispose()
            Return False
        End Try
        client.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' A failed query is reported as 0 rather than thrown.
    ''' </summary>
    Public Function GetCntDriver() As Integer
        Try
            Return _dbRead.GetTodayDriverCount()
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A failed query is reported as 0, like GetCntDriver.
    ''' </summary>
    Public Function GetCntRun() As Integer
        Try
            Return _dbRead.GetTodaySessionCount
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A failed query is reported as 0, like GetCntDriver.
    ''' </summary>
    Public Function GetCntLap() As Integer
        Try
            Return _dbRead.GetTodayLapCount()
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function GetPCName() As String
        Return mPCInfo.GetHostName
    End Function

End Class
