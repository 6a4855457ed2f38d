Option Strict On

Imports System.IO
Imports System.Media

''' <summary>
''' Plays a wave file or a wave image in memory and returns when it has been played. Errors are
''' left to the caller, which logs them.
''' </summary>
Public Module WavPlayer

    Public Sub PlayFileSync(ByVal pFileName As String)
        Using player As New SoundPlayer(pFileName)
            player.PlaySync()
        End Using
    End Sub

    Public Sub PlayBytesSync(ByVal pWavBytes As Byte())
        Using stream As New MemoryStream(pWavBytes), player As New SoundPlayer(stream)
            player.PlaySync()
        End Using
    End Sub

End Module
