' Collects integer noise samples in memory and writes one summary row (time, average, minimum,
' maximum, count) to the password-protected SQLite file noise.db in the working directory. A row
' is written after every twelve samples and again on Shutdown. SetData updates the running
' statistics, Save writes them through OpenDB, a transaction and CloseDB, and Clear starts the
' next batch. The write and delete paths open and close the one shared connection themselves. The
' two query methods only make sure it is open and leave it open.
Imports System.Data.SQLite

Public Class CNoiseData
    Public Property DataCount As Integer
    Public Property DataMax As Integer
    Public Property DataMin As Integer
    Public Property DataSum As Integer
    Public Property DataLast As Integer
    Public Property DataAve As Integer

    ''' <summary>
    ''' Created once with the object and reused; OpenDB sets its connection string only while it is
    ''' not open.
    ''' </summary>
    Private _connection As SQLiteConnection = New SQLiteConnection

    Public Sub New()
        Me.Clear()
    End Sub

    Public ReadOnly Property Connection As SQLiteConnection
        Get
            Return _connection
        End Get
    End Property

    Public Sub Dispose()
        _connection.Dispose()

    End Sub

    Public Sub Save()
        Me.WriteData()
    End Sub

    Public Sub OpenDB()

        ' OpenDB does nothing on an already open connection, which lets CreateTables call it
        ' safely mid-setup.
        If Me.Connection.State <> ConnectionState.Open Then
            If IO.File.Exists("noise.db") Then
                Me.Connection.ConnectionString = "Version=3;Data Source=noise.db;New=False;Compress=True;Pooling=True;Password=YOUR_DB_PASSWORD;"
                Me.Connection.SetPassword("YOUR_DB_PASSWORD")
                Me.Connection.Open()
            Else
                ' When the file is missing it is opened with New=True and the noise_data table is
                ' then built.
                Me.Connection.ConnectionString = "Version=3;Data Source=noise.db;New=True;Compress=True;Pooling=True;Password=YOUR_DB_PASSWORD;"
                Me.Connection.SetPassword("YOUR_DB_PASSWORD")
                Me.Connection.Open()
                ' CreateTables closes the connection again before it returns, so it is opened
                ' once more for the caller.
                Me.CreateTables()
                Me.Connection.Open()
            End If
        End If
    End Sub

    Public Sub CloseDB()
        If _connection.State = ConnectionState.Open Then
            _connection.Close()
        End If
    End Sub

    Public Sub TrStart()
        Using cmd As SQLiteCommand = Me.Connection.CreateCommand()
            cmd.CommandText = "BEGIN;"
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub TrCommit()
        Using cmd As SQLiteCommand = Me.Connection.CreateCommand()
            cmd.CommandText = "COMMIT;"
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub CheckDB()
        OpenDB()
        CloseDB()
    End Sub

    Private Sub CreateTables()
        Me.OpenDB()

        Using cmd As SQLiteCommand = Me.Connection.CreateCommand()
            cmd.CommandText = "create table noise_data(log_time text, ave integer, min integer, max integer, cnt integer)"
            cmd.ExecuteNonQuery()
        End Using

        Me.CloseDB()
    End Sub

    Private Sub WriteData()
        Me.OpenDB()
        Me.TrStart()

        ' Stored as sortable text, which the date() filters in the query methods depend on.
        Dim sNow As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
        Using cmd As SQLiteCommand = Me.Connection.CreateCommand()
            cmd.CommandText = "insert into noise_data values(@log_time, @ave, @min, @max, @cnt)"
            cmd.Parameters.AddWithValue("@log_time", sNow)
            cmd.Parameters.AddWithValue("@ave", Me.DataAve)
            cmd.Parameters.AddWithValue("@min", Me.DataMin)
            cmd.Parameters.AddWithValue("@max", Me.DataMax)
            cmd.Parameters.AddWithValue("@cnt", Me.DataCount)
            cmd.ExecuteNonQuery()
        End Using

        Me.TrCommit()
        Me.CloseDB()
    End Sub

    Public Sub Clear()
        Me.DataCount = 0
        Me.DataMax = 0
        Me.DataMin = 0
        Me.DataSum = 0
        Me.DataAve = 0
    End Sub

    Private Sub EnsureOpen()
        If _connection.State <> ConnectionState.Open Then
            OpenDB()
        End If
    End Sub

    ' noise_dataの中身をすべて取得し、DataTableとして返す
    Public Function SelectNoiseData(ByVal pDate As String) As DataTable
        ' 接続状態の保証
        EnsureOpen()

        Dim tmpDataTable As New DataTable
        Using cmd As SQLiteCommand = _connection.CreateCommand
            ' With no date, log_time is compared as text with today's date string; today's entries
            ' extend that string with a time, so they sort after it and are returned.
            If pDate = "" Then
                cmd.CommandText = "select log_time, max, min, ave, cnt from noise_data where log_time > date('now', 'localtime') order by log_time"
            Else
                ' Otherwise pDate must be in yyyy-MM-dd form to equal date(log_time).
                cmd.CommandText = "select log_time, max, min, ave, cnt from noise_data where date(log_time) = @log_date order by log_time"
                cmd.Parameters.AddWithValue("@log_date", pDate)
            End If
            Using da As New SQLiteDataAdapter(cmd)
                da.Fill(tmpDataTable)
            End Using
        End Using
        Return tmpDataTable
    End Function

    Public Function SelectNoiseDates(ByVal pDays As Integer) As DataTable
        ' 接続状態の保証
        EnsureOpen()

        Dim tmpDataTable As New DataTable
        Using cmd As SQLiteCommand = _connection.CreateCommand
            ' For pDays = 7 the bound is today minus seven days and the test is strict, so the
            ' result holds one row per date for today and the six days before, with each date's
            ' row count.
            cmd.CommandText = "select date(log_time) l_date, count(*) from noise_data where date(log_time) > date('now','localtime', '-' || @days || ' days')  group by date(log_time)"
            cmd.Parameters.AddWithValue("@days", pDays)
            Using da As New SQLiteDataAdapter(cmd)
                da.Fill(tmpDataTable)
            End Using
        End Using
        Return tmpDataTable
    End Function

    Public Sub SetData(ByRef pValue As Integer)
        ' The first sample of a batch seeds both extremes, so the zeroes left by Clear never act
        ' as a minimum or maximum.
        If Me.DataCount = 0 Then
            Me.DataMax = pValue
            Me.DataMin = pValue
        End If

        Me.DataCount = Me.DataCount + 1
        Me.DataSum = Me.DataSum + pValue
        Me.DataLast = pValue
        If pValue > Me.DataMax Then
            Me.DataMax = pValue
        End If
        If pValue < Me.DataMin Then
            Me.DataMin = pValue
        End If

        ' Division is floating point and CInt rounds half to even: a sum of 25 over 2 samples
        ' gives 12.5, stored as 12.
        Me.DataAve = CInt(Me.DataSum / Me.DataCount)

        ' After the twelfth sample the batch becomes one row and counting restarts.
        If Me.DataCount >= 12 Then
            Me.Save()
            Me.Clear()
        End If

    End Sub

    Public Sub Shutdown()
        ' An empty batch writes no row.
        If Me.DataCount > 0 Then
            Me.Save()
            Me.Clear()
        End If
        Me.CloseDB()
    End Sub

    Public Sub BackupNoiseData()
        ' Noise DBのバックアップ（複製）を作成する
        Me.CloseDB()
        If IO.File.Exists("noise.db") Then
            ' The copy name carries the time to the second, and File.Copy without overwrite throws
            ' if that name already exists.
            IO.File.Copy("noise.db", "noise" & DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".db")
        End If
    End Sub

    Public Sub DeleteAllNoiseData()
        ' すべてのノイズデータを削除する
        Me.OpenDB()
        Me.TrStart()

        Using cmd As SQLiteCommand = Me.Connection.CreateCommand()
            cmd.CommandText = "delete from noise_data"
            cmd.ExecuteNonQuery()
        End Using

        Me.TrCommit()

        ' VACUUM cannot run inside a transaction, so it follows the commit.
        Using cmd As SQLiteCommand = Me.Connection.CreateCommand()
            cmd.CommandText = "VACUUM"
            cmd.ExecuteNonQuery()
        End Using
        Me.CloseDB()
    End Sub

End Class
