''' <summary>
''' Registers a driver for one transponder. The secret flag can only be changed in admin mode.
''' </summary>
Public Class FormTP

    ''' <summary>
    ''' Edits one transponder's TPInfo. SetTPNum loads it into the boxes and must run before
    ''' ShowDialog, and OK writes the edited fields back through saveTPInfo. mAdminMode is false
    ''' unless the caller sets it; it enables the secret box when the form is shown and is checked
    ''' again on save, so outside admin mode HideData keeps its loaded value.
    ''' </summary>
    Public mAdminMode As Boolean = False
    Private mTPInfo As New TPInfo

    Public Sub SetTPNum(ByVal pTPNum As String)
        mTPInfo.getTPinfo(pTPNum)
        With mTPInfo
            TextBoxTPNum.Text = .TPNum
            TextBoxDriverName.Text = .DriverName
            TextBoxDriverNameSub.Text = .DriverNameSub
            TextBoxTeam.Text = .TeamName
            TextBoxClass.Text = .ClassName
            TextBoxMail.Text = .MailAddress
            ' Only a HideData of 1 shows as checked; any other value shows unchecked.
            CheckBoxSecret.Checked = (.HideData = 1)
        End With
    End Sub

    Private Sub FormTP_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CheckBoxSecret.Enabled = mAdminMode
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        With mTPInfo
            .DriverName = TextBoxDriverName.Text
            .DriverNameSub = TextBoxDriverNameSub.Text
            .TeamName = TextBoxTeam.Text
            .ClassName = TextBoxClass.Text
            .MailAddress = TextBoxMail.Text
            If mAdminMode Then
                .HideData = If(CheckBoxSecret.Checked, 1, 0)
            End If
            .saveTPInfo()
        End With
        ' OK tells the caller to refresh its lists.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
