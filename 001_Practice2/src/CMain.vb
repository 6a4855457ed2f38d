''' <summary>
''' Forwards the main-list, session, lap, class-count, date, best-list, driver-history, signal and
''' TP-list queries to FormMain.mDecoder.mDB_UI_ReadOnly, and the noise queries to
''' FormMain.mDecoder.mDB_Noise. It keeps no state of its own, so FormMain.mDecoder must be set
''' before any call.
''' </summary>
Public Class CMain

    ''' <summary>
    ''' The decoder's read-only database is fetched anew on each access, so a replacement of
    ''' mDB_UI_ReadOnly is picked up by the next call.
    ''' </summary>
    Private ReadOnly Property DbRead() As CDatabaseRead
        Get
            Return FormMain.mDecoder.mDB_UI_ReadOnly
        End Get
    End Property

    ''' <summary>
    ''' The Fill methods load rows into the table the caller passes in, while the Select methods
    ''' return a table.
    ''' </summary>
    Public Sub FillMainList(pDataTable As DataTable, pFilterKind As Integer, pClassName As String, pSince As String, pSecretMode As Boolean)
        DbRead.FillPracticeMainList(pDataTable, pFilterKind, pClassName, pSince, pSecretMode)
    End Sub

    Public Sub FillSessions(pDataTable As DataTable, pTpNo As String, pSince As String)
        DbRead.FillPracticeSessions(pDataTable, pTpNo, pSince)
    End Sub

    Public Sub FillLaps(pDataTable As DataTable, pSessionId As Integer)
        DbRead.FillPracticeLaps(pDataTable, pSessionId)
    End Sub

    Public Function SelectClassCounts(pSince As String, pDate As String, pExcludeEmpty As Boolean) As DataTable
        Return DbRead.SelectPracticeClassCounts(pSince, pDate, pExcludeEmpty)
    End Function

    Public Function SelectSessionDates(pDays As Integer) As DataTable
        Return DbRead.SelectSessionDates(pDays)
    End Function

    Public Function SelectBestList(pSince As String, pDate As String, pClassName As String, pSecretMode As Boolean) As DataTable
        Return DbRead.SelectPracticeBestList(pSince, pDate, pClassName, pSecretMode)
    End Function

    Public Function SelectDriverHistory(pTpNo As String, pSince As String, pDate As String) As DataTable
        Return DbRead.SelectPracticeDriverHistory(pTpNo, pSince, pDate)
    End Function

    Public Function SelectSignalStrength(pDate As String) As DataTable
        Return DbRead.SelectSignalStrength(pDate)
    End Function

    ''' <summary>
    ''' Noise queries bypass DbRead and go to the decoder's separate noise database.
    ''' </summary>
    Public Function SelectNoiseData(pDate As String) As DataTable
        Return FormMain.mDecoder.mDB_Noise.SelectNoiseData(pDate)
    End Function

    Public Function SelectNoiseDates(pDays As Integer) As DataTable
        Return FormMain.mDecoder.mDB_Noise.SelectNoiseDates(pDays)
    End Function

    Public Function SelectTPList() As DataTable
        Return DbRead.SelectTPList
    End Function

End Class
