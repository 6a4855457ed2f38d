''' <summary>
''' Loads one lap of a session for editing and marks it deleted or restored by setting its error
''' flag through the pass-data database.
''' </summary>
Public Class LapEdit
    Public Property sessionID As Integer
    Public Property lap As Integer
    Public Property lapTime As Double
    Public Property errFlg As Integer
    Public Sub New()

    End Sub

    Public Sub getLapData(ByVal pSessionID As Integer, ByVal pLap As Integer)
        Dim tmp As DataTable = FormMain.mDecoder.mDB_UI_ReadOnly.SelectLapData(pSessionID, pLap)
        If tmp.Rows.Count > 0 Then
            _sessionID = CInt(tmp.Rows(0)("session_id"))
            _lap = CInt(tmp.Rows(0)("lap"))
            ' lap_time is read in milliseconds and kept in seconds: 65432 becomes 65.432.
            _lapTime = CDbl(tmp.Rows(0)("lap_time") / 1000)
            _errFlg = CInt(tmp.Rows(0)("error_flg"))
        Else
            _sessionID = 0
            _lap = 0
            _lapTime = 0
            _errFlg = 0
        End If
        tmp.Dispose()
    End Sub

    Public Sub DeleteLap()
        ' Uses the IDs filled in by getLapData, which must run first.
        FormMain.mDecoder.mDB_PassData.UpdateLapErrorAndRecalc(_sessionID, _lap, 1)
    End Sub

    Public Sub UnDeleteLap()
        FormMain.mDecoder.mDB_PassData.UpdateLapErrorAndRecalc(_sessionID, _lap, 0)
    End Sub

End Class
