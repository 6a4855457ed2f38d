Imports System.IO.Ports

''' <summary>
''' An IC tag reader on the serial port: it sends one tag serial number per line. The reader has
''' no clock, so the PC clock gives the pass time (milliseconds since midnight), the start time
''' and the time for the timeout check.
''' </summary>
Public Class CDecoderICTag
    Inherits CDecoder_Base

    Protected SerialPortDecoder As New SerialPort

    ''' <summary>
    ''' A read of a tag within this many milliseconds of its last accepted read is the same
    ''' crossing.
    ''' </summary>
    Private Const SameCrossingMsec As Integer = 3000

    Private LastPassTimeList As New CICTagLastPassTimeList

    Public Overrides ReadOnly Property DecoderTypeCode As DecoderType
        Get
            Return DecoderType.ICTag
        End Get
    End Property

    Protected Overrides ReadOnly Property RawDataFilePrefix As String
        Get
            Return "ictag-raw-data"
        End Get
    End Property

    Public Overrides ReadOnly Property ComPortName As String
        Get
            Return SerialPortDecoder.PortName
        End Get
    End Property

    Public Sub New(pMode As AppModeType)
        MyBase.New(pMode)
        ' The timeout check runs on the PC clock every 5 seconds.
        AddHandler TimerSendGetTimeCmd.Elapsed, Sub(ByVal a, ByVal e) RequestTimeOutChk(NowMsec())
        TimerSendGetTimeCmd.Interval = 5000
    End Sub

    Private Shared Function NowMsec() As Integer
        Return CInt(Now.TimeOfDay.TotalMilliseconds)
    End Function

    Public Overrides Sub RaceStart(Optional pEvent As CEvent = Nothing)
        MyBase.RaceStart(pEvent)
        LastPassTimeList.Clear()
        Me.ResetStartTimeInfo()
        Me.SetStartTimeInfo(NowMsec())
    End Sub

    Public Overrides Function SerialConnect(Optional pComPortName As String = "") As Boolean
        Me.PassDataQClear()

        If SerialPortDecoder.IsOpen Then
            Me.SerialClose()
        End If

        If Not OpenSerialPort(Me.SerialPortDecoder, pComPortName) Then
            Return False
        End If

        AddHandler SerialPortDecoder.DataReceived, AddressOf Me.SerialPortDecoder_DataReceived

        _passDataProgress = True
        Me.threadPassDataProcess = New Threading.Thread(AddressOf Me.PassDataProcess)
        Me.threadPassDataProcess.Start()
        Me.WriteRawDataFile("データ処理を開始しました。")

        ' The reader sends no status records, so an open port counts as connected.
        _DecoderConnected = True
        Return True
    End Function

    Private Sub SerialPortDecoder_DataReceived(sender As Object, e As SerialDataReceivedEventArgs)
        Try
            While SerialPortDecoder.IsOpen And SerialPortDecoder.BytesToRead > 0
                SetTagRead(SerialPortDecoder.ReadLine().Trim(), NowMsec())
            End While
        Catch ex As Exception
            PostExceptionLog("CDecoderICTag.SerialPortDecoder_DataReceived", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Queues the read as a passing unless the same tag was accepted less than SameCrossingMsec
    ''' before it.
    ''' </summary>
    Private Sub SetTagRead(pSerialNum As String, pPassTime As Integer)
        If pSerialNum = "" Then Exit Sub
        Me.WriteRawDataFile(pSerialNum)
        Dim lastPassTime As Integer = LastPassTimeList.GetPassTimeBySerialNum(pSerialNum)
        If lastPassTime <> -1 AndAlso pPassTime - lastPassTime < SameCrossingMsec Then
            Exit Sub
        End If
        LastPassTimeList.SetPassTimeBySerialNum(pSerialNum, pPassTime)

        Dim pd As New PassingDataMylaps
        With pd
            .ReceiveDateTime = Now()
            .TransponderNumber = pSerialNum
            .TimeInSeconds = pPassTime
            .NumberOfHit = 1
            .SignalStrength = 0
        End With
        PassDataQ.Enqueue(pd)
    End Sub

    Public Overrides Sub SerialClose()
        RemoveHandler SerialPortDecoder.DataReceived, AddressOf Me.SerialPortDecoder_DataReceived

        _passDataProgress = False
        If Me.threadPassDataProcess IsNot Nothing AndAlso Me.threadPassDataProcess.IsAlive Then
            Me.threadPassDataProcess.Join()
        End If
        Me.WriteRawDataFile("データ処理を停止しました。")

        Me.TimerSendGetTimeCmd.Stop()

        SerialPortDecoder.Close()
        _DecoderConnected = False
        Me.ResetStartTimeInfo()
    End Sub

End Class
