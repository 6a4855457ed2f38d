Imports System.Windows.Forms

''' <summary>
''' Board settings: track name, speed unit, track length and the added column. OK saves them to
''' My.Settings; Cancel leaves them as they were.
''' </summary>
Public Class DialogConfig

    Private Sub DialogConfig_Load(sender As Object, e As EventArgs) Handles Me.Load
        TextBoxTrackName.Text = My.Settings.TrackName
        ComboBoxSpeedUnit.SelectedIndex = My.Settings.SpeedUnit
        NumericUpDownTrackLength.Value = My.Settings.TrackLength
        ComboBoxAddInfo.SelectedIndex = My.Settings.AddInfo
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        My.Settings.TrackName = TextBoxTrackName.Text
        My.Settings.SpeedUnit = ComboBoxSpeedUnit.SelectedIndex
        My.Settings.TrackLength = CInt(NumericUpDownTrackLength.Value)
        My.Settings.AddInfo = ComboBoxAddInfo.SelectedIndex
        My.Settings.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
