Imports System.IO
Imports Practice2

''' <summary>
''' Writes practice sessions into lap2.db of the working directory through Practice2's own
''' decoder and CDatabaseWrite, as passings would.
''' </summary>
Public Class LapData
    Public ReadOnly Decoder As CDecoder_Base

    Public Sub New(Optional pType As DecoderType = DecoderType.Mylaps)
        Decoder = CreateDecoder(pType, CDecoder_Base.AppModeType.amPractice)
        FormMain.mDecoder = Decoder
        FormMain.mMain = New CMain
        Decoder.DBOpen()
        Decoder.RaceStart()
    End Sub

    Public Sub Driver(pTP As String, pName As String, pClass As String, Optional pTeam As String = "", Optional pMail As String = "", Optional pHide As Integer = 0)
        Decoder.mDB_PassData.SaveTPInfo(pTP, pName, "", pTeam, pClass, pMail, pHide)
    End Sub

    ''' <summary>
    ''' One crossing per lap time (ms) after an opening crossing at pStart (ms since midnight).
    ''' </summary>
    Public Sub Laps(pTP As String, pStart As Long, ParamArray pLapTimes As Integer())
        Dim t As Long = pStart
        Pass(pTP, t)
        For Each lapTime As Integer In pLapTimes
            t += lapTime
            Pass(pTP, t)
        Next
    End Sub

    Public Sub Pass(pTP As String, pTime As Long, Optional pRecTime As String = Nothing)
        If pRecTime Is Nothing Then pRecTime = Today.AddMilliseconds(pTime).ToString("yyyy-MM-dd HH:mm:ss.fff")
        Decoder.SetPassData(pRecTime, pTP, pTime, 10, 100, 0, 0, 0, 0, "H0")
    End Sub

    Public Sub Close()
        Decoder.RaceStop()
        Decoder.DBClose()
    End Sub
End Class
