' Lets the application restart itself. StartNewInstance launches a second copy of the running
' executable and passes it the current process ID after "/restart:". The new copy calls
' WaitForPrevProcessIfRestarted at startup, finds that argument and blocks until the old process
' exits or the timeout passes. Both methods swallow every exception, so a failed launch or a
' malformed argument goes unnoticed by the caller.
Imports System.Diagnostics

''' <summary>
''' 起動フォルダを書き込み可能なフォルダに変更したことによる
''' アップデート不能問題を解消するためのヘルパークラス
''' </summary>
''' <remarks></remarks>
Public Module AppRestartHelper

    ' プロセスIDを埋め込む引数
    Public Const RestartArgPrefix As String = "/restart:"

    ' AppRestartHelperの起動をしているフラグ
    Public RestartInProgress As Boolean = False

    ''' <summary>
    ''' 新しいインスタンスを起動する
    ''' </summary>
    ''' <remarks>起動元プロセスのIDを引数に渡すことで、新しいプロセスの起動が完了するまで元プロセスを終了させない</remarks>
    Public Sub StartNewInstance()
        Try
            Dim previousPid As Integer
            ' 起動元プロセスのIDを引数に渡す
            previousPid = Process.GetCurrentProcess().Id
            ' Process.Start does not wait for the child; for process ID 1234 the child receives
            ' the single argument "/restart:1234".
            Process.Start(Application.ExecutablePath, RestartArgPrefix & previousPid.ToString())
        Catch ex As Exception
            ' ここに失敗する場合更新はできないようしておく必要があります。
        End Try
    End Sub

    ''' <summary>
    ''' 起動元プロセスの終了を待機する
    ''' </summary>
    ''' <remarks>OS再起動の場合は起動された段階で既に終了しているので待機も不要です。</remarks>
    Public Sub WaitForPrevProcessIfRestarted(Optional ByVal pTimeoutMsec As Integer = 20000)
        Try
            For Each arg In Environment.GetCommandLineArgs()
                If (arg.StartsWith(RestartArgPrefix)) Then
                    Dim previousPid As Integer
                    previousPid = CInt(arg.Substring(RestartArgPrefix.Length))

                    Try
                        ' 起動元プロセスが終了するまで待機
                        Using previousProcess As Process = Process.GetProcessById(previousPid)
                            previousProcess.WaitForExit(pTimeoutMsec)
                        End Using
                    Catch ex As ArgumentException
                        ' 既に終了している場合発生します
                    End Try
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' 特に何もしない
        End Try
    End Sub

End Module
