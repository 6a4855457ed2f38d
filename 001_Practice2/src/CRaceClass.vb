''' <summary>
''' One class of an event (m_class): the race settings of its CP, QF and Final rounds.
''' </summary>
Public Class CRaceClass
    Public Enum RaceType
        BestLap
        LapAndTime
    End Enum

    Public Enum GridOrder
        FinalPoint
    End Enum

    Public ID As Integer
    Public EventId As Integer
    Public ClassName As String = ""

    Public CPRaceMode As CDecoder_Base.RaceModeType
    Public CPRaceTime As Integer
    Public CPRaceType As RaceType
    Public CPStartType As CDecoder_Base.StartModeType
    Public CPHeatMaxSize As Integer
    Public CPHeatCount As Integer
    Public CPGridOrder As GridOrder
    Public CPPointNumber As Integer

    Public QFRaceMode As CDecoder_Base.RaceModeType
    Public QFRaceTime As Integer
    Public QFRaceType As RaceType
    Public QFStartType As CDecoder_Base.StartModeType
    Public QFHeatMaxSize As Integer
    Public QFHeatCount As Integer
    Public QFGridOrder As GridOrder
    Public QFPointNumber As Integer

    Public FinalRaceMode As CDecoder_Base.RaceModeType
    Public FinalRaceTime As Integer
    Public FinalRaceTimeA As Integer
    Public FinalRaceType As RaceType
    Public FinalStartType As CDecoder_Base.StartModeType
    Public FinalHeatMaxSize As Integer
    Public FinalHeatMaxSizeA As Integer
    Public FinalHeatCount As Integer
    Public FinalGridOrder As GridOrder
    Public FinalPointNumber As Integer

    Public Sub Write()
        FormMain.mDecoder.mDB_PassData.InsertClass(Me)
    End Sub
End Class

''' <summary>
''' The race picked on screen: event, class, round and heat.
''' </summary>
Public Class CRaceIdentify
    Public EventID As Integer
    Public ClassID As Integer
    Public ClassName As String = ""
    Public RoundCD As CDecoder_Base.RoundCdType
    Public RoundNum As Integer
    Public RoundName As String = ""
    Public HeatName As String = ""
End Class

''' <summary>
''' One entry of an event (m_entry).
''' </summary>
Public Class CRaceDriver
    Public ID As Integer
    Public EventID As Integer
    Public ClassID As Integer
    Public TpNo As String = ""
    Public DriverName As String = ""
    Public DriverSub As String = ""
    Public DriverTeam As String = ""
    Public CPOrder As Double
    Public CPHeat As String = ""
    Public CPCarNo As Integer
    Public QFOrder As Double
    Public QFHeat As String = ""
    Public QFCarNo As Integer
    Public FinalOrder As Double
    Public FinalHeat As String = ""
    Public FinalCarNo As Integer
End Class

''' <summary>
''' One heat in the run order; Col and Row place it in the final layout.
''' </summary>
Public Class CRunSeqItem
    Public ClassID As Integer
    Public ClassName As String = ""
    Public HeatName As String = ""
    Public Col As Integer
    Public Row As Integer
End Class

Public Class EventInfoBasic
    Public EventID As Integer
    Public EventName As String = ""
    Public EventFirstDate As String = ""
End Class
