<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Private components As ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBoxTitle = New System.Windows.Forms.GroupBox()
        Me.ContextMenuStripConfig = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConfigToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LabelTime = New System.Windows.Forms.Label()
        Me.LabelClassName = New System.Windows.Forms.Label()
        Me.TimerTime = New System.Windows.Forms.Timer(Me.components)
        Me.LabelName = New System.Windows.Forms.Label()
        Me.LabelLap = New System.Windows.Forms.Label()
        Me.LabelBestLap = New System.Windows.Forms.Label()
        Me.LabelBestC3Lap = New System.Windows.Forms.Label()
        Me.PictureBoxBar = New System.Windows.Forms.PictureBox()
        Me.LabelName2 = New System.Windows.Forms.Label()
        Me.LabelLap2 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime2 = New System.Windows.Forms.Label()
        Me.LabelBestLap2 = New System.Windows.Forms.Label()
        Me.LabelBestLap1 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime1 = New System.Windows.Forms.Label()
        Me.LabelLap1 = New System.Windows.Forms.Label()
        Me.LabelName1 = New System.Windows.Forms.Label()
        Me.LabelBestLap3 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime3 = New System.Windows.Forms.Label()
        Me.LabelLap3 = New System.Windows.Forms.Label()
        Me.LabelName3 = New System.Windows.Forms.Label()
        Me.LabelBestLap4 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime4 = New System.Windows.Forms.Label()
        Me.LabelLap4 = New System.Windows.Forms.Label()
        Me.LabelName4 = New System.Windows.Forms.Label()
        Me.LabelBestLap5 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime5 = New System.Windows.Forms.Label()
        Me.LabelLap5 = New System.Windows.Forms.Label()
        Me.LabelName5 = New System.Windows.Forms.Label()
        Me.LabelBestLap6 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime6 = New System.Windows.Forms.Label()
        Me.LabelLap6 = New System.Windows.Forms.Label()
        Me.LabelName6 = New System.Windows.Forms.Label()
        Me.LabelBestLap7 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime7 = New System.Windows.Forms.Label()
        Me.LabelLap7 = New System.Windows.Forms.Label()
        Me.LabelName7 = New System.Windows.Forms.Label()
        Me.LabelBestLap8 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime8 = New System.Windows.Forms.Label()
        Me.LabelLap8 = New System.Windows.Forms.Label()
        Me.LabelName8 = New System.Windows.Forms.Label()
        Me.LabelBestLap9 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime9 = New System.Windows.Forms.Label()
        Me.LabelLap9 = New System.Windows.Forms.Label()
        Me.LabelName9 = New System.Windows.Forms.Label()
        Me.LabelBestLap10 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime10 = New System.Windows.Forms.Label()
        Me.LabelLap10 = New System.Windows.Forms.Label()
        Me.LabelName10 = New System.Windows.Forms.Label()
        Me.LabelPos10 = New System.Windows.Forms.Label()
        Me.LabelPos9 = New System.Windows.Forms.Label()
        Me.LabelPos8 = New System.Windows.Forms.Label()
        Me.LabelPos7 = New System.Windows.Forms.Label()
        Me.LabelPos6 = New System.Windows.Forms.Label()
        Me.LabelPos5 = New System.Windows.Forms.Label()
        Me.LabelPos4 = New System.Windows.Forms.Label()
        Me.LabelPos3 = New System.Windows.Forms.Label()
        Me.LabelPos1 = New System.Windows.Forms.Label()
        Me.LabelPos2 = New System.Windows.Forms.Label()
        Me.LabelPos = New System.Windows.Forms.Label()
        Me.LabelTeam10 = New System.Windows.Forms.Label()
        Me.LabelTeam9 = New System.Windows.Forms.Label()
        Me.LabelTeam8 = New System.Windows.Forms.Label()
        Me.LabelTeam7 = New System.Windows.Forms.Label()
        Me.LabelTeam6 = New System.Windows.Forms.Label()
        Me.LabelTeam5 = New System.Windows.Forms.Label()
        Me.LabelTeam4 = New System.Windows.Forms.Label()
        Me.LabelTeam3 = New System.Windows.Forms.Label()
        Me.LabelTeam1 = New System.Windows.Forms.Label()
        Me.LabelTeam2 = New System.Windows.Forms.Label()
        Me.LabelTeam = New System.Windows.Forms.Label()
        Me.PanelL03 = New System.Windows.Forms.Panel()
        Me.LabelClass3 = New System.Windows.Forms.Label()
        Me.PanelL07 = New System.Windows.Forms.Panel()
        Me.LabelClass5 = New System.Windows.Forms.Label()
        Me.PanelL09 = New System.Windows.Forms.Panel()
        Me.LabelClass7 = New System.Windows.Forms.Label()
        Me.PanelL11 = New System.Windows.Forms.Panel()
        Me.LabelClass9 = New System.Windows.Forms.Label()
        Me.LabelClass = New System.Windows.Forms.Label()
        Me.LabelClass4 = New System.Windows.Forms.Label()
        Me.LabelClass6 = New System.Windows.Forms.Label()
        Me.LabelClass8 = New System.Windows.Forms.Label()
        Me.LabelClass10 = New System.Windows.Forms.Label()
        Me.LabelClass2 = New System.Windows.Forms.Label()
        Me.LabelPos20 = New System.Windows.Forms.Label()
        Me.LabelPos19 = New System.Windows.Forms.Label()
        Me.LabelPos18 = New System.Windows.Forms.Label()
        Me.LabelPos17 = New System.Windows.Forms.Label()
        Me.LabelPos16 = New System.Windows.Forms.Label()
        Me.LabelPos15 = New System.Windows.Forms.Label()
        Me.LabelPos14 = New System.Windows.Forms.Label()
        Me.LabelPos13 = New System.Windows.Forms.Label()
        Me.LabelPos11 = New System.Windows.Forms.Label()
        Me.LabelPos12 = New System.Windows.Forms.Label()
        Me.PanelL13 = New System.Windows.Forms.Panel()
        Me.LabelName11 = New System.Windows.Forms.Label()
        Me.LabelBestLap11 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime11 = New System.Windows.Forms.Label()
        Me.LabelLap11 = New System.Windows.Forms.Label()
        Me.LabelClass11 = New System.Windows.Forms.Label()
        Me.LabelTeam11 = New System.Windows.Forms.Label()
        Me.PanelL14 = New System.Windows.Forms.Panel()
        Me.LabelName13 = New System.Windows.Forms.Label()
        Me.LabelBestLap13 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime13 = New System.Windows.Forms.Label()
        Me.LabelLap13 = New System.Windows.Forms.Label()
        Me.LabelClass13 = New System.Windows.Forms.Label()
        Me.LabelTeam13 = New System.Windows.Forms.Label()
        Me.PanelL15 = New System.Windows.Forms.Panel()
        Me.LabelName15 = New System.Windows.Forms.Label()
        Me.LabelBestLap15 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime15 = New System.Windows.Forms.Label()
        Me.LabelLap15 = New System.Windows.Forms.Label()
        Me.LabelClass15 = New System.Windows.Forms.Label()
        Me.LabelTeam15 = New System.Windows.Forms.Label()
        Me.PanelL17 = New System.Windows.Forms.Panel()
        Me.LabelName17 = New System.Windows.Forms.Label()
        Me.LabelBestLap17 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime17 = New System.Windows.Forms.Label()
        Me.LabelLap17 = New System.Windows.Forms.Label()
        Me.LabelClass17 = New System.Windows.Forms.Label()
        Me.LabelTeam17 = New System.Windows.Forms.Label()
        Me.PanelL19 = New System.Windows.Forms.Panel()
        Me.LabelName19 = New System.Windows.Forms.Label()
        Me.LabelBestLap19 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime19 = New System.Windows.Forms.Label()
        Me.LabelLap19 = New System.Windows.Forms.Label()
        Me.LabelClass19 = New System.Windows.Forms.Label()
        Me.LabelTeam19 = New System.Windows.Forms.Label()
        Me.LabelClass1 = New System.Windows.Forms.Label()
        Me.PanelL01 = New System.Windows.Forms.Panel()
        Me.LabelName12 = New System.Windows.Forms.Label()
        Me.LabelName14 = New System.Windows.Forms.Label()
        Me.LabelName16 = New System.Windows.Forms.Label()
        Me.LabelName18 = New System.Windows.Forms.Label()
        Me.LabelName20 = New System.Windows.Forms.Label()
        Me.LabelTeam12 = New System.Windows.Forms.Label()
        Me.LabelTeam14 = New System.Windows.Forms.Label()
        Me.LabelTeam16 = New System.Windows.Forms.Label()
        Me.LabelTeam18 = New System.Windows.Forms.Label()
        Me.LabelTeam20 = New System.Windows.Forms.Label()
        Me.LabelClass12 = New System.Windows.Forms.Label()
        Me.LabelClass14 = New System.Windows.Forms.Label()
        Me.LabelClass16 = New System.Windows.Forms.Label()
        Me.LabelClass18 = New System.Windows.Forms.Label()
        Me.LabelClass20 = New System.Windows.Forms.Label()
        Me.LabelBestLap12 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime12 = New System.Windows.Forms.Label()
        Me.LabelLap12 = New System.Windows.Forms.Label()
        Me.LabelBestLap14 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime14 = New System.Windows.Forms.Label()
        Me.LabelLap14 = New System.Windows.Forms.Label()
        Me.LabelBestLap16 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime16 = New System.Windows.Forms.Label()
        Me.LabelLap16 = New System.Windows.Forms.Label()
        Me.LabelBestLap18 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime18 = New System.Windows.Forms.Label()
        Me.LabelLap18 = New System.Windows.Forms.Label()
        Me.LabelBestLap20 = New System.Windows.Forms.Label()
        Me.LabelLastLapTime20 = New System.Windows.Forms.Label()
        Me.LabelLap20 = New System.Windows.Forms.Label()
        Me.GroupBoxTitle.SuspendLayout()
        Me.ContextMenuStripConfig.SuspendLayout()
        CType(Me.PictureBoxBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelL03.SuspendLayout()
        Me.PanelL07.SuspendLayout()
        Me.PanelL09.SuspendLayout()
        Me.PanelL11.SuspendLayout()
        Me.PanelL13.SuspendLayout()
        Me.PanelL14.SuspendLayout()
        Me.PanelL15.SuspendLayout()
        Me.PanelL17.SuspendLayout()
        Me.PanelL19.SuspendLayout()
        Me.PanelL01.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimerUpdate
        '
        Me.TimerUpdate.Enabled = True
        Me.TimerUpdate.Interval = 1000
        '
        'GroupBoxTitle
        '
        Me.GroupBoxTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxTitle.ContextMenuStrip = Me.ContextMenuStripConfig
        Me.GroupBoxTitle.Controls.Add(Me.LabelTime)
        Me.GroupBoxTitle.Controls.Add(Me.LabelClassName)
        Me.GroupBoxTitle.Font = New System.Drawing.Font("Meiryo UI", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBoxTitle.ForeColor = System.Drawing.Color.White
        Me.GroupBoxTitle.Location = New System.Drawing.Point(12, 11)
        Me.GroupBoxTitle.Name = "GroupBoxTitle"
        Me.GroupBoxTitle.Size = New System.Drawing.Size(1326, 118)
        Me.GroupBoxTitle.TabIndex = 69
        Me.GroupBoxTitle.TabStop = False
        Me.GroupBoxTitle.Text = "sytenix's Practice"
        '
        'ContextMenuStripConfig
        '
        Me.ContextMenuStripConfig.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfigToolStripMenuItem})
        Me.ContextMenuStripConfig.Name = "ContextMenuStripConfig"
        Me.ContextMenuStripConfig.Size = New System.Drawing.Size(110, 26)
        '
        'ConfigToolStripMenuItem
        '
        Me.ConfigToolStripMenuItem.Name = "ConfigToolStripMenuItem"
        Me.ConfigToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.ConfigToolStripMenuItem.Text = "Config"
        '
        'LabelTime
        '
        Me.LabelTime.AutoEllipsis = True
        Me.LabelTime.AutoSize = True
        Me.LabelTime.Font = New System.Drawing.Font("Meiryo UI", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTime.Location = New System.Drawing.Point(6, 54)
        Me.LabelTime.Name = "LabelTime"
        Me.LabelTime.Size = New System.Drawing.Size(200, 47)
        Me.LabelTime.TabIndex = 70
        Me.LabelTime.Text = "00:00:00"
        Me.LabelTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClassName
        '
        Me.LabelClassName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClassName.AutoEllipsis = True
        Me.LabelClassName.Font = New System.Drawing.Font("Meiryo UI", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelClassName.Location = New System.Drawing.Point(952, 44)
        Me.LabelClassName.Name = "LabelClassName"
        Me.LabelClassName.Size = New System.Drawing.Size(368, 67)
        Me.LabelClassName.TabIndex = 69
        Me.LabelClassName.Text = "Class Name hoge"
        Me.LabelClassName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerTime
        '
        Me.TimerTime.Enabled = True
        Me.TimerTime.Interval = 500
        '
        'LabelName
        '
        Me.LabelName.AutoEllipsis = True
        Me.LabelName.BackColor = System.Drawing.Color.Black
        Me.LabelName.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelName.ForeColor = System.Drawing.Color.White
        Me.LabelName.Location = New System.Drawing.Point(104, 139)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(344, 20)
        Me.LabelName.TabIndex = 70
        Me.LabelName.Text = "Name"
        Me.LabelName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelLap
        '
        Me.LabelLap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap.BackColor = System.Drawing.Color.Black
        Me.LabelLap.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelLap.ForeColor = System.Drawing.Color.White
        Me.LabelLap.Location = New System.Drawing.Point(982, 139)
        Me.LabelLap.Name = "LabelLap"
        Me.LabelLap.Size = New System.Drawing.Size(84, 20)
        Me.LabelLap.TabIndex = 71
        Me.LabelLap.Text = "Laps"
        Me.LabelLap.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelBestLap
        '
        Me.LabelBestLap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap.BackColor = System.Drawing.Color.Black
        Me.LabelBestLap.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelBestLap.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap.Location = New System.Drawing.Point(1078, 139)
        Me.LabelBestLap.Name = "LabelBestLap"
        Me.LabelBestLap.Size = New System.Drawing.Size(127, 20)
        Me.LabelBestLap.TabIndex = 73
        Me.LabelBestLap.Text = "Best Lap"
        Me.LabelBestLap.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelBestC3Lap
        '
        Me.LabelBestC3Lap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestC3Lap.BackColor = System.Drawing.Color.Black
        Me.LabelBestC3Lap.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelBestC3Lap.ForeColor = System.Drawing.Color.White
        Me.LabelBestC3Lap.Location = New System.Drawing.Point(1211, 139)
        Me.LabelBestC3Lap.Name = "LabelBestC3Lap"
        Me.LabelBestC3Lap.Size = New System.Drawing.Size(118, 20)
        Me.LabelBestC3Lap.TabIndex = 74
        Me.LabelBestC3Lap.Text = "Best Lap C3"
        Me.LabelBestC3Lap.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBoxBar
        '
        Me.PictureBoxBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxBar.Location = New System.Drawing.Point(4, 849)
        Me.PictureBoxBar.Name = "PictureBoxBar"
        Me.PictureBoxBar.Size = New System.Drawing.Size(1353, 160)
        Me.PictureBoxBar.TabIndex = 76
        Me.PictureBoxBar.TabStop = False
        '
        'LabelName2
        '
        Me.LabelName2.AutoEllipsis = True
        Me.LabelName2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName2.ForeColor = System.Drawing.Color.White
        Me.LabelName2.Location = New System.Drawing.Point(98, 199)
        Me.LabelName2.Name = "LabelName2"
        Me.LabelName2.Size = New System.Drawing.Size(350, 35)
        Me.LabelName2.TabIndex = 78
        Me.LabelName2.Text = "Name HOGE Hoge"
        '
        'LabelLap2
        '
        Me.LabelLap2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap2.ForeColor = System.Drawing.Color.White
        Me.LabelLap2.Location = New System.Drawing.Point(976, 199)
        Me.LabelLap2.Name = "LabelLap2"
        Me.LabelLap2.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap2.TabIndex = 79
        Me.LabelLap2.Text = "000L"
        Me.LabelLap2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime2
        '
        Me.LabelLastLapTime2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime2.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime2.Location = New System.Drawing.Point(1072, 199)
        Me.LabelLastLapTime2.Name = "LabelLastLapTime2"
        Me.LabelLastLapTime2.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime2.TabIndex = 81
        Me.LabelLastLapTime2.Text = "999.999"
        Me.LabelLastLapTime2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelBestLap2
        '
        Me.LabelBestLap2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap2.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap2.Location = New System.Drawing.Point(1208, 199)
        Me.LabelBestLap2.Name = "LabelBestLap2"
        Me.LabelBestLap2.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap2.TabIndex = 82
        Me.LabelBestLap2.Text = "999.999"
        Me.LabelBestLap2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelBestLap1
        '
        Me.LabelBestLap1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap1.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap1.Location = New System.Drawing.Point(1208, 164)
        Me.LabelBestLap1.Name = "LabelBestLap1"
        Me.LabelBestLap1.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap1.TabIndex = 88
        Me.LabelBestLap1.Text = "999.999"
        Me.LabelBestLap1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime1
        '
        Me.LabelLastLapTime1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime1.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime1.Location = New System.Drawing.Point(1072, 164)
        Me.LabelLastLapTime1.Name = "LabelLastLapTime1"
        Me.LabelLastLapTime1.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime1.TabIndex = 87
        Me.LabelLastLapTime1.Text = "999.999"
        Me.LabelLastLapTime1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap1
        '
        Me.LabelLap1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap1.ForeColor = System.Drawing.Color.White
        Me.LabelLap1.Location = New System.Drawing.Point(976, 164)
        Me.LabelLap1.Name = "LabelLap1"
        Me.LabelLap1.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap1.TabIndex = 85
        Me.LabelLap1.Text = "000L"
        Me.LabelLap1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName1
        '
        Me.LabelName1.AutoEllipsis = True
        Me.LabelName1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName1.ForeColor = System.Drawing.Color.White
        Me.LabelName1.Location = New System.Drawing.Point(98, 164)
        Me.LabelName1.Name = "LabelName1"
        Me.LabelName1.Size = New System.Drawing.Size(350, 35)
        Me.LabelName1.TabIndex = 84
        Me.LabelName1.Text = "Name HOGE Hoge"
        '
        'LabelBestLap3
        '
        Me.LabelBestLap3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap3.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap3.Location = New System.Drawing.Point(1208, 234)
        Me.LabelBestLap3.Name = "LabelBestLap3"
        Me.LabelBestLap3.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap3.TabIndex = 94
        Me.LabelBestLap3.Text = "999.999"
        Me.LabelBestLap3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime3
        '
        Me.LabelLastLapTime3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime3.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime3.Location = New System.Drawing.Point(1072, 234)
        Me.LabelLastLapTime3.Name = "LabelLastLapTime3"
        Me.LabelLastLapTime3.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime3.TabIndex = 93
        Me.LabelLastLapTime3.Text = "999.999"
        Me.LabelLastLapTime3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap3
        '
        Me.LabelLap3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap3.ForeColor = System.Drawing.Color.White
        Me.LabelLap3.Location = New System.Drawing.Point(976, 234)
        Me.LabelLap3.Name = "LabelLap3"
        Me.LabelLap3.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap3.TabIndex = 91
        Me.LabelLap3.Text = "000L"
        Me.LabelLap3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName3
        '
        Me.LabelName3.AutoEllipsis = True
        Me.LabelName3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName3.ForeColor = System.Drawing.Color.White
        Me.LabelName3.Location = New System.Drawing.Point(98, 234)
        Me.LabelName3.Name = "LabelName3"
        Me.LabelName3.Size = New System.Drawing.Size(350, 35)
        Me.LabelName3.TabIndex = 90
        Me.LabelName3.Text = "Name HOGE Hoge"
        '
        'LabelBestLap4
        '
        Me.LabelBestLap4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap4.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap4.Location = New System.Drawing.Point(1208, 269)
        Me.LabelBestLap4.Name = "LabelBestLap4"
        Me.LabelBestLap4.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap4.TabIndex = 100
        Me.LabelBestLap4.Text = "999.999"
        Me.LabelBestLap4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime4
        '
        Me.LabelLastLapTime4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime4.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime4.Location = New System.Drawing.Point(1072, 269)
        Me.LabelLastLapTime4.Name = "LabelLastLapTime4"
        Me.LabelLastLapTime4.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime4.TabIndex = 99
        Me.LabelLastLapTime4.Text = "999.999"
        Me.LabelLastLapTime4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap4
        '
        Me.LabelLap4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap4.ForeColor = System.Drawing.Color.White
        Me.LabelLap4.Location = New System.Drawing.Point(976, 269)
        Me.LabelLap4.Name = "LabelLap4"
        Me.LabelLap4.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap4.TabIndex = 97
        Me.LabelLap4.Text = "000L"
        Me.LabelLap4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName4
        '
        Me.LabelName4.AutoEllipsis = True
        Me.LabelName4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName4.ForeColor = System.Drawing.Color.White
        Me.LabelName4.Location = New System.Drawing.Point(98, 269)
        Me.LabelName4.Name = "LabelName4"
        Me.LabelName4.Size = New System.Drawing.Size(350, 35)
        Me.LabelName4.TabIndex = 96
        Me.LabelName4.Text = "Name HOGE Hoge"
        '
        'LabelBestLap5
        '
        Me.LabelBestLap5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap5.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap5.Location = New System.Drawing.Point(1208, 304)
        Me.LabelBestLap5.Name = "LabelBestLap5"
        Me.LabelBestLap5.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap5.TabIndex = 106
        Me.LabelBestLap5.Text = "999.999"
        Me.LabelBestLap5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime5
        '
        Me.LabelLastLapTime5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime5.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime5.Location = New System.Drawing.Point(1072, 304)
        Me.LabelLastLapTime5.Name = "LabelLastLapTime5"
        Me.LabelLastLapTime5.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime5.TabIndex = 105
        Me.LabelLastLapTime5.Text = "999.999"
        Me.LabelLastLapTime5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap5
        '
        Me.LabelLap5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap5.ForeColor = System.Drawing.Color.White
        Me.LabelLap5.Location = New System.Drawing.Point(976, 304)
        Me.LabelLap5.Name = "LabelLap5"
        Me.LabelLap5.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap5.TabIndex = 103
        Me.LabelLap5.Text = "000L"
        Me.LabelLap5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName5
        '
        Me.LabelName5.AutoEllipsis = True
        Me.LabelName5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName5.ForeColor = System.Drawing.Color.White
        Me.LabelName5.Location = New System.Drawing.Point(98, 304)
        Me.LabelName5.Name = "LabelName5"
        Me.LabelName5.Size = New System.Drawing.Size(350, 35)
        Me.LabelName5.TabIndex = 102
        Me.LabelName5.Text = "Name HOGE Hoge"
        '
        'LabelBestLap6
        '
        Me.LabelBestLap6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap6.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap6.Location = New System.Drawing.Point(1208, 339)
        Me.LabelBestLap6.Name = "LabelBestLap6"
        Me.LabelBestLap6.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap6.TabIndex = 112
        Me.LabelBestLap6.Text = "999.999"
        Me.LabelBestLap6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime6
        '
        Me.LabelLastLapTime6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime6.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime6.Location = New System.Drawing.Point(1072, 339)
        Me.LabelLastLapTime6.Name = "LabelLastLapTime6"
        Me.LabelLastLapTime6.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime6.TabIndex = 111
        Me.LabelLastLapTime6.Text = "999.999"
        Me.LabelLastLapTime6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap6
        '
        Me.LabelLap6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap6.ForeColor = System.Drawing.Color.White
        Me.LabelLap6.Location = New System.Drawing.Point(976, 339)
        Me.LabelLap6.Name = "LabelLap6"
        Me.LabelLap6.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap6.TabIndex = 109
        Me.LabelLap6.Text = "000L"
        Me.LabelLap6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName6
        '
        Me.LabelName6.AutoEllipsis = True
        Me.LabelName6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName6.ForeColor = System.Drawing.Color.White
        Me.LabelName6.Location = New System.Drawing.Point(98, 339)
        Me.LabelName6.Name = "LabelName6"
        Me.LabelName6.Size = New System.Drawing.Size(350, 35)
        Me.LabelName6.TabIndex = 108
        Me.LabelName6.Text = "Name HOGE Hoge"
        '
        'LabelBestLap7
        '
        Me.LabelBestLap7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap7.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap7.Location = New System.Drawing.Point(1208, 374)
        Me.LabelBestLap7.Name = "LabelBestLap7"
        Me.LabelBestLap7.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap7.TabIndex = 118
        Me.LabelBestLap7.Text = "999.999"
        Me.LabelBestLap7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime7
        '
        Me.LabelLastLapTime7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime7.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime7.Location = New System.Drawing.Point(1072, 374)
        Me.LabelLastLapTime7.Name = "LabelLastLapTime7"
        Me.LabelLastLapTime7.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime7.TabIndex = 117
        Me.LabelLastLapTime7.Text = "999.999"
        Me.LabelLastLapTime7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap7
        '
        Me.LabelLap7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap7.ForeColor = System.Drawing.Color.White
        Me.LabelLap7.Location = New System.Drawing.Point(976, 374)
        Me.LabelLap7.Name = "LabelLap7"
        Me.LabelLap7.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap7.TabIndex = 115
        Me.LabelLap7.Text = "000L"
        Me.LabelLap7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName7
        '
        Me.LabelName7.AutoEllipsis = True
        Me.LabelName7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName7.ForeColor = System.Drawing.Color.White
        Me.LabelName7.Location = New System.Drawing.Point(98, 374)
        Me.LabelName7.Name = "LabelName7"
        Me.LabelName7.Size = New System.Drawing.Size(350, 35)
        Me.LabelName7.TabIndex = 114
        Me.LabelName7.Text = "Name HOGE Hoge"
        '
        'LabelBestLap8
        '
        Me.LabelBestLap8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap8.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap8.Location = New System.Drawing.Point(1208, 409)
        Me.LabelBestLap8.Name = "LabelBestLap8"
        Me.LabelBestLap8.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap8.TabIndex = 124
        Me.LabelBestLap8.Text = "999.999"
        Me.LabelBestLap8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime8
        '
        Me.LabelLastLapTime8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime8.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime8.Location = New System.Drawing.Point(1072, 409)
        Me.LabelLastLapTime8.Name = "LabelLastLapTime8"
        Me.LabelLastLapTime8.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime8.TabIndex = 123
        Me.LabelLastLapTime8.Text = "999.999"
        Me.LabelLastLapTime8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap8
        '
        Me.LabelLap8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap8.ForeColor = System.Drawing.Color.White
        Me.LabelLap8.Location = New System.Drawing.Point(976, 409)
        Me.LabelLap8.Name = "LabelLap8"
        Me.LabelLap8.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap8.TabIndex = 121
        Me.LabelLap8.Text = "000L"
        Me.LabelLap8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName8
        '
        Me.LabelName8.AutoEllipsis = True
        Me.LabelName8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName8.ForeColor = System.Drawing.Color.White
        Me.LabelName8.Location = New System.Drawing.Point(98, 409)
        Me.LabelName8.Name = "LabelName8"
        Me.LabelName8.Size = New System.Drawing.Size(350, 35)
        Me.LabelName8.TabIndex = 120
        Me.LabelName8.Text = "Name HOGE Hoge"
        '
        'LabelBestLap9
        '
        Me.LabelBestLap9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap9.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap9.Location = New System.Drawing.Point(1208, 444)
        Me.LabelBestLap9.Name = "LabelBestLap9"
        Me.LabelBestLap9.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap9.TabIndex = 130
        Me.LabelBestLap9.Text = "999.999"
        Me.LabelBestLap9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime9
        '
        Me.LabelLastLapTime9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime9.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime9.Location = New System.Drawing.Point(1072, 444)
        Me.LabelLastLapTime9.Name = "LabelLastLapTime9"
        Me.LabelLastLapTime9.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime9.TabIndex = 129
        Me.LabelLastLapTime9.Text = "999.999"
        Me.LabelLastLapTime9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap9
        '
        Me.LabelLap9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap9.ForeColor = System.Drawing.Color.White
        Me.LabelLap9.Location = New System.Drawing.Point(976, 444)
        Me.LabelLap9.Name = "LabelLap9"
        Me.LabelLap9.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap9.TabIndex = 127
        Me.LabelLap9.Text = "000L"
        Me.LabelLap9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName9
        '
        Me.LabelName9.AutoEllipsis = True
        Me.LabelName9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName9.ForeColor = System.Drawing.Color.White
        Me.LabelName9.Location = New System.Drawing.Point(98, 444)
        Me.LabelName9.Name = "LabelName9"
        Me.LabelName9.Size = New System.Drawing.Size(350, 35)
        Me.LabelName9.TabIndex = 126
        Me.LabelName9.Text = "Name HOGE Hoge"
        '
        'LabelBestLap10
        '
        Me.LabelBestLap10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap10.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap10.Location = New System.Drawing.Point(1208, 479)
        Me.LabelBestLap10.Name = "LabelBestLap10"
        Me.LabelBestLap10.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap10.TabIndex = 136
        Me.LabelBestLap10.Text = "999.999"
        Me.LabelBestLap10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime10
        '
        Me.LabelLastLapTime10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime10.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime10.Location = New System.Drawing.Point(1072, 479)
        Me.LabelLastLapTime10.Name = "LabelLastLapTime10"
        Me.LabelLastLapTime10.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime10.TabIndex = 135
        Me.LabelLastLapTime10.Text = "999.999"
        Me.LabelLastLapTime10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap10
        '
        Me.LabelLap10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap10.ForeColor = System.Drawing.Color.White
        Me.LabelLap10.Location = New System.Drawing.Point(976, 479)
        Me.LabelLap10.Name = "LabelLap10"
        Me.LabelLap10.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap10.TabIndex = 133
        Me.LabelLap10.Text = "000L"
        Me.LabelLap10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelName10
        '
        Me.LabelName10.AutoEllipsis = True
        Me.LabelName10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName10.ForeColor = System.Drawing.Color.White
        Me.LabelName10.Location = New System.Drawing.Point(98, 479)
        Me.LabelName10.Name = "LabelName10"
        Me.LabelName10.Size = New System.Drawing.Size(350, 35)
        Me.LabelName10.TabIndex = 132
        Me.LabelName10.Text = "Name HOGE Hoge"
        '
        'LabelPos10
        '
        Me.LabelPos10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos10.ForeColor = System.Drawing.Color.White
        Me.LabelPos10.Location = New System.Drawing.Point(16, 479)
        Me.LabelPos10.Name = "LabelPos10"
        Me.LabelPos10.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos10.TabIndex = 147
        Me.LabelPos10.Text = "P00"
        Me.LabelPos10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos9
        '
        Me.LabelPos9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos9.ForeColor = System.Drawing.Color.White
        Me.LabelPos9.Location = New System.Drawing.Point(16, 444)
        Me.LabelPos9.Name = "LabelPos9"
        Me.LabelPos9.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos9.TabIndex = 146
        Me.LabelPos9.Text = "P00"
        Me.LabelPos9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos8
        '
        Me.LabelPos8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos8.ForeColor = System.Drawing.Color.White
        Me.LabelPos8.Location = New System.Drawing.Point(16, 409)
        Me.LabelPos8.Name = "LabelPos8"
        Me.LabelPos8.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos8.TabIndex = 145
        Me.LabelPos8.Text = "P00"
        Me.LabelPos8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos7
        '
        Me.LabelPos7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos7.ForeColor = System.Drawing.Color.White
        Me.LabelPos7.Location = New System.Drawing.Point(16, 374)
        Me.LabelPos7.Name = "LabelPos7"
        Me.LabelPos7.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos7.TabIndex = 144
        Me.LabelPos7.Text = "P00"
        Me.LabelPos7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos6
        '
        Me.LabelPos6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos6.ForeColor = System.Drawing.Color.White
        Me.LabelPos6.Location = New System.Drawing.Point(16, 339)
        Me.LabelPos6.Name = "LabelPos6"
        Me.LabelPos6.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos6.TabIndex = 143
        Me.LabelPos6.Text = "P00"
        Me.LabelPos6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos5
        '
        Me.LabelPos5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos5.ForeColor = System.Drawing.Color.White
        Me.LabelPos5.Location = New System.Drawing.Point(16, 304)
        Me.LabelPos5.Name = "LabelPos5"
        Me.LabelPos5.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos5.TabIndex = 142
        Me.LabelPos5.Text = "P00"
        Me.LabelPos5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos4
        '
        Me.LabelPos4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos4.ForeColor = System.Drawing.Color.White
        Me.LabelPos4.Location = New System.Drawing.Point(16, 269)
        Me.LabelPos4.Name = "LabelPos4"
        Me.LabelPos4.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos4.TabIndex = 141
        Me.LabelPos4.Text = "P00"
        Me.LabelPos4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos3
        '
        Me.LabelPos3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos3.ForeColor = System.Drawing.Color.White
        Me.LabelPos3.Location = New System.Drawing.Point(16, 234)
        Me.LabelPos3.Name = "LabelPos3"
        Me.LabelPos3.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos3.TabIndex = 140
        Me.LabelPos3.Text = "P00"
        Me.LabelPos3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos1
        '
        Me.LabelPos1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos1.ForeColor = System.Drawing.Color.White
        Me.LabelPos1.Location = New System.Drawing.Point(16, 164)
        Me.LabelPos1.Name = "LabelPos1"
        Me.LabelPos1.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos1.TabIndex = 139
        Me.LabelPos1.Text = "P00"
        Me.LabelPos1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos2
        '
        Me.LabelPos2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos2.ForeColor = System.Drawing.Color.White
        Me.LabelPos2.Location = New System.Drawing.Point(16, 199)
        Me.LabelPos2.Name = "LabelPos2"
        Me.LabelPos2.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos2.TabIndex = 138
        Me.LabelPos2.Text = "P00"
        Me.LabelPos2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos
        '
        Me.LabelPos.BackColor = System.Drawing.Color.Black
        Me.LabelPos.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPos.ForeColor = System.Drawing.Color.White
        Me.LabelPos.Location = New System.Drawing.Point(22, 139)
        Me.LabelPos.Name = "LabelPos"
        Me.LabelPos.Size = New System.Drawing.Size(70, 20)
        Me.LabelPos.TabIndex = 137
        Me.LabelPos.Text = "Pos"
        Me.LabelPos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelTeam10
        '
        Me.LabelTeam10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam10.AutoEllipsis = True
        Me.LabelTeam10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam10.ForeColor = System.Drawing.Color.White
        Me.LabelTeam10.Location = New System.Drawing.Point(454, 479)
        Me.LabelTeam10.Name = "LabelTeam10"
        Me.LabelTeam10.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam10.TabIndex = 168
        Me.LabelTeam10.Text = "Team hoge hoge"
        '
        'LabelTeam9
        '
        Me.LabelTeam9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam9.AutoEllipsis = True
        Me.LabelTeam9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam9.ForeColor = System.Drawing.Color.White
        Me.LabelTeam9.Location = New System.Drawing.Point(454, 444)
        Me.LabelTeam9.Name = "LabelTeam9"
        Me.LabelTeam9.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam9.TabIndex = 167
        Me.LabelTeam9.Text = "Team hoge hoge"
        '
        'LabelTeam8
        '
        Me.LabelTeam8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam8.AutoEllipsis = True
        Me.LabelTeam8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam8.ForeColor = System.Drawing.Color.White
        Me.LabelTeam8.Location = New System.Drawing.Point(454, 409)
        Me.LabelTeam8.Name = "LabelTeam8"
        Me.LabelTeam8.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam8.TabIndex = 166
        Me.LabelTeam8.Text = "Team hoge hoge"
        '
        'LabelTeam7
        '
        Me.LabelTeam7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam7.AutoEllipsis = True
        Me.LabelTeam7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam7.ForeColor = System.Drawing.Color.White
        Me.LabelTeam7.Location = New System.Drawing.Point(454, 374)
        Me.LabelTeam7.Name = "LabelTeam7"
        Me.LabelTeam7.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam7.TabIndex = 165
        Me.LabelTeam7.Text = "Team hoge hoge"
        '
        'LabelTeam6
        '
        Me.LabelTeam6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam6.AutoEllipsis = True
        Me.LabelTeam6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam6.ForeColor = System.Drawing.Color.White
        Me.LabelTeam6.Location = New System.Drawing.Point(454, 339)
        Me.LabelTeam6.Name = "LabelTeam6"
        Me.LabelTeam6.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam6.TabIndex = 164
        Me.LabelTeam6.Text = "Team hoge hoge"
        '
        'LabelTeam5
        '
        Me.LabelTeam5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam5.AutoEllipsis = True
        Me.LabelTeam5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam5.ForeColor = System.Drawing.Color.White
        Me.LabelTeam5.Location = New System.Drawing.Point(454, 304)
        Me.LabelTeam5.Name = "LabelTeam5"
        Me.LabelTeam5.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam5.TabIndex = 163
        Me.LabelTeam5.Text = "Team hoge hoge"
        '
        'LabelTeam4
        '
        Me.LabelTeam4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam4.AutoEllipsis = True
        Me.LabelTeam4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam4.ForeColor = System.Drawing.Color.White
        Me.LabelTeam4.Location = New System.Drawing.Point(454, 269)
        Me.LabelTeam4.Name = "LabelTeam4"
        Me.LabelTeam4.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam4.TabIndex = 162
        Me.LabelTeam4.Text = "Team hoge hoge"
        '
        'LabelTeam3
        '
        Me.LabelTeam3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam3.AutoEllipsis = True
        Me.LabelTeam3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam3.ForeColor = System.Drawing.Color.White
        Me.LabelTeam3.Location = New System.Drawing.Point(454, 234)
        Me.LabelTeam3.Name = "LabelTeam3"
        Me.LabelTeam3.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam3.TabIndex = 161
        Me.LabelTeam3.Text = "Team hoge hoge"
        '
        'LabelTeam1
        '
        Me.LabelTeam1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam1.AutoEllipsis = True
        Me.LabelTeam1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam1.ForeColor = System.Drawing.Color.White
        Me.LabelTeam1.Location = New System.Drawing.Point(454, 164)
        Me.LabelTeam1.Name = "LabelTeam1"
        Me.LabelTeam1.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam1.TabIndex = 160
        Me.LabelTeam1.Text = "Team hoge hoge"
        '
        'LabelTeam2
        '
        Me.LabelTeam2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam2.AutoEllipsis = True
        Me.LabelTeam2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam2.ForeColor = System.Drawing.Color.White
        Me.LabelTeam2.Location = New System.Drawing.Point(454, 199)
        Me.LabelTeam2.Name = "LabelTeam2"
        Me.LabelTeam2.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam2.TabIndex = 159
        Me.LabelTeam2.Text = "Team hoge hoge"
        '
        'LabelTeam
        '
        Me.LabelTeam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam.BackColor = System.Drawing.Color.Black
        Me.LabelTeam.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTeam.ForeColor = System.Drawing.Color.White
        Me.LabelTeam.Location = New System.Drawing.Point(460, 139)
        Me.LabelTeam.Name = "LabelTeam"
        Me.LabelTeam.Size = New System.Drawing.Size(256, 20)
        Me.LabelTeam.TabIndex = 169
        Me.LabelTeam.Text = "Team"
        Me.LabelTeam.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelL03
        '
        Me.PanelL03.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL03.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL03.Controls.Add(Me.LabelClass3)
        Me.PanelL03.Location = New System.Drawing.Point(4, 234)
        Me.PanelL03.Name = "PanelL03"
        Me.PanelL03.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL03.TabIndex = 72
        '
        'LabelClass3
        '
        Me.LabelClass3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass3.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass3.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass3.ForeColor = System.Drawing.Color.White
        Me.LabelClass3.Location = New System.Drawing.Point(713, 0)
        Me.LabelClass3.Name = "LabelClass3"
        Me.LabelClass3.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass3.TabIndex = 172
        Me.LabelClass3.Text = "Class hoge hoge"
        Me.LabelClass3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelL07
        '
        Me.PanelL07.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL07.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL07.Controls.Add(Me.LabelClass5)
        Me.PanelL07.Location = New System.Drawing.Point(4, 304)
        Me.PanelL07.Name = "PanelL07"
        Me.PanelL07.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL07.TabIndex = 73
        '
        'LabelClass5
        '
        Me.LabelClass5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass5.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass5.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass5.ForeColor = System.Drawing.Color.White
        Me.LabelClass5.Location = New System.Drawing.Point(713, 0)
        Me.LabelClass5.Name = "LabelClass5"
        Me.LabelClass5.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass5.TabIndex = 173
        Me.LabelClass5.Text = "Class hoge hoge"
        Me.LabelClass5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelL09
        '
        Me.PanelL09.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL09.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL09.Controls.Add(Me.LabelClass7)
        Me.PanelL09.Location = New System.Drawing.Point(4, 374)
        Me.PanelL09.Name = "PanelL09"
        Me.PanelL09.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL09.TabIndex = 74
        '
        'LabelClass7
        '
        Me.LabelClass7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass7.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass7.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass7.ForeColor = System.Drawing.Color.White
        Me.LabelClass7.Location = New System.Drawing.Point(713, 0)
        Me.LabelClass7.Name = "LabelClass7"
        Me.LabelClass7.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass7.TabIndex = 174
        Me.LabelClass7.Text = "Class hoge hoge"
        Me.LabelClass7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelL11
        '
        Me.PanelL11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL11.Controls.Add(Me.LabelClass9)
        Me.PanelL11.Location = New System.Drawing.Point(5, 444)
        Me.PanelL11.Name = "PanelL11"
        Me.PanelL11.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL11.TabIndex = 74
        '
        'LabelClass9
        '
        Me.LabelClass9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass9.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass9.ForeColor = System.Drawing.Color.White
        Me.LabelClass9.Location = New System.Drawing.Point(712, 0)
        Me.LabelClass9.Name = "LabelClass9"
        Me.LabelClass9.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass9.TabIndex = 175
        Me.LabelClass9.Text = "Class hoge hoge"
        Me.LabelClass9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass
        '
        Me.LabelClass.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass.BackColor = System.Drawing.Color.Black
        Me.LabelClass.Font = New System.Drawing.Font("Meiryo UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelClass.ForeColor = System.Drawing.Color.White
        Me.LabelClass.Location = New System.Drawing.Point(723, 139)
        Me.LabelClass.Name = "LabelClass"
        Me.LabelClass.Size = New System.Drawing.Size(252, 20)
        Me.LabelClass.TabIndex = 171
        Me.LabelClass.Text = "Class"
        Me.LabelClass.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelClass4
        '
        Me.LabelClass4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass4.BackColor = System.Drawing.Color.Black
        Me.LabelClass4.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass4.ForeColor = System.Drawing.Color.White
        Me.LabelClass4.Location = New System.Drawing.Point(717, 269)
        Me.LabelClass4.Name = "LabelClass4"
        Me.LabelClass4.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass4.TabIndex = 172
        Me.LabelClass4.Text = "Class hoge hoge"
        Me.LabelClass4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass6
        '
        Me.LabelClass6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass6.BackColor = System.Drawing.Color.Black
        Me.LabelClass6.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass6.ForeColor = System.Drawing.Color.White
        Me.LabelClass6.Location = New System.Drawing.Point(717, 339)
        Me.LabelClass6.Name = "LabelClass6"
        Me.LabelClass6.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass6.TabIndex = 173
        Me.LabelClass6.Text = "Class hoge hoge"
        Me.LabelClass6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass8
        '
        Me.LabelClass8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass8.BackColor = System.Drawing.Color.Black
        Me.LabelClass8.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass8.ForeColor = System.Drawing.Color.White
        Me.LabelClass8.Location = New System.Drawing.Point(717, 409)
        Me.LabelClass8.Name = "LabelClass8"
        Me.LabelClass8.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass8.TabIndex = 174
        Me.LabelClass8.Text = "Class hoge hoge"
        Me.LabelClass8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass10
        '
        Me.LabelClass10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass10.BackColor = System.Drawing.Color.Black
        Me.LabelClass10.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass10.ForeColor = System.Drawing.Color.White
        Me.LabelClass10.Location = New System.Drawing.Point(717, 479)
        Me.LabelClass10.Name = "LabelClass10"
        Me.LabelClass10.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass10.TabIndex = 175
        Me.LabelClass10.Text = "Class hoge hoge"
        Me.LabelClass10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass2
        '
        Me.LabelClass2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass2.BackColor = System.Drawing.Color.Black
        Me.LabelClass2.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass2.ForeColor = System.Drawing.Color.White
        Me.LabelClass2.Location = New System.Drawing.Point(717, 199)
        Me.LabelClass2.Name = "LabelClass2"
        Me.LabelClass2.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass2.TabIndex = 176
        Me.LabelClass2.Text = "Class hoge hoge"
        Me.LabelClass2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPos20
        '
        Me.LabelPos20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos20.ForeColor = System.Drawing.Color.White
        Me.LabelPos20.Location = New System.Drawing.Point(16, 829)
        Me.LabelPos20.Name = "LabelPos20"
        Me.LabelPos20.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos20.TabIndex = 186
        Me.LabelPos20.Text = "P00"
        Me.LabelPos20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos19
        '
        Me.LabelPos19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos19.ForeColor = System.Drawing.Color.White
        Me.LabelPos19.Location = New System.Drawing.Point(16, 794)
        Me.LabelPos19.Name = "LabelPos19"
        Me.LabelPos19.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos19.TabIndex = 185
        Me.LabelPos19.Text = "P00"
        Me.LabelPos19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos18
        '
        Me.LabelPos18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos18.ForeColor = System.Drawing.Color.White
        Me.LabelPos18.Location = New System.Drawing.Point(16, 759)
        Me.LabelPos18.Name = "LabelPos18"
        Me.LabelPos18.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos18.TabIndex = 184
        Me.LabelPos18.Text = "P00"
        Me.LabelPos18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos17
        '
        Me.LabelPos17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos17.ForeColor = System.Drawing.Color.White
        Me.LabelPos17.Location = New System.Drawing.Point(11, 1)
        Me.LabelPos17.Name = "LabelPos17"
        Me.LabelPos17.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos17.TabIndex = 183
        Me.LabelPos17.Text = "P00"
        Me.LabelPos17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos16
        '
        Me.LabelPos16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos16.ForeColor = System.Drawing.Color.White
        Me.LabelPos16.Location = New System.Drawing.Point(16, 689)
        Me.LabelPos16.Name = "LabelPos16"
        Me.LabelPos16.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos16.TabIndex = 182
        Me.LabelPos16.Text = "P00"
        Me.LabelPos16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos15
        '
        Me.LabelPos15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos15.ForeColor = System.Drawing.Color.White
        Me.LabelPos15.Location = New System.Drawing.Point(16, 654)
        Me.LabelPos15.Name = "LabelPos15"
        Me.LabelPos15.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos15.TabIndex = 181
        Me.LabelPos15.Text = "P00"
        Me.LabelPos15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos14
        '
        Me.LabelPos14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos14.ForeColor = System.Drawing.Color.White
        Me.LabelPos14.Location = New System.Drawing.Point(16, 619)
        Me.LabelPos14.Name = "LabelPos14"
        Me.LabelPos14.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos14.TabIndex = 180
        Me.LabelPos14.Text = "P00"
        Me.LabelPos14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos13
        '
        Me.LabelPos13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos13.ForeColor = System.Drawing.Color.White
        Me.LabelPos13.Location = New System.Drawing.Point(16, 584)
        Me.LabelPos13.Name = "LabelPos13"
        Me.LabelPos13.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos13.TabIndex = 179
        Me.LabelPos13.Text = "P00"
        Me.LabelPos13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos11
        '
        Me.LabelPos11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelPos11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos11.ForeColor = System.Drawing.Color.White
        Me.LabelPos11.Location = New System.Drawing.Point(16, 514)
        Me.LabelPos11.Name = "LabelPos11"
        Me.LabelPos11.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos11.TabIndex = 178
        Me.LabelPos11.Text = "P00"
        Me.LabelPos11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPos12
        '
        Me.LabelPos12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelPos12.ForeColor = System.Drawing.Color.White
        Me.LabelPos12.Location = New System.Drawing.Point(16, 549)
        Me.LabelPos12.Name = "LabelPos12"
        Me.LabelPos12.Size = New System.Drawing.Size(76, 35)
        Me.LabelPos12.TabIndex = 177
        Me.LabelPos12.Text = "P00"
        Me.LabelPos12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelL13
        '
        Me.PanelL13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL13.Controls.Add(Me.LabelName11)
        Me.PanelL13.Controls.Add(Me.LabelBestLap11)
        Me.PanelL13.Controls.Add(Me.LabelLastLapTime11)
        Me.PanelL13.Controls.Add(Me.LabelLap11)
        Me.PanelL13.Controls.Add(Me.LabelClass11)
        Me.PanelL13.Controls.Add(Me.LabelTeam11)
        Me.PanelL13.Location = New System.Drawing.Point(5, 514)
        Me.PanelL13.Name = "PanelL13"
        Me.PanelL13.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL13.TabIndex = 176
        '
        'LabelName11
        '
        Me.LabelName11.AutoEllipsis = True
        Me.LabelName11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName11.ForeColor = System.Drawing.Color.White
        Me.LabelName11.Location = New System.Drawing.Point(93, 0)
        Me.LabelName11.Name = "LabelName11"
        Me.LabelName11.Size = New System.Drawing.Size(350, 35)
        Me.LabelName11.TabIndex = 187
        Me.LabelName11.Text = "Name HOGE Hoge"
        '
        'LabelBestLap11
        '
        Me.LabelBestLap11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap11.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap11.Location = New System.Drawing.Point(1203, 0)
        Me.LabelBestLap11.Name = "LabelBestLap11"
        Me.LabelBestLap11.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap11.TabIndex = 195
        Me.LabelBestLap11.Text = "999.999"
        Me.LabelBestLap11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime11
        '
        Me.LabelLastLapTime11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime11.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime11.Location = New System.Drawing.Point(1067, 0)
        Me.LabelLastLapTime11.Name = "LabelLastLapTime11"
        Me.LabelLastLapTime11.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime11.TabIndex = 194
        Me.LabelLastLapTime11.Text = "999.999"
        Me.LabelLastLapTime11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap11
        '
        Me.LabelLap11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap11.ForeColor = System.Drawing.Color.White
        Me.LabelLap11.Location = New System.Drawing.Point(971, 0)
        Me.LabelLap11.Name = "LabelLap11"
        Me.LabelLap11.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap11.TabIndex = 193
        Me.LabelLap11.Text = "000L"
        Me.LabelLap11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelClass11
        '
        Me.LabelClass11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass11.ForeColor = System.Drawing.Color.White
        Me.LabelClass11.Location = New System.Drawing.Point(712, 0)
        Me.LabelClass11.Name = "LabelClass11"
        Me.LabelClass11.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass11.TabIndex = 176
        Me.LabelClass11.Text = "Class hoge hoge"
        Me.LabelClass11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTeam11
        '
        Me.LabelTeam11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam11.AutoEllipsis = True
        Me.LabelTeam11.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam11.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam11.ForeColor = System.Drawing.Color.White
        Me.LabelTeam11.Location = New System.Drawing.Point(449, 0)
        Me.LabelTeam11.Name = "LabelTeam11"
        Me.LabelTeam11.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam11.TabIndex = 192
        Me.LabelTeam11.Text = "Team hoge hoge"
        '
        'PanelL14
        '
        Me.PanelL14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL14.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL14.Controls.Add(Me.LabelName13)
        Me.PanelL14.Controls.Add(Me.LabelBestLap13)
        Me.PanelL14.Controls.Add(Me.LabelLastLapTime13)
        Me.PanelL14.Controls.Add(Me.LabelLap13)
        Me.PanelL14.Controls.Add(Me.LabelClass13)
        Me.PanelL14.Controls.Add(Me.LabelTeam13)
        Me.PanelL14.Location = New System.Drawing.Point(5, 584)
        Me.PanelL14.Name = "PanelL14"
        Me.PanelL14.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL14.TabIndex = 177
        '
        'LabelName13
        '
        Me.LabelName13.AutoEllipsis = True
        Me.LabelName13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName13.ForeColor = System.Drawing.Color.White
        Me.LabelName13.Location = New System.Drawing.Point(93, 0)
        Me.LabelName13.Name = "LabelName13"
        Me.LabelName13.Size = New System.Drawing.Size(350, 35)
        Me.LabelName13.TabIndex = 188
        Me.LabelName13.Text = "Name HOGE Hoge"
        '
        'LabelBestLap13
        '
        Me.LabelBestLap13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap13.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap13.Location = New System.Drawing.Point(1203, 0)
        Me.LabelBestLap13.Name = "LabelBestLap13"
        Me.LabelBestLap13.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap13.TabIndex = 196
        Me.LabelBestLap13.Text = "999.999"
        Me.LabelBestLap13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime13
        '
        Me.LabelLastLapTime13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime13.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime13.Location = New System.Drawing.Point(1067, 0)
        Me.LabelLastLapTime13.Name = "LabelLastLapTime13"
        Me.LabelLastLapTime13.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime13.TabIndex = 195
        Me.LabelLastLapTime13.Text = "999.999"
        Me.LabelLastLapTime13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap13
        '
        Me.LabelLap13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap13.ForeColor = System.Drawing.Color.White
        Me.LabelLap13.Location = New System.Drawing.Point(971, 0)
        Me.LabelLap13.Name = "LabelLap13"
        Me.LabelLap13.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap13.TabIndex = 194
        Me.LabelLap13.Text = "000L"
        Me.LabelLap13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelClass13
        '
        Me.LabelClass13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass13.ForeColor = System.Drawing.Color.White
        Me.LabelClass13.Location = New System.Drawing.Point(712, 0)
        Me.LabelClass13.Name = "LabelClass13"
        Me.LabelClass13.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass13.TabIndex = 193
        Me.LabelClass13.Text = "Class hoge hoge"
        Me.LabelClass13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTeam13
        '
        Me.LabelTeam13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam13.AutoEllipsis = True
        Me.LabelTeam13.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam13.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam13.ForeColor = System.Drawing.Color.White
        Me.LabelTeam13.Location = New System.Drawing.Point(449, 0)
        Me.LabelTeam13.Name = "LabelTeam13"
        Me.LabelTeam13.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam13.TabIndex = 193
        Me.LabelTeam13.Text = "Team hoge hoge"
        '
        'PanelL15
        '
        Me.PanelL15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL15.Controls.Add(Me.LabelName15)
        Me.PanelL15.Controls.Add(Me.LabelBestLap15)
        Me.PanelL15.Controls.Add(Me.LabelLastLapTime15)
        Me.PanelL15.Controls.Add(Me.LabelLap15)
        Me.PanelL15.Controls.Add(Me.LabelClass15)
        Me.PanelL15.Controls.Add(Me.LabelTeam15)
        Me.PanelL15.Location = New System.Drawing.Point(5, 654)
        Me.PanelL15.Name = "PanelL15"
        Me.PanelL15.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL15.TabIndex = 177
        '
        'LabelName15
        '
        Me.LabelName15.AutoEllipsis = True
        Me.LabelName15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName15.ForeColor = System.Drawing.Color.White
        Me.LabelName15.Location = New System.Drawing.Point(93, 0)
        Me.LabelName15.Name = "LabelName15"
        Me.LabelName15.Size = New System.Drawing.Size(350, 35)
        Me.LabelName15.TabIndex = 189
        Me.LabelName15.Text = "Name HOGE Hoge"
        '
        'LabelBestLap15
        '
        Me.LabelBestLap15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap15.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap15.Location = New System.Drawing.Point(1203, 0)
        Me.LabelBestLap15.Name = "LabelBestLap15"
        Me.LabelBestLap15.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap15.TabIndex = 197
        Me.LabelBestLap15.Text = "999.999"
        Me.LabelBestLap15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime15
        '
        Me.LabelLastLapTime15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime15.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime15.Location = New System.Drawing.Point(1067, 0)
        Me.LabelLastLapTime15.Name = "LabelLastLapTime15"
        Me.LabelLastLapTime15.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime15.TabIndex = 196
        Me.LabelLastLapTime15.Text = "999.999"
        Me.LabelLastLapTime15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap15
        '
        Me.LabelLap15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap15.ForeColor = System.Drawing.Color.White
        Me.LabelLap15.Location = New System.Drawing.Point(971, 0)
        Me.LabelLap15.Name = "LabelLap15"
        Me.LabelLap15.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap15.TabIndex = 195
        Me.LabelLap15.Text = "000L"
        Me.LabelLap15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelClass15
        '
        Me.LabelClass15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass15.ForeColor = System.Drawing.Color.White
        Me.LabelClass15.Location = New System.Drawing.Point(712, 0)
        Me.LabelClass15.Name = "LabelClass15"
        Me.LabelClass15.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass15.TabIndex = 194
        Me.LabelClass15.Text = "Class hoge hoge"
        Me.LabelClass15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTeam15
        '
        Me.LabelTeam15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam15.AutoEllipsis = True
        Me.LabelTeam15.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam15.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam15.ForeColor = System.Drawing.Color.White
        Me.LabelTeam15.Location = New System.Drawing.Point(449, 0)
        Me.LabelTeam15.Name = "LabelTeam15"
        Me.LabelTeam15.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam15.TabIndex = 194
        Me.LabelTeam15.Text = "Team hoge hoge"
        '
        'PanelL17
        '
        Me.PanelL17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL17.Controls.Add(Me.LabelName17)
        Me.PanelL17.Controls.Add(Me.LabelBestLap17)
        Me.PanelL17.Controls.Add(Me.LabelLastLapTime17)
        Me.PanelL17.Controls.Add(Me.LabelLap17)
        Me.PanelL17.Controls.Add(Me.LabelClass17)
        Me.PanelL17.Controls.Add(Me.LabelTeam17)
        Me.PanelL17.Controls.Add(Me.LabelPos17)
        Me.PanelL17.Location = New System.Drawing.Point(5, 724)
        Me.PanelL17.Name = "PanelL17"
        Me.PanelL17.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL17.TabIndex = 178
        '
        'LabelName17
        '
        Me.LabelName17.AutoEllipsis = True
        Me.LabelName17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName17.ForeColor = System.Drawing.Color.White
        Me.LabelName17.Location = New System.Drawing.Point(93, -1)
        Me.LabelName17.Name = "LabelName17"
        Me.LabelName17.Size = New System.Drawing.Size(350, 35)
        Me.LabelName17.TabIndex = 190
        Me.LabelName17.Text = "Name HOGE Hoge"
        '
        'LabelBestLap17
        '
        Me.LabelBestLap17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap17.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap17.Location = New System.Drawing.Point(1203, -1)
        Me.LabelBestLap17.Name = "LabelBestLap17"
        Me.LabelBestLap17.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap17.TabIndex = 198
        Me.LabelBestLap17.Text = "999.999"
        Me.LabelBestLap17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime17
        '
        Me.LabelLastLapTime17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime17.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime17.Location = New System.Drawing.Point(1067, -1)
        Me.LabelLastLapTime17.Name = "LabelLastLapTime17"
        Me.LabelLastLapTime17.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime17.TabIndex = 197
        Me.LabelLastLapTime17.Text = "999.999"
        Me.LabelLastLapTime17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap17
        '
        Me.LabelLap17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap17.ForeColor = System.Drawing.Color.White
        Me.LabelLap17.Location = New System.Drawing.Point(971, -1)
        Me.LabelLap17.Name = "LabelLap17"
        Me.LabelLap17.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap17.TabIndex = 196
        Me.LabelLap17.Text = "000L"
        Me.LabelLap17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelClass17
        '
        Me.LabelClass17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass17.ForeColor = System.Drawing.Color.White
        Me.LabelClass17.Location = New System.Drawing.Point(712, -1)
        Me.LabelClass17.Name = "LabelClass17"
        Me.LabelClass17.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass17.TabIndex = 195
        Me.LabelClass17.Text = "Class hoge hoge"
        Me.LabelClass17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTeam17
        '
        Me.LabelTeam17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam17.AutoEllipsis = True
        Me.LabelTeam17.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam17.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam17.ForeColor = System.Drawing.Color.White
        Me.LabelTeam17.Location = New System.Drawing.Point(449, -1)
        Me.LabelTeam17.Name = "LabelTeam17"
        Me.LabelTeam17.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam17.TabIndex = 195
        Me.LabelTeam17.Text = "Team hoge hoge"
        '
        'PanelL19
        '
        Me.PanelL19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL19.Controls.Add(Me.LabelName19)
        Me.PanelL19.Controls.Add(Me.LabelBestLap19)
        Me.PanelL19.Controls.Add(Me.LabelLastLapTime19)
        Me.PanelL19.Controls.Add(Me.LabelLap19)
        Me.PanelL19.Controls.Add(Me.LabelClass19)
        Me.PanelL19.Controls.Add(Me.LabelTeam19)
        Me.PanelL19.Location = New System.Drawing.Point(5, 794)
        Me.PanelL19.Name = "PanelL19"
        Me.PanelL19.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL19.TabIndex = 178
        '
        'LabelName19
        '
        Me.LabelName19.AutoEllipsis = True
        Me.LabelName19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelName19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName19.ForeColor = System.Drawing.Color.White
        Me.LabelName19.Location = New System.Drawing.Point(93, 0)
        Me.LabelName19.Name = "LabelName19"
        Me.LabelName19.Size = New System.Drawing.Size(350, 35)
        Me.LabelName19.TabIndex = 191
        Me.LabelName19.Text = "Name HOGE Hoge"
        '
        'LabelBestLap19
        '
        Me.LabelBestLap19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelBestLap19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap19.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap19.Location = New System.Drawing.Point(1203, 0)
        Me.LabelBestLap19.Name = "LabelBestLap19"
        Me.LabelBestLap19.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap19.TabIndex = 199
        Me.LabelBestLap19.Text = "999.999"
        Me.LabelBestLap19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime19
        '
        Me.LabelLastLapTime19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLastLapTime19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime19.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime19.Location = New System.Drawing.Point(1067, 0)
        Me.LabelLastLapTime19.Name = "LabelLastLapTime19"
        Me.LabelLastLapTime19.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime19.TabIndex = 198
        Me.LabelLastLapTime19.Text = "999.999"
        Me.LabelLastLapTime19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap19
        '
        Me.LabelLap19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelLap19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap19.ForeColor = System.Drawing.Color.White
        Me.LabelLap19.Location = New System.Drawing.Point(971, 0)
        Me.LabelLap19.Name = "LabelLap19"
        Me.LabelLap19.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap19.TabIndex = 197
        Me.LabelLap19.Text = "000L"
        Me.LabelLap19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelClass19
        '
        Me.LabelClass19.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass19.ForeColor = System.Drawing.Color.White
        Me.LabelClass19.Location = New System.Drawing.Point(712, 0)
        Me.LabelClass19.Name = "LabelClass19"
        Me.LabelClass19.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass19.TabIndex = 196
        Me.LabelClass19.Text = "Class hoge hoge"
        Me.LabelClass19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTeam19
        '
        Me.LabelTeam19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam19.AutoEllipsis = True
        Me.LabelTeam19.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelTeam19.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam19.ForeColor = System.Drawing.Color.White
        Me.LabelTeam19.Location = New System.Drawing.Point(449, 0)
        Me.LabelTeam19.Name = "LabelTeam19"
        Me.LabelTeam19.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam19.TabIndex = 195
        Me.LabelTeam19.Text = "Team hoge hoge"
        '
        'LabelClass1
        '
        Me.LabelClass1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.LabelClass1.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass1.ForeColor = System.Drawing.Color.White
        Me.LabelClass1.Location = New System.Drawing.Point(713, 0)
        Me.LabelClass1.Name = "LabelClass1"
        Me.LabelClass1.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass1.TabIndex = 88
        Me.LabelClass1.Text = "Class hoge hoge"
        Me.LabelClass1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelL01
        '
        Me.PanelL01.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelL01.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer), CType(CType(32, Byte), Integer))
        Me.PanelL01.Controls.Add(Me.LabelClass1)
        Me.PanelL01.Location = New System.Drawing.Point(4, 164)
        Me.PanelL01.Name = "PanelL01"
        Me.PanelL01.Size = New System.Drawing.Size(1328, 35)
        Me.PanelL01.TabIndex = 71
        '
        'LabelName12
        '
        Me.LabelName12.AutoEllipsis = True
        Me.LabelName12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName12.ForeColor = System.Drawing.Color.White
        Me.LabelName12.Location = New System.Drawing.Point(98, 549)
        Me.LabelName12.Name = "LabelName12"
        Me.LabelName12.Size = New System.Drawing.Size(350, 35)
        Me.LabelName12.TabIndex = 187
        Me.LabelName12.Text = "Name HOGE Hoge"
        '
        'LabelName14
        '
        Me.LabelName14.AutoEllipsis = True
        Me.LabelName14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName14.ForeColor = System.Drawing.Color.White
        Me.LabelName14.Location = New System.Drawing.Point(98, 619)
        Me.LabelName14.Name = "LabelName14"
        Me.LabelName14.Size = New System.Drawing.Size(350, 35)
        Me.LabelName14.TabIndex = 188
        Me.LabelName14.Text = "Name HOGE Hoge"
        '
        'LabelName16
        '
        Me.LabelName16.AutoEllipsis = True
        Me.LabelName16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName16.ForeColor = System.Drawing.Color.White
        Me.LabelName16.Location = New System.Drawing.Point(98, 689)
        Me.LabelName16.Name = "LabelName16"
        Me.LabelName16.Size = New System.Drawing.Size(350, 35)
        Me.LabelName16.TabIndex = 189
        Me.LabelName16.Text = "Name HOGE Hoge"
        '
        'LabelName18
        '
        Me.LabelName18.AutoEllipsis = True
        Me.LabelName18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName18.ForeColor = System.Drawing.Color.White
        Me.LabelName18.Location = New System.Drawing.Point(98, 759)
        Me.LabelName18.Name = "LabelName18"
        Me.LabelName18.Size = New System.Drawing.Size(350, 35)
        Me.LabelName18.TabIndex = 190
        Me.LabelName18.Text = "Name HOGE Hoge"
        '
        'LabelName20
        '
        Me.LabelName20.AutoEllipsis = True
        Me.LabelName20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelName20.ForeColor = System.Drawing.Color.White
        Me.LabelName20.Location = New System.Drawing.Point(98, 829)
        Me.LabelName20.Name = "LabelName20"
        Me.LabelName20.Size = New System.Drawing.Size(350, 35)
        Me.LabelName20.TabIndex = 191
        Me.LabelName20.Text = "Name HOGE Hoge"
        '
        'LabelTeam12
        '
        Me.LabelTeam12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam12.AutoEllipsis = True
        Me.LabelTeam12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam12.ForeColor = System.Drawing.Color.White
        Me.LabelTeam12.Location = New System.Drawing.Point(454, 549)
        Me.LabelTeam12.Name = "LabelTeam12"
        Me.LabelTeam12.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam12.TabIndex = 192
        Me.LabelTeam12.Text = "Team hoge hoge"
        '
        'LabelTeam14
        '
        Me.LabelTeam14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam14.AutoEllipsis = True
        Me.LabelTeam14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam14.ForeColor = System.Drawing.Color.White
        Me.LabelTeam14.Location = New System.Drawing.Point(454, 619)
        Me.LabelTeam14.Name = "LabelTeam14"
        Me.LabelTeam14.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam14.TabIndex = 193
        Me.LabelTeam14.Text = "Team hoge hoge"
        '
        'LabelTeam16
        '
        Me.LabelTeam16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam16.AutoEllipsis = True
        Me.LabelTeam16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam16.ForeColor = System.Drawing.Color.White
        Me.LabelTeam16.Location = New System.Drawing.Point(454, 689)
        Me.LabelTeam16.Name = "LabelTeam16"
        Me.LabelTeam16.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam16.TabIndex = 194
        Me.LabelTeam16.Text = "Team hoge hoge"
        '
        'LabelTeam18
        '
        Me.LabelTeam18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam18.AutoEllipsis = True
        Me.LabelTeam18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam18.ForeColor = System.Drawing.Color.White
        Me.LabelTeam18.Location = New System.Drawing.Point(454, 759)
        Me.LabelTeam18.Name = "LabelTeam18"
        Me.LabelTeam18.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam18.TabIndex = 195
        Me.LabelTeam18.Text = "Team hoge hoge"
        '
        'LabelTeam20
        '
        Me.LabelTeam20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTeam20.AutoEllipsis = True
        Me.LabelTeam20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelTeam20.ForeColor = System.Drawing.Color.White
        Me.LabelTeam20.Location = New System.Drawing.Point(454, 829)
        Me.LabelTeam20.Name = "LabelTeam20"
        Me.LabelTeam20.Size = New System.Drawing.Size(262, 35)
        Me.LabelTeam20.TabIndex = 196
        Me.LabelTeam20.Text = "Team hoge hoge"
        '
        'LabelClass12
        '
        Me.LabelClass12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass12.BackColor = System.Drawing.Color.Black
        Me.LabelClass12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass12.ForeColor = System.Drawing.Color.White
        Me.LabelClass12.Location = New System.Drawing.Point(717, 549)
        Me.LabelClass12.Name = "LabelClass12"
        Me.LabelClass12.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass12.TabIndex = 197
        Me.LabelClass12.Text = "Class hoge hoge"
        Me.LabelClass12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass14
        '
        Me.LabelClass14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass14.BackColor = System.Drawing.Color.Black
        Me.LabelClass14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass14.ForeColor = System.Drawing.Color.White
        Me.LabelClass14.Location = New System.Drawing.Point(717, 619)
        Me.LabelClass14.Name = "LabelClass14"
        Me.LabelClass14.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass14.TabIndex = 198
        Me.LabelClass14.Text = "Class hoge hoge"
        Me.LabelClass14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass16
        '
        Me.LabelClass16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass16.BackColor = System.Drawing.Color.Black
        Me.LabelClass16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass16.ForeColor = System.Drawing.Color.White
        Me.LabelClass16.Location = New System.Drawing.Point(717, 689)
        Me.LabelClass16.Name = "LabelClass16"
        Me.LabelClass16.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass16.TabIndex = 199
        Me.LabelClass16.Text = "Class hoge hoge"
        Me.LabelClass16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass18
        '
        Me.LabelClass18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass18.BackColor = System.Drawing.Color.Black
        Me.LabelClass18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass18.ForeColor = System.Drawing.Color.White
        Me.LabelClass18.Location = New System.Drawing.Point(717, 759)
        Me.LabelClass18.Name = "LabelClass18"
        Me.LabelClass18.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass18.TabIndex = 200
        Me.LabelClass18.Text = "Class hoge hoge"
        Me.LabelClass18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelClass20
        '
        Me.LabelClass20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelClass20.BackColor = System.Drawing.Color.Black
        Me.LabelClass20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelClass20.ForeColor = System.Drawing.Color.White
        Me.LabelClass20.Location = New System.Drawing.Point(717, 829)
        Me.LabelClass20.Name = "LabelClass20"
        Me.LabelClass20.Size = New System.Drawing.Size(258, 35)
        Me.LabelClass20.TabIndex = 201
        Me.LabelClass20.Text = "Class hoge hoge"
        Me.LabelClass20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelBestLap12
        '
        Me.LabelBestLap12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap12.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap12.Location = New System.Drawing.Point(1208, 549)
        Me.LabelBestLap12.Name = "LabelBestLap12"
        Me.LabelBestLap12.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap12.TabIndex = 204
        Me.LabelBestLap12.Text = "999.999"
        Me.LabelBestLap12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime12
        '
        Me.LabelLastLapTime12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime12.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime12.Location = New System.Drawing.Point(1072, 549)
        Me.LabelLastLapTime12.Name = "LabelLastLapTime12"
        Me.LabelLastLapTime12.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime12.TabIndex = 203
        Me.LabelLastLapTime12.Text = "999.999"
        Me.LabelLastLapTime12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap12
        '
        Me.LabelLap12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap12.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap12.ForeColor = System.Drawing.Color.White
        Me.LabelLap12.Location = New System.Drawing.Point(976, 549)
        Me.LabelLap12.Name = "LabelLap12"
        Me.LabelLap12.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap12.TabIndex = 202
        Me.LabelLap12.Text = "000L"
        Me.LabelLap12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelBestLap14
        '
        Me.LabelBestLap14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap14.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap14.Location = New System.Drawing.Point(1208, 619)
        Me.LabelBestLap14.Name = "LabelBestLap14"
        Me.LabelBestLap14.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap14.TabIndex = 207
        Me.LabelBestLap14.Text = "999.999"
        Me.LabelBestLap14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime14
        '
        Me.LabelLastLapTime14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime14.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime14.Location = New System.Drawing.Point(1072, 619)
        Me.LabelLastLapTime14.Name = "LabelLastLapTime14"
        Me.LabelLastLapTime14.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime14.TabIndex = 206
        Me.LabelLastLapTime14.Text = "999.999"
        Me.LabelLastLapTime14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap14
        '
        Me.LabelLap14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap14.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap14.ForeColor = System.Drawing.Color.White
        Me.LabelLap14.Location = New System.Drawing.Point(976, 619)
        Me.LabelLap14.Name = "LabelLap14"
        Me.LabelLap14.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap14.TabIndex = 205
        Me.LabelLap14.Text = "000L"
        Me.LabelLap14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelBestLap16
        '
        Me.LabelBestLap16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap16.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap16.Location = New System.Drawing.Point(1208, 689)
        Me.LabelBestLap16.Name = "LabelBestLap16"
        Me.LabelBestLap16.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap16.TabIndex = 210
        Me.LabelBestLap16.Text = "999.999"
        Me.LabelBestLap16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime16
        '
        Me.LabelLastLapTime16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime16.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime16.Location = New System.Drawing.Point(1072, 689)
        Me.LabelLastLapTime16.Name = "LabelLastLapTime16"
        Me.LabelLastLapTime16.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime16.TabIndex = 209
        Me.LabelLastLapTime16.Text = "999.999"
        Me.LabelLastLapTime16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap16
        '
        Me.LabelLap16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap16.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap16.ForeColor = System.Drawing.Color.White
        Me.LabelLap16.Location = New System.Drawing.Point(976, 689)
        Me.LabelLap16.Name = "LabelLap16"
        Me.LabelLap16.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap16.TabIndex = 208
        Me.LabelLap16.Text = "000L"
        Me.LabelLap16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelBestLap18
        '
        Me.LabelBestLap18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap18.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap18.Location = New System.Drawing.Point(1208, 759)
        Me.LabelBestLap18.Name = "LabelBestLap18"
        Me.LabelBestLap18.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap18.TabIndex = 213
        Me.LabelBestLap18.Text = "999.999"
        Me.LabelBestLap18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime18
        '
        Me.LabelLastLapTime18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime18.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime18.Location = New System.Drawing.Point(1072, 759)
        Me.LabelLastLapTime18.Name = "LabelLastLapTime18"
        Me.LabelLastLapTime18.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime18.TabIndex = 212
        Me.LabelLastLapTime18.Text = "999.999"
        Me.LabelLastLapTime18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap18
        '
        Me.LabelLap18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap18.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap18.ForeColor = System.Drawing.Color.White
        Me.LabelLap18.Location = New System.Drawing.Point(976, 759)
        Me.LabelLap18.Name = "LabelLap18"
        Me.LabelLap18.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap18.TabIndex = 211
        Me.LabelLap18.Text = "000L"
        Me.LabelLap18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelBestLap20
        '
        Me.LabelBestLap20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelBestLap20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelBestLap20.ForeColor = System.Drawing.Color.White
        Me.LabelBestLap20.Location = New System.Drawing.Point(1208, 829)
        Me.LabelBestLap20.Name = "LabelBestLap20"
        Me.LabelBestLap20.Size = New System.Drawing.Size(133, 35)
        Me.LabelBestLap20.TabIndex = 216
        Me.LabelBestLap20.Text = "999.999"
        Me.LabelBestLap20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLastLapTime20
        '
        Me.LabelLastLapTime20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLastLapTime20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLastLapTime20.ForeColor = System.Drawing.Color.White
        Me.LabelLastLapTime20.Location = New System.Drawing.Point(1072, 829)
        Me.LabelLastLapTime20.Name = "LabelLastLapTime20"
        Me.LabelLastLapTime20.Size = New System.Drawing.Size(133, 35)
        Me.LabelLastLapTime20.TabIndex = 215
        Me.LabelLastLapTime20.Text = "999.999"
        Me.LabelLastLapTime20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLap20
        '
        Me.LabelLap20.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLap20.Font = New System.Drawing.Font("Meiryo UI", 20.25!, System.Drawing.FontStyle.Bold)
        Me.LabelLap20.ForeColor = System.Drawing.Color.White
        Me.LabelLap20.Location = New System.Drawing.Point(976, 829)
        Me.LabelLap20.Name = "LabelLap20"
        Me.LabelLap20.Size = New System.Drawing.Size(90, 35)
        Me.LabelLap20.TabIndex = 214
        Me.LabelLap20.Text = "000L"
        Me.LabelLap20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1350, 882)
        Me.Controls.Add(Me.PictureBoxBar)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.LabelName20)
        Me.Controls.Add(Me.LabelName18)
        Me.Controls.Add(Me.LabelName16)
        Me.Controls.Add(Me.LabelName14)
        Me.Controls.Add(Me.LabelName12)
        Me.Controls.Add(Me.LabelName2)
        Me.Controls.Add(Me.LabelName10)
        Me.Controls.Add(Me.LabelName8)
        Me.Controls.Add(Me.LabelName7)
        Me.Controls.Add(Me.LabelName6)
        Me.Controls.Add(Me.LabelName5)
        Me.Controls.Add(Me.LabelName4)
        Me.Controls.Add(Me.LabelName3)
        Me.Controls.Add(Me.LabelName1)
        Me.Controls.Add(Me.LabelName9)
        Me.Controls.Add(Me.LabelBestLap20)
        Me.Controls.Add(Me.LabelLastLapTime20)
        Me.Controls.Add(Me.LabelLap20)
        Me.Controls.Add(Me.LabelBestLap18)
        Me.Controls.Add(Me.LabelLastLapTime18)
        Me.Controls.Add(Me.LabelLap18)
        Me.Controls.Add(Me.LabelBestLap16)
        Me.Controls.Add(Me.LabelLastLapTime16)
        Me.Controls.Add(Me.LabelLap16)
        Me.Controls.Add(Me.LabelBestLap14)
        Me.Controls.Add(Me.LabelLastLapTime14)
        Me.Controls.Add(Me.LabelLap14)
        Me.Controls.Add(Me.LabelBestLap12)
        Me.Controls.Add(Me.LabelLastLapTime12)
        Me.Controls.Add(Me.LabelLap12)
        Me.Controls.Add(Me.LabelClass20)
        Me.Controls.Add(Me.LabelClass18)
        Me.Controls.Add(Me.LabelClass16)
        Me.Controls.Add(Me.LabelClass14)
        Me.Controls.Add(Me.LabelClass12)
        Me.Controls.Add(Me.LabelTeam20)
        Me.Controls.Add(Me.LabelTeam18)
        Me.Controls.Add(Me.LabelTeam16)
        Me.Controls.Add(Me.LabelTeam14)
        Me.Controls.Add(Me.LabelTeam12)
        Me.Controls.Add(Me.LabelPos20)
        Me.Controls.Add(Me.LabelPos19)
        Me.Controls.Add(Me.LabelPos18)
        Me.Controls.Add(Me.LabelPos16)
        Me.Controls.Add(Me.LabelPos15)
        Me.Controls.Add(Me.LabelPos14)
        Me.Controls.Add(Me.LabelPos13)
        Me.Controls.Add(Me.LabelPos11)
        Me.Controls.Add(Me.LabelPos12)
        Me.Controls.Add(Me.LabelClass2)
        Me.Controls.Add(Me.LabelClass10)
        Me.Controls.Add(Me.LabelClass8)
        Me.Controls.Add(Me.LabelClass6)
        Me.Controls.Add(Me.LabelClass4)
        Me.Controls.Add(Me.LabelTeam)
        Me.Controls.Add(Me.LabelPos10)
        Me.Controls.Add(Me.LabelPos9)
        Me.Controls.Add(Me.LabelPos8)
        Me.Controls.Add(Me.LabelPos7)
        Me.Controls.Add(Me.LabelPos6)
        Me.Controls.Add(Me.LabelPos5)
        Me.Controls.Add(Me.LabelPos4)
        Me.Controls.Add(Me.LabelPos3)
        Me.Controls.Add(Me.LabelPos1)
        Me.Controls.Add(Me.LabelPos2)
        Me.Controls.Add(Me.LabelPos)
        Me.Controls.Add(Me.LabelBestLap10)
        Me.Controls.Add(Me.LabelLastLapTime10)
        Me.Controls.Add(Me.LabelLap10)
        Me.Controls.Add(Me.LabelBestLap9)
        Me.Controls.Add(Me.LabelLastLapTime9)
        Me.Controls.Add(Me.LabelLap9)
        Me.Controls.Add(Me.LabelBestLap8)
        Me.Controls.Add(Me.LabelLastLapTime8)
        Me.Controls.Add(Me.LabelLap8)
        Me.Controls.Add(Me.LabelBestLap7)
        Me.Controls.Add(Me.LabelLastLapTime7)
        Me.Controls.Add(Me.LabelLap7)
        Me.Controls.Add(Me.LabelBestLap6)
        Me.Controls.Add(Me.LabelLastLapTime6)
        Me.Controls.Add(Me.LabelLap6)
        Me.Controls.Add(Me.LabelBestLap5)
        Me.Controls.Add(Me.LabelLastLapTime5)
        Me.Controls.Add(Me.LabelLap5)
        Me.Controls.Add(Me.LabelBestLap4)
        Me.Controls.Add(Me.LabelLastLapTime4)
        Me.Controls.Add(Me.LabelLap4)
        Me.Controls.Add(Me.LabelBestLap3)
        Me.Controls.Add(Me.LabelLastLapTime3)
        Me.Controls.Add(Me.LabelLap3)
        Me.Controls.Add(Me.LabelBestLap1)
        Me.Controls.Add(Me.LabelLastLapTime1)
        Me.Controls.Add(Me.LabelLap1)
        Me.Controls.Add(Me.LabelBestLap2)
        Me.Controls.Add(Me.LabelLastLapTime2)
        Me.Controls.Add(Me.LabelLap2)
        Me.Controls.Add(Me.LabelBestC3Lap)
        Me.Controls.Add(Me.LabelBestLap)
        Me.Controls.Add(Me.LabelLap)
        Me.Controls.Add(Me.LabelTeam10)
        Me.Controls.Add(Me.LabelTeam9)
        Me.Controls.Add(Me.LabelTeam8)
        Me.Controls.Add(Me.LabelTeam7)
        Me.Controls.Add(Me.LabelTeam6)
        Me.Controls.Add(Me.LabelTeam5)
        Me.Controls.Add(Me.LabelTeam4)
        Me.Controls.Add(Me.LabelTeam3)
        Me.Controls.Add(Me.LabelTeam1)
        Me.Controls.Add(Me.LabelTeam2)
        Me.Controls.Add(Me.PanelL01)
        Me.Controls.Add(Me.PanelL03)
        Me.Controls.Add(Me.PanelL11)
        Me.Controls.Add(Me.PanelL09)
        Me.Controls.Add(Me.PanelL07)
        Me.Controls.Add(Me.PanelL19)
        Me.Controls.Add(Me.PanelL17)
        Me.Controls.Add(Me.PanelL15)
        Me.Controls.Add(Me.PanelL14)
        Me.Controls.Add(Me.PanelL13)
        Me.Controls.Add(Me.GroupBoxTitle)
        Me.Controls.Add(Me.LabelClass)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormMain"
        Me.Text = "sytenix's Timing Board HD for Practice "
        Me.GroupBoxTitle.ResumeLayout(False)
        Me.GroupBoxTitle.PerformLayout()
        Me.ContextMenuStripConfig.ResumeLayout(False)
        CType(Me.PictureBoxBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelL03.ResumeLayout(False)
        Me.PanelL07.ResumeLayout(False)
        Me.PanelL09.ResumeLayout(False)
        Me.PanelL11.ResumeLayout(False)
        Me.PanelL13.ResumeLayout(False)
        Me.PanelL14.ResumeLayout(False)
        Me.PanelL15.ResumeLayout(False)
        Me.PanelL17.ResumeLayout(False)
        Me.PanelL19.ResumeLayout(False)
        Me.PanelL01.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TimerUpdate As System.Windows.Forms.Timer
    Friend WithEvents GroupBoxTitle As System.Windows.Forms.GroupBox
    Friend WithEvents LabelClassName As System.Windows.Forms.Label
    Friend WithEvents LabelTime As System.Windows.Forms.Label
    Friend WithEvents TimerTime As System.Windows.Forms.Timer
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents LabelLap As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap As System.Windows.Forms.Label
    Friend WithEvents LabelBestC3Lap As System.Windows.Forms.Label
    Friend WithEvents PictureBoxBar As System.Windows.Forms.PictureBox
    Friend WithEvents LabelName2 As System.Windows.Forms.Label
    Friend WithEvents LabelLap2 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime2 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap2 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap1 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime1 As System.Windows.Forms.Label
    Friend WithEvents LabelLap1 As System.Windows.Forms.Label
    Friend WithEvents LabelName1 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap3 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime3 As System.Windows.Forms.Label
    Friend WithEvents LabelLap3 As System.Windows.Forms.Label
    Friend WithEvents LabelName3 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap4 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime4 As System.Windows.Forms.Label
    Friend WithEvents LabelLap4 As System.Windows.Forms.Label
    Friend WithEvents LabelName4 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap5 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime5 As System.Windows.Forms.Label
    Friend WithEvents LabelLap5 As System.Windows.Forms.Label
    Friend WithEvents LabelName5 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap6 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime6 As System.Windows.Forms.Label
    Friend WithEvents LabelLap6 As System.Windows.Forms.Label
    Friend WithEvents LabelName6 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap7 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime7 As System.Windows.Forms.Label
    Friend WithEvents LabelLap7 As System.Windows.Forms.Label
    Friend WithEvents LabelName7 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap8 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime8 As System.Windows.Forms.Label
    Friend WithEvents LabelLap8 As System.Windows.Forms.Label
    Friend WithEvents LabelName8 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap9 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime9 As System.Windows.Forms.Label
    Friend WithEvents LabelLap9 As System.Windows.Forms.Label
    Friend WithEvents LabelName9 As System.Windows.Forms.Label
    Friend WithEvents LabelBestLap10 As System.Windows.Forms.Label
    Friend WithEvents LabelLastLapTime10 As System.Windows.Forms.Label
    Friend WithEvents LabelLap10 As System.Windows.Forms.Label
    Friend WithEvents LabelName10 As System.Windows.Forms.Label
    Friend WithEvents LabelPos10 As System.Windows.Forms.Label
    Friend WithEvents LabelPos9 As System.Windows.Forms.Label
    Friend WithEvents LabelPos8 As System.Windows.Forms.Label
    Friend WithEvents LabelPos7 As System.Windows.Forms.Label
    Friend WithEvents LabelPos6 As System.Windows.Forms.Label
    Friend WithEvents LabelPos5 As System.Windows.Forms.Label
    Friend WithEvents LabelPos4 As System.Windows.Forms.Label
    Friend WithEvents LabelPos3 As System.Windows.Forms.Label
    Friend WithEvents LabelPos1 As System.Windows.Forms.Label
    Friend WithEvents LabelPos2 As System.Windows.Forms.Label
    Friend WithEvents LabelPos As System.Windows.Forms.Label
    Friend WithEvents LabelTeam10 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam9 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam8 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam7 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam6 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam5 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam4 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam3 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam1 As System.Windows.Forms.Label
    Friend WithEvents LabelTeam2 As Label
    Friend WithEvents LabelTeam As Label
    Friend WithEvents PanelL03 As Panel
    Friend WithEvents PanelL07 As Panel
    Friend WithEvents PanelL09 As Panel
    Friend WithEvents PanelL11 As Panel
    Friend WithEvents LabelClass As Label
    Friend WithEvents LabelClass3 As Label
    Friend WithEvents LabelClass5 As Label
    Friend WithEvents LabelClass7 As Label
    Friend WithEvents LabelClass9 As Label
    Friend WithEvents LabelClass4 As Label
    Friend WithEvents LabelClass6 As Label
    Friend WithEvents LabelClass8 As Label
    Friend WithEvents LabelClass10 As Label
    Friend WithEvents LabelClass2 As Label
    Friend WithEvents LabelPos20 As Label
    Friend WithEvents LabelPos19 As Label
    Friend WithEvents LabelPos18 As Label
    Friend WithEvents LabelPos17 As Label
    Friend WithEvents LabelPos16 As Label
    Friend WithEvents LabelPos15 As Label
    Friend WithEvents LabelPos14 As Label
    Friend WithEvents LabelPos13 As Label
    Friend WithEvents LabelPos11 As Label
    Friend WithEvents LabelPos12 As Label
    Friend WithEvents PanelL13 As Panel
    Friend WithEvents PanelL14 As Panel
    Friend WithEvents PanelL15 As Panel
    Friend WithEvents PanelL17 As Panel
    Friend WithEvents PanelL19 As Panel
    Friend WithEvents LabelClass1 As Label
    Friend WithEvents PanelL01 As Panel
    Friend WithEvents LabelName11 As Label
    Friend WithEvents LabelName13 As Label
    Friend WithEvents LabelName15 As Label
    Friend WithEvents LabelName17 As Label
    Friend WithEvents LabelName19 As Label
    Friend WithEvents LabelName12 As Label
    Friend WithEvents LabelName14 As Label
    Friend WithEvents LabelName16 As Label
    Friend WithEvents LabelName18 As Label
    Friend WithEvents LabelName20 As Label
    Friend WithEvents LabelTeam11 As Label
    Friend WithEvents LabelTeam13 As Label
    Friend WithEvents LabelTeam15 As Label
    Friend WithEvents LabelTeam17 As Label
    Friend WithEvents LabelTeam19 As Label
    Friend WithEvents LabelTeam12 As Label
    Friend WithEvents LabelTeam14 As Label
    Friend WithEvents LabelTeam16 As Label
    Friend WithEvents LabelTeam18 As Label
    Friend WithEvents LabelTeam20 As Label
    Friend WithEvents LabelClass12 As Label
    Friend WithEvents LabelClass14 As Label
    Friend WithEvents LabelClass16 As Label
    Friend WithEvents LabelClass18 As Label
    Friend WithEvents LabelClass20 As Label
    Friend WithEvents LabelClass11 As Label
    Friend WithEvents LabelClass13 As Label
    Friend WithEvents LabelClass15 As Label
    Friend WithEvents LabelClass17 As Label
    Friend WithEvents LabelClass19 As Label
    Friend WithEvents LabelBestLap12 As Label
    Friend WithEvents LabelLastLapTime12 As Label
    Friend WithEvents LabelLap12 As Label
    Friend WithEvents LabelBestLap14 As Label
    Friend WithEvents LabelLastLapTime14 As Label
    Friend WithEvents LabelLap14 As Label
    Friend WithEvents LabelBestLap16 As Label
    Friend WithEvents LabelLastLapTime16 As Label
    Friend WithEvents LabelLap16 As Label
    Friend WithEvents LabelBestLap18 As Label
    Friend WithEvents LabelLastLapTime18 As Label
    Friend WithEvents LabelLap18 As Label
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
