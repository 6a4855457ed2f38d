Partial Class FormMain
    Inherits System.Windows.Forms.Form


    Friend WithEvents LabelBestLap20 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime20 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLap20 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelBestLap11 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime11 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLap11 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelBestLap13 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime13 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLap13 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelBestLap15 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime15 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLap15 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelBestLap17 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime17 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLap17 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelBestLap19 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime19 As Global.System.Windows.Forms.Label
    Friend WithEvents LabelLap19 As Global.System.Windows.Forms.Label
    Friend WithEvents ContextMenuStripConfig As Global.System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConfigToolStripMenuItem As Global.System.Windows.Forms.ToolStripMenuItem
End Class
