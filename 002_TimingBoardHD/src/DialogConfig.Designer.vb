<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LabelTrackName = New System.Windows.Forms.Label()
        Me.TextBoxTrackName = New System.Windows.Forms.TextBox()
        Me.LabelSpeedUnit = New System.Windows.Forms.Label()
        Me.ComboBoxSpeedUnit = New System.Windows.Forms.ComboBox()
        Me.LabelTrackLength = New System.Windows.Forms.Label()
        Me.NumericUpDownTrackLength = New System.Windows.Forms.NumericUpDown()
        Me.LabelAddInfo = New System.Windows.Forms.Label()
        Me.ComboBoxAddInfo = New System.Windows.Forms.ComboBox()
        CType(Me.NumericUpDownTrackLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelTrackName
        '
        Me.LabelTrackName.Location = New System.Drawing.Point(12, 15)
        Me.LabelTrackName.Size = New System.Drawing.Size(110, 20)
        Me.LabelTrackName.Text = "Track Name"
        '
        'TextBoxTrackName
        '
        Me.TextBoxTrackName.Location = New System.Drawing.Point(130, 12)
        Me.TextBoxTrackName.Name = "TextBoxTrackName"
        Me.TextBoxTrackName.Size = New System.Drawing.Size(220, 20)
        '
        'LabelSpeedUnit
        '
        Me.LabelSpeedUnit.Location = New System.Drawing.Point(12, 45)
        Me.LabelSpeedUnit.Size = New System.Drawing.Size(110, 20)
        Me.LabelSpeedUnit.Text = "Speed Unit"
        '
        'ComboBoxSpeedUnit
        '
        Me.ComboBoxSpeedUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSpeedUnit.Items.AddRange(New Object() {"km/h", "MPH"})
        Me.ComboBoxSpeedUnit.Location = New System.Drawing.Point(130, 42)
        Me.ComboBoxSpeedUnit.Name = "ComboBoxSpeedUnit"
        Me.ComboBoxSpeedUnit.Size = New System.Drawing.Size(120, 21)
        '
        'LabelTrackLength
        '
        Me.LabelTrackLength.Location = New System.Drawing.Point(12, 75)
        Me.LabelTrackLength.Size = New System.Drawing.Size(110, 20)
        Me.LabelTrackLength.Text = "Track Length (m)"
        '
        'NumericUpDownTrackLength
        '
        Me.NumericUpDownTrackLength.Location = New System.Drawing.Point(130, 72)
        Me.NumericUpDownTrackLength.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumericUpDownTrackLength.Name = "NumericUpDownTrackLength"
        Me.NumericUpDownTrackLength.Size = New System.Drawing.Size(120, 20)
        '
        'LabelAddInfo
        '
        Me.LabelAddInfo.Location = New System.Drawing.Point(12, 105)
        Me.LabelAddInfo.Size = New System.Drawing.Size(110, 20)
        Me.LabelAddInfo.Text = "Added Column"
        '
        'ComboBoxAddInfo
        '
        Me.ComboBoxAddInfo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAddInfo.Items.AddRange(New Object() {"Ave Lap", "Cont 3 Best", "Speed"})
        Me.ComboBoxAddInfo.Location = New System.Drawing.Point(130, 102)
        Me.ComboBoxAddInfo.Name = "ComboBoxAddInfo"
        Me.ComboBoxAddInfo.Size = New System.Drawing.Size(120, 21)
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(194, 140)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(275, 140)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Cancel"
        '
        'DialogConfig
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(364, 176)
        Me.Controls.Add(Me.LabelTrackName)
        Me.Controls.Add(Me.TextBoxTrackName)
        Me.Controls.Add(Me.LabelSpeedUnit)
        Me.Controls.Add(Me.ComboBoxSpeedUnit)
        Me.Controls.Add(Me.LabelTrackLength)
        Me.Controls.Add(Me.NumericUpDownTrackLength)
        Me.Controls.Add(Me.LabelAddInfo)
        Me.Controls.Add(Me.ComboBoxAddInfo)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Config"
        CType(Me.NumericUpDownTrackLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LabelTrackName As System.Windows.Forms.Label
    Friend WithEvents TextBoxTrackName As System.Windows.Forms.TextBox
    Friend WithEvents LabelSpeedUnit As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSpeedUnit As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTrackLength As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownTrackLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelAddInfo As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAddInfo As System.Windows.Forms.ComboBox

End Class
