' Immutable record of when race timing was set to begin. Because the constructor is private, an
' instance is either the shared NotSet value or one made by Create.
Imports System.Runtime.CompilerServices

''' <summary>
''' ps2、laplog レース時刻記録ファイル用のレース開始時刻情報
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class StartTimeInfo
    ''' <summary>値が設定されているか</summary>
    Public ReadOnly IsSet As Boolean
    Public ReadOnly TimeInSecond As Int64
    Public ReadOnly TimeStr As String
    ''' <summary>この時刻からレース計測が始まる予定時刻</summary>
    Public ReadOnly StartedAt As Date

    ''' <summary>UnsetのStartTimeInfoです。</summary>
    ''' <remarks>IsSet = false, TimeInSecond = 0, TimeStr = "", StartedAt = Date.MinValue</remarks>
    Public Shared ReadOnly NotSet As StartTimeInfo = New StartTimeInfo(False, 0, "", Date.MinValue)

    Private Sub New(ByVal pIsSet As Boolean, ByVal pTimeInSecond As Int64, ByVal pTimeStr As String, ByVal pStartedAt As Date)
        Me.IsSet = pIsSet
        Me.TimeInSecond = pTimeInSecond
        Me.TimeStr = pTimeStr
        Me.StartedAt = pStartedAt
    End Sub
    ''' <summary>
    ''' Reads the clock once so that TimeStr and StartedAt describe the same moment; the seconds
    ''' value is stored unchanged and IsSet is True.
    ''' </summary>
    Public Shared Function Create(ByVal pTimeInSecond As Int64) As StartTimeInfo
        Dim NowTime As Date = Now
        Return New StartTimeInfo(True, pTimeInSecond, NowTime.ToString("yyyy-MM-dd HH:mm:ss"), NowTime)
    End Function
End Class
