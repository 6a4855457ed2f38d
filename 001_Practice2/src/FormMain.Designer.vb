<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
        Me.components = New System.ComponentModel.Container()
        Me.TimerDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DriverListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportDriverListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LapMailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupLapDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteAllLapDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteOldLapDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupNoiseDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteNoiseDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PassCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LabelLicense = New System.Windows.Forms.Label()
        Me.LabelDecoder = New System.Windows.Forms.Label()
        Me.LabelMarquee = New System.Windows.Forms.Label()
        Me.ListBoxPass = New System.Windows.Forms.ListBox()
        Me.DataGridViewMain = New System.Windows.Forms.DataGridView()
        Me.DataGridViewSessions = New System.Windows.Forms.DataGridView()
        Me.DataGridViewLaps = New System.Windows.Forms.DataGridView()
        CType(Me.DataGridViewMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewSessions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewLaps, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimerDisplay
        '
        Me.TimerDisplay.Interval = 500
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(994, 24)
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DriverListToolStripMenuItem, Me.ImportDriverListToolStripMenuItem, Me.LapMailToolStripMenuItem, Me.BackupLapDataToolStripMenuItem, Me.DeleteAllLapDataToolStripMenuItem, Me.DeleteOldLapDataToolStripMenuItem, Me.BackupNoiseDataToolStripMenuItem, Me.DeleteNoiseDataToolStripMenuItem, Me.PassCodeToolStripMenuItem, Me.RestartToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Text = "Menu"
        '
        'DriverListToolStripMenuItem
        '
        Me.DriverListToolStripMenuItem.Name = "DriverListToolStripMenuItem"
        Me.DriverListToolStripMenuItem.Text = "Driver List"
        '
        'ImportDriverListToolStripMenuItem
        '
        Me.ImportDriverListToolStripMenuItem.Name = "ImportDriverListToolStripMenuItem"
        Me.ImportDriverListToolStripMenuItem.Text = "Import Driver List..."
        '
        'LapMailToolStripMenuItem
        '
        Me.LapMailToolStripMenuItem.Name = "LapMailToolStripMenuItem"
        Me.LapMailToolStripMenuItem.Text = "Lap Mail (selected session)"
        '
        'BackupLapDataToolStripMenuItem
        '
        Me.BackupLapDataToolStripMenuItem.Name = "BackupLapDataToolStripMenuItem"
        Me.BackupLapDataToolStripMenuItem.Text = "Back Up Lap Data"
        '
        'DeleteAllLapDataToolStripMenuItem
        '
        Me.DeleteAllLapDataToolStripMenuItem.Name = "DeleteAllLapDataToolStripMenuItem"
        Me.DeleteAllLapDataToolStripMenuItem.Text = "Delete All Lap Data"
        '
        'DeleteOldLapDataToolStripMenuItem
        '
        Me.DeleteOldLapDataToolStripMenuItem.Name = "DeleteOldLapDataToolStripMenuItem"
        Me.DeleteOldLapDataToolStripMenuItem.Text = "Delete Old Lap Data..."
        '
        'BackupNoiseDataToolStripMenuItem
        '
        Me.BackupNoiseDataToolStripMenuItem.Name = "BackupNoiseDataToolStripMenuItem"
        Me.BackupNoiseDataToolStripMenuItem.Text = "Back Up Noise Data"
        '
        'DeleteNoiseDataToolStripMenuItem
        '
        Me.DeleteNoiseDataToolStripMenuItem.Name = "DeleteNoiseDataToolStripMenuItem"
        Me.DeleteNoiseDataToolStripMenuItem.Text = "Delete Noise Data"
        '
        'PassCodeToolStripMenuItem
        '
        Me.PassCodeToolStripMenuItem.Name = "PassCodeToolStripMenuItem"
        Me.PassCodeToolStripMenuItem.Text = "Pass Code..."
        '
        'RestartToolStripMenuItem
        '
        Me.RestartToolStripMenuItem.Name = "RestartToolStripMenuItem"
        Me.RestartToolStripMenuItem.Text = "Restart"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'LabelLicense
        '
        Me.LabelLicense.Location = New System.Drawing.Point(790, 30)
        Me.LabelLicense.Name = "LabelLicense"
        Me.LabelLicense.Size = New System.Drawing.Size(190, 60)
        '
        'LabelDecoder
        '
        Me.LabelDecoder.Location = New System.Drawing.Point(12, 30)
        Me.LabelDecoder.Name = "LabelDecoder"
        Me.LabelDecoder.Size = New System.Drawing.Size(760, 20)
        '
        'LabelMarquee
        '
        Me.LabelMarquee.BackColor = System.Drawing.Color.Black
        Me.LabelMarquee.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!)
        Me.LabelMarquee.Location = New System.Drawing.Point(12, 55)
        Me.LabelMarquee.Name = "LabelMarquee"
        Me.LabelMarquee.Size = New System.Drawing.Size(760, 65)
        '
        'ListBoxPass
        '
        Me.ListBoxPass.Location = New System.Drawing.Point(790, 130)
        Me.ListBoxPass.Name = "ListBoxPass"
        Me.ListBoxPass.Size = New System.Drawing.Size(190, 250)
        '
        'DataGridViewMain
        '
        Me.DataGridViewMain.AllowUserToAddRows = False
        Me.DataGridViewMain.AllowUserToDeleteRows = False
        Me.DataGridViewMain.Location = New System.Drawing.Point(12, 130)
        Me.DataGridViewMain.MultiSelect = False
        Me.DataGridViewMain.Name = "DataGridViewMain"
        Me.DataGridViewMain.ReadOnly = True
        Me.DataGridViewMain.RowHeadersVisible = False
        Me.DataGridViewMain.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewMain.Size = New System.Drawing.Size(760, 250)
        '
        'DataGridViewSessions
        '
        Me.DataGridViewSessions.AllowUserToAddRows = False
        Me.DataGridViewSessions.AllowUserToDeleteRows = False
        Me.DataGridViewSessions.Location = New System.Drawing.Point(12, 390)
        Me.DataGridViewSessions.MultiSelect = False
        Me.DataGridViewSessions.Name = "DataGridViewSessions"
        Me.DataGridViewSessions.ReadOnly = True
        Me.DataGridViewSessions.RowHeadersVisible = False
        Me.DataGridViewSessions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewSessions.Size = New System.Drawing.Size(480, 250)
        '
        'DataGridViewLaps
        '
        Me.DataGridViewLaps.AllowUserToAddRows = False
        Me.DataGridViewLaps.AllowUserToDeleteRows = False
        Me.DataGridViewLaps.Location = New System.Drawing.Point(500, 390)
        Me.DataGridViewLaps.MultiSelect = False
        Me.DataGridViewLaps.Name = "DataGridViewLaps"
        Me.DataGridViewLaps.ReadOnly = True
        Me.DataGridViewLaps.RowHeadersVisible = False
        Me.DataGridViewLaps.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewLaps.Size = New System.Drawing.Size(480, 250)
        '
        'FormMain
        '
        Me.ClientSize = New System.Drawing.Size(994, 652)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Controls.Add(Me.LabelLicense)
        Me.Controls.Add(Me.LabelDecoder)
        Me.Controls.Add(Me.LabelMarquee)
        Me.Controls.Add(Me.ListBoxPass)
        Me.Controls.Add(Me.DataGridViewMain)
        Me.Controls.Add(Me.DataGridViewSessions)
        Me.Controls.Add(Me.DataGridViewLaps)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "FormMain"
        Me.Text = "Practice"
        CType(Me.DataGridViewMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewSessions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewLaps, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TimerDisplay As System.Windows.Forms.Timer
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DriverListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportDriverListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LapMailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackupLapDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllLapDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteOldLapDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackupNoiseDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteNoiseDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PassCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelLicense As System.Windows.Forms.Label
    Friend WithEvents LabelDecoder As System.Windows.Forms.Label
    Friend WithEvents LabelMarquee As System.Windows.Forms.Label
    Friend WithEvents ListBoxPass As System.Windows.Forms.ListBox
    Friend WithEvents DataGridViewMain As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewSessions As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewLaps As System.Windows.Forms.DataGridView
End Class
