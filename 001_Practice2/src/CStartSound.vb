Option Strict On

Imports System.Threading

''' <summary>
''' Start-order sounds: car numbers queued with SetSoundQ are spoken in order, one clip each
''' (wave\&lt;timeReadLang&gt;\numNNN_01.wav), on a thread of their own. PlayLeftCount counts the
''' queued numbers not yet played.
''' </summary>
Public Class CStartSound
    Private SoundQ As New Concurrent.ConcurrentQueue(Of String)
    Private _playLeftCount As Integer = 0
    Private PlayLock As New Object

    Public ReadOnly Property PlayLeftCount() As Integer
        Get
            Return Volatile.Read(_playLeftCount)
        End Get
    End Property

    Public Sub SetSoundQ(pSoundString As String)
        Interlocked.Increment(_playLeftCount)
        SoundQ.Enqueue(pSoundString)
    End Sub

    Public Sub ClearSoundQ()
        Dim message As String = Nothing
        While SoundQ.TryDequeue(message)
            Interlocked.Decrement(_playLeftCount)
        End While
    End Sub

    Public Sub PlayStartOrderSound()
        Dim playThread As New Thread(AddressOf PlaySoundT)
        playThread.IsBackground = True
        playThread.Start()
    End Sub

    Private Sub PlaySoundT()
        ' One thread plays at a time, so two calls cannot mix up the order.
        SyncLock PlayLock
            Dim message As String = Nothing
            While SoundQ.TryDequeue(message)
                Try
                    WavPlayer.PlayFileSync(System.Windows.Forms.Application.StartupPath & "\wave\" & My.Settings.timeReadLang & "\num" & CInt(message).ToString("000") & "_01.wav")
                Catch ex As Exception
                    Try
                        My.Computer.FileSystem.WriteAllText("Exception.log", Now.ToString() & " CStartSound.PlaySoundT " & ex.Message & vbCrLf, True, System.Text.Encoding.UTF8)
                    Catch
                    End Try
                Finally
                    Interlocked.Decrement(_playLeftCount)
                End Try
            End While
        End SyncLock
    End Sub

End Class
