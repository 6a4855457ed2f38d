<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTP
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
        Me.LabelTPNum = New System.Windows.Forms.Label()
        Me.TextBoxTPNum = New System.Windows.Forms.TextBox()
        Me.LabelDriverName = New System.Windows.Forms.Label()
        Me.TextBoxDriverName = New System.Windows.Forms.TextBox()
        Me.LabelDriverNameSub = New System.Windows.Forms.Label()
        Me.TextBoxDriverNameSub = New System.Windows.Forms.TextBox()
        Me.LabelTeam = New System.Windows.Forms.Label()
        Me.TextBoxTeam = New System.Windows.Forms.TextBox()
        Me.LabelClass = New System.Windows.Forms.Label()
        Me.TextBoxClass = New System.Windows.Forms.TextBox()
        Me.LabelMail = New System.Windows.Forms.Label()
        Me.TextBoxMail = New System.Windows.Forms.TextBox()
        Me.CheckBoxSecret = New System.Windows.Forms.CheckBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelTPNum
        '
        Me.LabelTPNum.Location = New System.Drawing.Point(12, 15)
        Me.LabelTPNum.Name = "LabelTPNum"
        Me.LabelTPNum.Size = New System.Drawing.Size(100, 20)
        Me.LabelTPNum.Text = "TP Num"
        '
        'TextBoxTPNum
        '
        Me.TextBoxTPNum.Location = New System.Drawing.Point(120, 12)
        Me.TextBoxTPNum.Name = "TextBoxTPNum"
        Me.TextBoxTPNum.ReadOnly = True
        Me.TextBoxTPNum.Size = New System.Drawing.Size(220, 20)
        '
        'LabelDriverName
        '
        Me.LabelDriverName.Location = New System.Drawing.Point(12, 43)
        Me.LabelDriverName.Name = "LabelDriverName"
        Me.LabelDriverName.Size = New System.Drawing.Size(100, 20)
        Me.LabelDriverName.Text = "Driver Name"
        '
        'TextBoxDriverName
        '
        Me.TextBoxDriverName.Location = New System.Drawing.Point(120, 40)
        Me.TextBoxDriverName.Name = "TextBoxDriverName"
        Me.TextBoxDriverName.Size = New System.Drawing.Size(220, 20)
        '
        'LabelDriverNameSub
        '
        Me.LabelDriverNameSub.Location = New System.Drawing.Point(12, 71)
        Me.LabelDriverNameSub.Name = "LabelDriverNameSub"
        Me.LabelDriverNameSub.Size = New System.Drawing.Size(100, 20)
        Me.LabelDriverNameSub.Text = "Sub Name"
        '
        'TextBoxDriverNameSub
        '
        Me.TextBoxDriverNameSub.Location = New System.Drawing.Point(120, 68)
        Me.TextBoxDriverNameSub.Name = "TextBoxDriverNameSub"
        Me.TextBoxDriverNameSub.Size = New System.Drawing.Size(220, 20)
        '
        'LabelTeam
        '
        Me.LabelTeam.Location = New System.Drawing.Point(12, 99)
        Me.LabelTeam.Name = "LabelTeam"
        Me.LabelTeam.Size = New System.Drawing.Size(100, 20)
        Me.LabelTeam.Text = "Team"
        '
        'TextBoxTeam
        '
        Me.TextBoxTeam.Location = New System.Drawing.Point(120, 96)
        Me.TextBoxTeam.Name = "TextBoxTeam"
        Me.TextBoxTeam.Size = New System.Drawing.Size(220, 20)
        '
        'LabelClass
        '
        Me.LabelClass.Location = New System.Drawing.Point(12, 127)
        Me.LabelClass.Name = "LabelClass"
        Me.LabelClass.Size = New System.Drawing.Size(100, 20)
        Me.LabelClass.Text = "Class"
        '
        'TextBoxClass
        '
        Me.TextBoxClass.Location = New System.Drawing.Point(120, 124)
        Me.TextBoxClass.Name = "TextBoxClass"
        Me.TextBoxClass.Size = New System.Drawing.Size(220, 20)
        '
        'LabelMail
        '
        Me.LabelMail.Location = New System.Drawing.Point(12, 155)
        Me.LabelMail.Name = "LabelMail"
        Me.LabelMail.Size = New System.Drawing.Size(100, 20)
        Me.LabelMail.Text = "Mail Address"
        '
        'TextBoxMail
        '
        Me.TextBoxMail.Location = New System.Drawing.Point(120, 152)
        Me.TextBoxMail.Name = "TextBoxMail"
        Me.TextBoxMail.Size = New System.Drawing.Size(220, 20)
        '
        'CheckBoxSecret
        '
        Me.CheckBoxSecret.Location = New System.Drawing.Point(120, 180)
        Me.CheckBoxSecret.Name = "CheckBoxSecret"
        Me.CheckBoxSecret.Size = New System.Drawing.Size(220, 20)
        Me.CheckBoxSecret.Text = "Secret"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(184, 212)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(265, 212)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Text = "Cancel"
        '
        'FormTP
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(354, 247)
        Me.Controls.Add(Me.LabelTPNum)
        Me.Controls.Add(Me.TextBoxTPNum)
        Me.Controls.Add(Me.LabelDriverName)
        Me.Controls.Add(Me.TextBoxDriverName)
        Me.Controls.Add(Me.LabelDriverNameSub)
        Me.Controls.Add(Me.TextBoxDriverNameSub)
        Me.Controls.Add(Me.LabelTeam)
        Me.Controls.Add(Me.TextBoxTeam)
        Me.Controls.Add(Me.LabelClass)
        Me.Controls.Add(Me.TextBoxClass)
        Me.Controls.Add(Me.LabelMail)
        Me.Controls.Add(Me.TextBoxMail)
        Me.Controls.Add(Me.CheckBoxSecret)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTP"
        Me.Text = "Driver"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelTPNum As System.Windows.Forms.Label
    Friend WithEvents TextBoxTPNum As System.Windows.Forms.TextBox
    Friend WithEvents LabelDriverName As System.Windows.Forms.Label
    Friend WithEvents TextBoxDriverName As System.Windows.Forms.TextBox
    Friend WithEvents LabelDriverNameSub As System.Windows.Forms.Label
    Friend WithEvents TextBoxDriverNameSub As System.Windows.Forms.TextBox
    Friend WithEvents LabelTeam As System.Windows.Forms.Label
    Friend WithEvents TextBoxTeam As System.Windows.Forms.TextBox
    Friend WithEvents LabelClass As System.Windows.Forms.Label
    Friend WithEvents TextBoxClass As System.Windows.Forms.TextBox
    Friend WithEvents LabelMail As System.Windows.Forms.Label
    Friend WithEvents TextBoxMail As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxSecret As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
