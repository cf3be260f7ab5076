Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.txtSportID = New System.Windows.Forms.TextBox()
        Me.lblSportID = New System.Windows.Forms.Label()
        Me.lblTeamID = New System.Windows.Forms.Label()
        Me.txtTeamID = New System.Windows.Forms.TextBox()
        Me.btnFindID = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtGamePk = New System.Windows.Forms.TextBox()
        Me.BtnGetGamePk = New System.Windows.Forms.Button()
        Me.gbox_Settings = New System.Windows.Forms.GroupBox()
        Me.chkUsePastGame = New System.Windows.Forms.CheckBox()
        Me.dtpPastGame = New System.Windows.Forms.DateTimePicker()
        Me.btnLeagueCodeHelp = New System.Windows.Forms.Button()
        Me.lblTimerState = New System.Windows.Forms.Label()
        Me.btnSaveSettings = New System.Windows.Forms.Button()
        Me.btnToggleTimer = New System.Windows.Forms.Button()
        Me.gbox_logs = New System.Windows.Forms.GroupBox()
        Me.btnCopyLogMSG = New System.Windows.Forms.Button()
        Me.btnOpenOutputDir = New System.Windows.Forms.Button()
        Me.btnClearLog = New System.Windows.Forms.Button()
        Me.lbx_Logs = New System.Windows.Forms.ListBox()
        Me.tmrReadStats = New System.Windows.Forms.Timer(Me.components)
        Me.bgx_OTS = New System.Windows.Forms.GroupBox()
        Me.lblOTS_Game_4 = New System.Windows.Forms.Label()
        Me.txtOTS_Team_ID_4 = New System.Windows.Forms.TextBox()
        Me.txtOTS_League_ID_4 = New System.Windows.Forms.TextBox()
        Me.lblOTS_Game_3 = New System.Windows.Forms.Label()
        Me.txtOTS_Team_ID_3 = New System.Windows.Forms.TextBox()
        Me.txtOTS_League_ID_3 = New System.Windows.Forms.TextBox()
        Me.lblOTS_Game_2 = New System.Windows.Forms.Label()
        Me.txtOTS_Team_ID_2 = New System.Windows.Forms.TextBox()
        Me.txtOTS_League_ID_2 = New System.Windows.Forms.TextBox()
        Me.lblOTS_Game_1 = New System.Windows.Forms.Label()
        Me.txtOTS_Team_ID_1 = New System.Windows.Forms.TextBox()
        Me.lblOTS_Team_ID = New System.Windows.Forms.Label()
        Me.txtOTS_League_ID_1 = New System.Windows.Forms.TextBox()
        Me.lblOTS_League_ID = New System.Windows.Forms.Label()
        Me.niTrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.gbox_Settings.SuspendLayout()
        Me.gbox_logs.SuspendLayout()
        Me.bgx_OTS.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSportID
        '
        Me.txtSportID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSportID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSportID.Location = New System.Drawing.Point(7, 23)
        Me.txtSportID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtSportID.Name = "txtSportID"
        Me.txtSportID.Size = New System.Drawing.Size(116, 22)
        Me.txtSportID.TabIndex = 1
        '
        'lblSportID
        '
        Me.lblSportID.AutoSize = True
        Me.lblSportID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSportID.Location = New System.Drawing.Point(131, 27)
        Me.lblSportID.Name = "lblSportID"
        Me.lblSportID.Size = New System.Drawing.Size(84, 16)
        Me.lblSportID.TabIndex = 2
        Me.lblSportID.Text = "League Code"
        '
        'lblTeamID
        '
        Me.lblTeamID.AutoSize = True
        Me.lblTeamID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTeamID.Location = New System.Drawing.Point(131, 70)
        Me.lblTeamID.Name = "lblTeamID"
        Me.lblTeamID.Size = New System.Drawing.Size(55, 16)
        Me.lblTeamID.TabIndex = 4
        Me.lblTeamID.Text = "Team ID"
        '
        'txtTeamID
        '
        Me.txtTeamID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTeamID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTeamID.Location = New System.Drawing.Point(7, 66)
        Me.txtTeamID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtTeamID.Name = "txtTeamID"
        Me.txtTeamID.Size = New System.Drawing.Size(116, 22)
        Me.txtTeamID.TabIndex = 3
        '
        'btnFindID
        '
        Me.btnFindID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFindID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFindID.Location = New System.Drawing.Point(224, 64)
        Me.btnFindID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnFindID.Name = "btnFindID"
        Me.btnFindID.Size = New System.Drawing.Size(87, 28)
        Me.btnFindID.TabIndex = 5
        Me.btnFindID.Text = "Find ID"
        Me.btnFindID.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(131, 164)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Game ID"
        '
        'txtGamePk
        '
        Me.txtGamePk.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtGamePk.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtGamePk.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGamePk.Location = New System.Drawing.Point(7, 160)
        Me.txtGamePk.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtGamePk.Name = "txtGamePk"
        Me.txtGamePk.Size = New System.Drawing.Size(116, 22)
        Me.txtGamePk.TabIndex = 6
        '
        'BtnGetGamePk
        '
        Me.BtnGetGamePk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGetGamePk.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGetGamePk.Location = New System.Drawing.Point(224, 158)
        Me.BtnGetGamePk.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnGetGamePk.Name = "BtnGetGamePk"
        Me.BtnGetGamePk.Size = New System.Drawing.Size(87, 28)
        Me.BtnGetGamePk.TabIndex = 8
        Me.BtnGetGamePk.Text = "Find Game"
        Me.BtnGetGamePk.UseVisualStyleBackColor = True
        '
        'gbox_Settings
        '
        Me.gbox_Settings.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_Settings.Controls.Add(Me.chkUsePastGame)
        Me.gbox_Settings.Controls.Add(Me.dtpPastGame)
        Me.gbox_Settings.Controls.Add(Me.btnLeagueCodeHelp)
        Me.gbox_Settings.Controls.Add(Me.txtSportID)
        Me.gbox_Settings.Controls.Add(Me.BtnGetGamePk)
        Me.gbox_Settings.Controls.Add(Me.lblSportID)
        Me.gbox_Settings.Controls.Add(Me.Label1)
        Me.gbox_Settings.Controls.Add(Me.txtTeamID)
        Me.gbox_Settings.Controls.Add(Me.txtGamePk)
        Me.gbox_Settings.Controls.Add(Me.lblTeamID)
        Me.gbox_Settings.Controls.Add(Me.btnFindID)
        Me.gbox_Settings.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbox_Settings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gbox_Settings.Location = New System.Drawing.Point(1, 1)
        Me.gbox_Settings.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbox_Settings.Name = "gbox_Settings"
        Me.gbox_Settings.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbox_Settings.Size = New System.Drawing.Size(322, 200)
        Me.gbox_Settings.TabIndex = 9
        Me.gbox_Settings.TabStop = False
        Me.gbox_Settings.Text = "Game Settings"
        '
        'chkUsePastGame
        '
        Me.chkUsePastGame.AutoSize = True
        Me.chkUsePastGame.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUsePastGame.Location = New System.Drawing.Point(134, 114)
        Me.chkUsePastGame.Name = "chkUsePastGame"
        Me.chkUsePastGame.Size = New System.Drawing.Size(108, 20)
        Me.chkUsePastGame.TabIndex = 13
        Me.chkUsePastGame.Text = "Use past date"
        Me.chkUsePastGame.UseVisualStyleBackColor = True
        '
        'dtpPastGame
        '
        Me.dtpPastGame.CalendarMonthBackground = System.Drawing.Color.White
        Me.dtpPastGame.CalendarTitleBackColor = System.Drawing.Color.DimGray
        Me.dtpPastGame.CustomFormat = ""
        Me.dtpPastGame.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpPastGame.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpPastGame.Location = New System.Drawing.Point(9, 110)
        Me.dtpPastGame.Name = "dtpPastGame"
        Me.dtpPastGame.Size = New System.Drawing.Size(114, 22)
        Me.dtpPastGame.TabIndex = 12
        '
        'btnLeagueCodeHelp
        '
        Me.btnLeagueCodeHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLeagueCodeHelp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLeagueCodeHelp.Location = New System.Drawing.Point(224, 20)
        Me.btnLeagueCodeHelp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnLeagueCodeHelp.Name = "btnLeagueCodeHelp"
        Me.btnLeagueCodeHelp.Size = New System.Drawing.Size(87, 28)
        Me.btnLeagueCodeHelp.TabIndex = 11
        Me.btnLeagueCodeHelp.Text = "Help"
        Me.btnLeagueCodeHelp.UseVisualStyleBackColor = True
        '
        'lblTimerState
        '
        Me.lblTimerState.AutoSize = True
        Me.lblTimerState.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimerState.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTimerState.Location = New System.Drawing.Point(130, 397)
        Me.lblTimerState.Name = "lblTimerState"
        Me.lblTimerState.Size = New System.Drawing.Size(20, 16)
        Me.lblTimerState.TabIndex = 10
        Me.lblTimerState.Text = "..."
        '
        'btnSaveSettings
        '
        Me.btnSaveSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnSaveSettings.Location = New System.Drawing.Point(1, 397)
        Me.btnSaveSettings.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnSaveSettings.Name = "btnSaveSettings"
        Me.btnSaveSettings.Size = New System.Drawing.Size(322, 28)
        Me.btnSaveSettings.TabIndex = 9
        Me.btnSaveSettings.Text = "Save Settings"
        Me.btnSaveSettings.UseVisualStyleBackColor = True
        '
        'btnToggleTimer
        '
        Me.btnToggleTimer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleTimer.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnToggleTimer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnToggleTimer.Location = New System.Drawing.Point(7, 387)
        Me.btnToggleTimer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnToggleTimer.Name = "btnToggleTimer"
        Me.btnToggleTimer.Size = New System.Drawing.Size(117, 28)
        Me.btnToggleTimer.TabIndex = 1
        Me.btnToggleTimer.Text = "Stop/Start"
        Me.btnToggleTimer.UseVisualStyleBackColor = True
        '
        'gbox_logs
        '
        Me.gbox_logs.Controls.Add(Me.btnCopyLogMSG)
        Me.gbox_logs.Controls.Add(Me.btnOpenOutputDir)
        Me.gbox_logs.Controls.Add(Me.btnClearLog)
        Me.gbox_logs.Controls.Add(Me.lblTimerState)
        Me.gbox_logs.Controls.Add(Me.lbx_Logs)
        Me.gbox_logs.Controls.Add(Me.btnToggleTimer)
        Me.gbox_logs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbox_logs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.gbox_logs.Location = New System.Drawing.Point(328, 1)
        Me.gbox_logs.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbox_logs.Name = "gbox_logs"
        Me.gbox_logs.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbox_logs.Size = New System.Drawing.Size(880, 424)
        Me.gbox_logs.TabIndex = 10
        Me.gbox_logs.TabStop = False
        Me.gbox_logs.Text = "Logs"
        '
        'btnCopyLogMSG
        '
        Me.btnCopyLogMSG.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopyLogMSG.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopyLogMSG.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnCopyLogMSG.Location = New System.Drawing.Point(614, 385)
        Me.btnCopyLogMSG.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnCopyLogMSG.Name = "btnCopyLogMSG"
        Me.btnCopyLogMSG.Size = New System.Drawing.Size(167, 28)
        Me.btnCopyLogMSG.TabIndex = 12
        Me.btnCopyLogMSG.Text = "Copy Selected Log Entry"
        Me.btnCopyLogMSG.UseVisualStyleBackColor = True
        '
        'btnOpenOutputDir
        '
        Me.btnOpenOutputDir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenOutputDir.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenOutputDir.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnOpenOutputDir.Location = New System.Drawing.Point(352, 385)
        Me.btnOpenOutputDir.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnOpenOutputDir.Name = "btnOpenOutputDir"
        Me.btnOpenOutputDir.Size = New System.Drawing.Size(166, 28)
        Me.btnOpenOutputDir.TabIndex = 11
        Me.btnOpenOutputDir.Text = "Open Output Directory"
        Me.btnOpenOutputDir.UseVisualStyleBackColor = True
        '
        'btnClearLog
        '
        Me.btnClearLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearLog.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClearLog.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnClearLog.Location = New System.Drawing.Point(787, 385)
        Me.btnClearLog.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(87, 28)
        Me.btnClearLog.TabIndex = 2
        Me.btnClearLog.Text = "Clear Log"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'lbx_Logs
        '
        Me.lbx_Logs.BackColor = System.Drawing.Color.Black
        Me.lbx_Logs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbx_Logs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbx_Logs.ForeColor = System.Drawing.Color.White
        Me.lbx_Logs.FormattingEnabled = True
        Me.lbx_Logs.ItemHeight = 14
        Me.lbx_Logs.Location = New System.Drawing.Point(7, 23)
        Me.lbx_Logs.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lbx_Logs.Name = "lbx_Logs"
        Me.lbx_Logs.Size = New System.Drawing.Size(867, 352)
        Me.lbx_Logs.TabIndex = 0
        '
        'tmrReadStats
        '
        Me.tmrReadStats.Interval = 5000
        '
        'bgx_OTS
        '
        Me.bgx_OTS.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.bgx_OTS.Controls.Add(Me.lblOTS_Game_4)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_Team_ID_4)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_League_ID_4)
        Me.bgx_OTS.Controls.Add(Me.lblOTS_Game_3)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_Team_ID_3)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_League_ID_3)
        Me.bgx_OTS.Controls.Add(Me.lblOTS_Game_2)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_Team_ID_2)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_League_ID_2)
        Me.bgx_OTS.Controls.Add(Me.lblOTS_Game_1)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_Team_ID_1)
        Me.bgx_OTS.Controls.Add(Me.lblOTS_Team_ID)
        Me.bgx_OTS.Controls.Add(Me.txtOTS_League_ID_1)
        Me.bgx_OTS.Controls.Add(Me.lblOTS_League_ID)
        Me.bgx_OTS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bgx_OTS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.bgx_OTS.Location = New System.Drawing.Point(1, 208)
        Me.bgx_OTS.Name = "bgx_OTS"
        Me.bgx_OTS.Size = New System.Drawing.Size(322, 180)
        Me.bgx_OTS.TabIndex = 11
        Me.bgx_OTS.TabStop = False
        Me.bgx_OTS.Text = "Out of Town Games"
        '
        'lblOTS_Game_4
        '
        Me.lblOTS_Game_4.AutoSize = True
        Me.lblOTS_Game_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOTS_Game_4.Location = New System.Drawing.Point(30, 149)
        Me.lblOTS_Game_4.Name = "lblOTS_Game_4"
        Me.lblOTS_Game_4.Size = New System.Drawing.Size(54, 16)
        Me.lblOTS_Game_4.TabIndex = 13
        Me.lblOTS_Game_4.Text = "Game 4"
        '
        'txtOTS_Team_ID_4
        '
        Me.txtOTS_Team_ID_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_Team_ID_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_Team_ID_4.Location = New System.Drawing.Point(189, 147)
        Me.txtOTS_Team_ID_4.Name = "txtOTS_Team_ID_4"
        Me.txtOTS_Team_ID_4.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_Team_ID_4.TabIndex = 12
        '
        'txtOTS_League_ID_4
        '
        Me.txtOTS_League_ID_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_League_ID_4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_League_ID_4.Location = New System.Drawing.Point(90, 146)
        Me.txtOTS_League_ID_4.Name = "txtOTS_League_ID_4"
        Me.txtOTS_League_ID_4.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_League_ID_4.TabIndex = 11
        '
        'lblOTS_Game_3
        '
        Me.lblOTS_Game_3.AutoSize = True
        Me.lblOTS_Game_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOTS_Game_3.Location = New System.Drawing.Point(30, 114)
        Me.lblOTS_Game_3.Name = "lblOTS_Game_3"
        Me.lblOTS_Game_3.Size = New System.Drawing.Size(54, 16)
        Me.lblOTS_Game_3.TabIndex = 10
        Me.lblOTS_Game_3.Text = "Game 3"
        '
        'txtOTS_Team_ID_3
        '
        Me.txtOTS_Team_ID_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_Team_ID_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_Team_ID_3.Location = New System.Drawing.Point(189, 112)
        Me.txtOTS_Team_ID_3.Name = "txtOTS_Team_ID_3"
        Me.txtOTS_Team_ID_3.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_Team_ID_3.TabIndex = 9
        '
        'txtOTS_League_ID_3
        '
        Me.txtOTS_League_ID_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_League_ID_3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_League_ID_3.Location = New System.Drawing.Point(90, 111)
        Me.txtOTS_League_ID_3.Name = "txtOTS_League_ID_3"
        Me.txtOTS_League_ID_3.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_League_ID_3.TabIndex = 8
        '
        'lblOTS_Game_2
        '
        Me.lblOTS_Game_2.AutoSize = True
        Me.lblOTS_Game_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOTS_Game_2.Location = New System.Drawing.Point(30, 78)
        Me.lblOTS_Game_2.Name = "lblOTS_Game_2"
        Me.lblOTS_Game_2.Size = New System.Drawing.Size(54, 16)
        Me.lblOTS_Game_2.TabIndex = 7
        Me.lblOTS_Game_2.Text = "Game 2"
        '
        'txtOTS_Team_ID_2
        '
        Me.txtOTS_Team_ID_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_Team_ID_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_Team_ID_2.Location = New System.Drawing.Point(189, 76)
        Me.txtOTS_Team_ID_2.Name = "txtOTS_Team_ID_2"
        Me.txtOTS_Team_ID_2.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_Team_ID_2.TabIndex = 6
        '
        'txtOTS_League_ID_2
        '
        Me.txtOTS_League_ID_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_League_ID_2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_League_ID_2.Location = New System.Drawing.Point(90, 75)
        Me.txtOTS_League_ID_2.Name = "txtOTS_League_ID_2"
        Me.txtOTS_League_ID_2.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_League_ID_2.TabIndex = 5
        '
        'lblOTS_Game_1
        '
        Me.lblOTS_Game_1.AutoSize = True
        Me.lblOTS_Game_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOTS_Game_1.Location = New System.Drawing.Point(30, 42)
        Me.lblOTS_Game_1.Name = "lblOTS_Game_1"
        Me.lblOTS_Game_1.Size = New System.Drawing.Size(54, 16)
        Me.lblOTS_Game_1.TabIndex = 4
        Me.lblOTS_Game_1.Text = "Game 1"
        '
        'txtOTS_Team_ID_1
        '
        Me.txtOTS_Team_ID_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_Team_ID_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_Team_ID_1.Location = New System.Drawing.Point(189, 40)
        Me.txtOTS_Team_ID_1.Name = "txtOTS_Team_ID_1"
        Me.txtOTS_Team_ID_1.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_Team_ID_1.TabIndex = 3
        '
        'lblOTS_Team_ID
        '
        Me.lblOTS_Team_ID.AutoSize = True
        Me.lblOTS_Team_ID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOTS_Team_ID.Location = New System.Drawing.Point(186, 21)
        Me.lblOTS_Team_ID.Name = "lblOTS_Team_ID"
        Me.lblOTS_Team_ID.Size = New System.Drawing.Size(55, 16)
        Me.lblOTS_Team_ID.TabIndex = 2
        Me.lblOTS_Team_ID.Text = "Team ID"
        '
        'txtOTS_League_ID_1
        '
        Me.txtOTS_League_ID_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOTS_League_ID_1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOTS_League_ID_1.Location = New System.Drawing.Point(90, 39)
        Me.txtOTS_League_ID_1.Name = "txtOTS_League_ID_1"
        Me.txtOTS_League_ID_1.Size = New System.Drawing.Size(63, 22)
        Me.txtOTS_League_ID_1.TabIndex = 1
        '
        'lblOTS_League_ID
        '
        Me.lblOTS_League_ID.AutoSize = True
        Me.lblOTS_League_ID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOTS_League_ID.Location = New System.Drawing.Point(87, 20)
        Me.lblOTS_League_ID.Name = "lblOTS_League_ID"
        Me.lblOTS_League_ID.Size = New System.Drawing.Size(66, 16)
        Me.lblOTS_League_ID.TabIndex = 0
        Me.lblOTS_League_ID.Text = "League ID"
        '
        'niTrayIcon
        '
        Me.niTrayIcon.Icon = CType(resources.GetObject("niTrayIcon.Icon"), System.Drawing.Icon)
        Me.niTrayIcon.Text = "ObraVia MLBAM API Interface"
        Me.niTrayIcon.Visible = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1220, 435)
        Me.Controls.Add(Me.bgx_OTS)
        Me.Controls.Add(Me.btnSaveSettings)
        Me.Controls.Add(Me.gbox_logs)
        Me.Controls.Add(Me.gbox_Settings)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "MLBAM API Translator"
        Me.gbox_Settings.ResumeLayout(False)
        Me.gbox_Settings.PerformLayout()
        Me.gbox_logs.ResumeLayout(False)
        Me.gbox_logs.PerformLayout()
        Me.bgx_OTS.ResumeLayout(False)
        Me.bgx_OTS.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtSportID As System.Windows.Forms.TextBox
    Friend WithEvents lblSportID As System.Windows.Forms.Label

End Class
