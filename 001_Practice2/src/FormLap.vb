''' <summary>
''' Confirms deleting or restoring one lap. SetLap loads the lap through LapEdit and shows its
''' number and time with a message chosen by errFlg, and OK then deletes or undeletes that same lap,
''' so SetLap must be called first.
''' </summary>
Public Class FormLap

    Private mLapEdit As New LapEdit

    Public Sub New()

        ' この呼び出しは W Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub

    Public Sub SetLap(ByVal pSessionId As String, ByVal pLap As String)
        ' CInt throws if either string is not numeric.
        mLapEdit.getLapData(CInt(pSessionId), CInt(pLap))
        TextBoxLap.Text = mLapEdit.lap.ToString
        TextBoxLapTime.Text = mLapEdit.lapTime.ToString
        If mLapEdit.errFlg = 0 Then
            LabelMessage.Text = My.Resources.LapDeleteString1
        Else
            LabelMessage.Text = My.Resources.LapDeleteString2
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' This repeats the errFlg test from SetLap, so the action matches the message the user
        ' saw.
        If mLapEdit.errFlg = 0 Then
            mLapEdit.DeleteLap()
        Else
            mLapEdit.UnDeleteLap()
        End If
        Me.Close()
    End Sub

End Class
