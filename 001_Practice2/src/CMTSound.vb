' Wraps two sound players and holds back new sounds while either one is busy. Mute is true while
' mStartSound still has plays left or mTimeSound reports playback underway. Most Play methods drop
' their request while Mute is true, so sounds do not overlap. The queue setters and
' PlayStartOrderSound are not gated.
Option Strict On

Imports System.Threading
Public Class CMTSound
    Public ReadOnly Property Mute() As Boolean
        Get
            Dim mute1 As Boolean = False
            If mStartSound.PlayLeftCount > 0 Then
                mute1 = True
            End If

            If mTimeSound.NowPlay Then
                mute1 = True
            End If
            Return mute1

        End Get

    End Property
    Private mTimeSound As New CTimeSound
    Private mStartSound As New CStartSound


    Sub New()

    End Sub
    Public Sub SetTimeSoundQ(pSoundString As String)
        mTimeSound.SetSoundQ(pSoundString)
    End Sub
    Public Sub PlayStartOrderSound()
        mStartSound.PlayStartOrderSound()
    End Sub

    Public Sub ClearStartOrderSoundQ()
        ' While a sound is playing, this call does nothing and the start-order queue keeps its
        ' entries.
        If Not Mute Then
            mStartSound.ClearSoundQ()
        End If
    End Sub
    Public Sub SetStartOrderSoundQ(pSoundString As String)
        mStartSound.SetSoundQ(pSoundString)
    End Sub

    Public Sub PlayStartSound()
        If Not Mute Then
            mTimeSound.PlayStartSound()
        End If
    End Sub
    Public Sub PlayPassSound()
        If Not Mute Then
            mTimeSound.PlayPassSound()
        End If
    End Sub
    Public Sub PlayBeepSound()
        If Not Mute Then
            mTimeSound.PlayBeepSound()
        End If
    End Sub
    Public Sub PlayTrackOpen()
        If Not Mute Then
            mTimeSound.PlayTrackOpen()
        End If

    End Sub

    Public Sub PlayStartHorn()
        If Not Mute Then
            mTimeSound.PlayStartHorn()
        End If
    End Sub

    Public Sub PlayStartHorn2()
        If Not Mute Then

            mTimeSound.PlayStartHorn2()
        End If
    End Sub

    Public Sub PlayStartHorn3()
        If Not Mute Then
            mTimeSound.PlayStartHorn3()
        End If
    End Sub

    Public Sub PlayStartHorn3Countdown()
        ' Polls every 100 ms, for up to 5 seconds, for Mute to end, then plays even if still
        ' muted. The countdown plays synchronously, so the caller is blocked for the wait plus the
        ' clip.
        Dim endTime As Date = Now.AddSeconds(5)
        While (Mute And Now < endTime)
            Thread.Sleep(100)
        End While
        mTimeSound.PlayStartHorn3CountDown()
    End Sub

    Public Sub PlayTimeUp()
        If Not Mute Then
            mTimeSound.PlayTimeUp()
        End If
    End Sub
    Public Sub SayMinToGo(pLapTime As String)
        If Not Mute Then
            ' CDbl parses with the current culture and throws on a non-numeric string.
            mTimeSound.SayMinToGo(CDbl(pLapTime))
        End If
    End Sub


End Class
