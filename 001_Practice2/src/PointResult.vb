''' <summary>
''' Holds one entrant's per-round points, laps and race times, plus totals and best values, for an
''' event and class. Two results are equal when their TpN strings match.
''' </summary>
Public Class PointResult
    Implements IEquatable(Of PointResult)

    Public EventID As Integer
    Public ClassID As Integer
    Public RoundCd As Integer
    Public TpN As String
    Private maxRound As Integer = 10
    ''' <summary>
    ''' maxRound is initialised first, so each array has bounds 0 to 11, twelve elements.
    ''' </summary>
    Public Point As Integer() = New Integer(maxRound + 1) {}
    Public Laps As Integer() = New Integer(maxRound + 1) {}
    Public RaceTime As Integer() = New Integer(maxRound + 1) {}
    Public ValidPoint As Integer() = New Integer(maxRound + 1) {}
    Public TotalPoint As Integer() = New Integer(maxRound + 1) {}
    Public BestRound As Integer() = New Integer(maxRound + 1) {}
    Public BestLaps As Integer() = New Integer(maxRound + 1) {}
    Public BestRaceTime As Integer() = New Integer(maxRound + 1) {}

    Public Overloads Function Equals(ByVal other As PointResult) As Boolean Implements IEquatable(Of PointResult).Equals
        If other Is Nothing Then
            Return False
        Else
            Return TpN.Equals(other.TpN)
        End If
    End Function

End Class
