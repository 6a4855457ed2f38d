' Plain data holders for decoder records (passings, status and time, each stamped with receive
' time, decoder ID and sequence number), a per-transponder lap accumulator, and marquee and
' display rows, plus a small store of last pass times keyed by IC tag serial number. Only
' CICTagLastPassTimeList has behavior. It keeps a list that is searched linearly with a predicate,
' and the predicate compares each entry against a serial number written to a field just before
' each search.
Imports Microsoft.Win32
''' <summary>
''' No values are assigned, so the members take the defaults 0, 1 and 2 in declaration order.
''' </summary>
Public Enum DecoderType
    Mylaps
    MylapsLAN
    ICTag
End Enum

Public Class PassingDataMylaps
    Property ReceiveDateTime As DateTime
    Property DecoderID As Integer
    Property RecordSeqNum As UInt32
    Property TransponderNumber As String
    Property TimeInSeconds As Long
    Property NumberOfHit As Integer
    Property SignalStrength As Integer
End Class

Public Class StatusDataMylaps
    Property ReceiveDateTime As DateTime
    Property DecoderID As Integer
    Property RecordSeqNum As UInt32
    Property NoiseValue As Integer
End Class

Public Class TimeDataMylaps
    Property ReceiveDateTime As DateTime
    Property DecoderID As Integer
    Property RecordSeqNum As UInt32
    Property TimeInSeconds As Long
End Class

''' <summary>
''' All fields are public and mutable. sessionStartTimeStr starts as an empty string and timeOutFlg
''' starts as 0. The other fields take their type defaults.
''' </summary>
Public Class LapData
    Public TPNum As String
    Public lastPassTime As Long
    Public sessionStartTime As Long
    Public sessionStartTimeStr As String = ""
    Public sessionTime As Long
    Public sessionID As Integer
    Public laps As Integer
    Public lapTime As Integer
    Public lastLapTime As Integer
    Public lap0Time As Long
    Public firstLapTime As Integer
    Public bestLap As Integer
    Public bestLapAt As Integer
    Public contBestLap As Integer
    Public contBestLap1 As Integer
    Public contBestLap2 As Integer
    Public contBestLap3 As Integer
    Public contBestLapAt As Integer
    Public cont2BestLap As Integer
    Public cont2BestLap1 As Integer
    Public cont2BestLap2 As Integer
    Public cont2BestLapAt As Integer
    Public AveLap As Integer
    Public errorCnt As Integer
    Public eventID As Integer
    Public classID As Integer
    Public roundCd As Integer
    Public roundNum As Integer
    Public heatName As String
    Public runFlg As Integer
    Public goalFlg As Integer
    Public timeOutFlg As Integer = 0
End Class

Public Class MarqueeData
    Public color As System.Drawing.Color
    Public messageStr As String
End Class

Public Class PassingDataForDisplay
    Public tpn As String
    Public driverName As String
    Public className As String
    Public lapTime As Double
    Public carNum As Integer
    Public heatName As String
End Class

Friend Class CICTagLastPassTimeList
    ''' <summary>
    ''' Holds at most one entry per serial number, because SetPassTimeBySerialNum updates an
    ''' existing entry instead of appending a second one.
    ''' </summary>
    Private lastPassTime As New List(Of CICTagLastPassTime)
    ''' <summary>
    ''' List.Find hands its predicate only the item, so the target serial reaches FindBySerialNum
    ''' through this field.
    ''' </summary>
    Private SerialNumToFind As String

    Public Sub Clear()
        lastPassTime.Clear()
    End Sub

    ''' <summary>
    ''' Returns -1 when the serial has no entry yet; otherwise returns the last stored pass time.
    ''' </summary>
    Public Function GetPassTimeBySerialNum(pSerialNum As String) As Integer
        Dim result As Integer = -1
        ' Must be assigned before Find, because FindBySerialNum reads it during the search.
        SerialNumToFind = pSerialNum
        Dim item As CICTagLastPassTime = lastPassTime.Find(AddressOf FindBySerialNum)
        If item IsNot Nothing Then
            result = item.PassTime
        End If
        Return result
    End Function

    ''' <summary>
    ''' Updates an existing entry in place and returns early; otherwise appends a new entry, which
    ''' keeps serials unique.
    ''' </summary>
    Public Sub SetPassTimeBySerialNum(pSerialNum As String, pPassTime As Integer)
        SerialNumToFind = pSerialNum
        Dim item As CICTagLastPassTime = lastPassTime.Find(AddressOf FindBySerialNum)
        If item IsNot Nothing Then
            item.PassTime = pPassTime
            Exit Sub
        End If
        item = New CICTagLastPassTime()
        item.SerialNum = pSerialNum
        item.PassTime = pPassTime
        lastPassTime.Add(item)
    End Sub

    ''' <summary>
    ''' Uses VB string equality, under which Nothing and an empty string compare equal.
    ''' </summary>
    Public Function FindBySerialNum(pPassTime As CICTagLastPassTime)
        If pPassTime.SerialNum = SerialNumToFind Then
            Return True
        Else
            Return False
        End If
    End Function
End Class

Friend Class CICTagLastPassTime
    Public SerialNum As String
    Public PassTime As Integer
End Class
