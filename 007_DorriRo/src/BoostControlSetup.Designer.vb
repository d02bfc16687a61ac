Partial Class BoostControlSetup
	Inherits WeifenLuo.WinFormsUI.Docking.DockContent
	
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Me.PWMGroup = New System.Windows.Forms.GroupBox
		Me.CANCfgRxTxt = New System.Windows.Forms.TextBox
		Me.CANCfgTxTxt = New System.Windows.Forms.TextBox
		Me.label11 = New System.Windows.Forms.Label
		Me.label10 = New System.Windows.Forms.Label
		Me.SysFiltTxt = New System.Windows.Forms.TextBox
		Me.label5 = New System.Windows.Forms.Label
		Me.DemFiltTxt = New System.Windows.Forms.TextBox
		Me.label4 = New System.Windows.Forms.Label
		Me.FailLbl = New System.Windows.Forms.Label
		Me.FloatingCANCmb = New System.Windows.Forms.ComboBox
		Me.CANTx2Txt = New System.Windows.Forms.TextBox
		Me.CANTx1Txt = New System.Windows.Forms.TextBox
		Me.label12 = New System.Windows.Forms.Label
		Me.label9 = New System.Windows.Forms.Label
		Me.label8 = New System.Windows.Forms.Label
		Me.toolStrip1 = New System.Windows.Forms.ToolStrip
		Me.OpenCfgCmd = New System.Windows.Forms.ToolStripButton
		Me.SaveCfgCmd = New System.Windows.Forms.ToolStripButton
		Me.CfgRevertCmd = New System.Windows.Forms.ToolStripButton
		Me.toolStripLabel1 = New System.Windows.Forms.ToolStripLabel
		Me.CANConIDcmb = New System.Windows.Forms.ToolStripComboBox
		Me.SWVerLbl = New System.Windows.Forms.ToolStripLabel
		Me.SerialLbl = New System.Windows.Forms.ToolStripLabel
		Me.AutoCalibCmd = New System.Windows.Forms.ToolStripButton
		Me.SaveCalibCmd = New System.Windows.Forms.ToolStripButton
		Me.tsResetOBDScmd = New System.Windows.Forms.ToolStripButton
		Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
		Me.tsBootLoadBoost = New System.Windows.Forms.ToolStripButton
		Me.statusStrip1 = New System.Windows.Forms.StatusStrip
		Me.EditLbl = New System.Windows.Forms.ToolStripStatusLabel
		Me.tsWarnLbl = New System.Windows.Forms.ToolStripStatusLabel
		Me.toolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
		Me.tsCommslbl = New System.Windows.Forms.ToolStripStatusLabel
		Me.AnScalGrp = New System.Windows.Forms.GroupBox
		Me.An2AllowNegChk = New System.Windows.Forms.CheckBox
		Me.An1AllowNegChk = New System.Windows.Forms.CheckBox
		Me.An2ScalMaxTxt = New System.Windows.Forms.TextBox
		Me.An1ScalMaxTxt = New System.Windows.Forms.TextBox
		Me.An2ScalMinTxt = New System.Windows.Forms.TextBox
		Me.An1ScalMinTxt = New System.Windows.Forms.TextBox
		Me.An2RawMaxTxt = New System.Windows.Forms.TextBox
		Me.An1RawMaxTxt = New System.Windows.Forms.TextBox
		Me.An2RawMinTxt = New System.Windows.Forms.TextBox
		Me.label18 = New System.Windows.Forms.Label
		Me.An1RawMinTxt = New System.Windows.Forms.TextBox
		Me.label17 = New System.Windows.Forms.Label
		Me.label13 = New System.Windows.Forms.Label
		Me.label16 = New System.Windows.Forms.Label
		Me.label6 = New System.Windows.Forms.Label
		Me.label15 = New System.Windows.Forms.Label
		Me.label7 = New System.Windows.Forms.Label
		Me.label14 = New System.Windows.Forms.Label
		Me.BoostTabs = New System.Windows.Forms.TabControl
		Me.BCUTab1 = New System.Windows.Forms.TabPage
		Me.CANDutyGrp = New System.Windows.Forms.GroupBox
		Me.CANDutyWordCmb = New System.Windows.Forms.ComboBox
		Me.CANDutyUseCmb = New System.Windows.Forms.ComboBox
		Me.label40 = New System.Windows.Forms.Label
		Me.CANDutyDefTxt = New System.Windows.Forms.TextBox
		Me.label38 = New System.Windows.Forms.Label
		Me.label35 = New System.Windows.Forms.Label
		Me.CANRxSidTxt = New System.Windows.Forms.TextBox
		Me.label34 = New System.Windows.Forms.Label
		Me.CANOptsGrp = New System.Windows.Forms.GroupBox
		Me.CANW4OptCmb = New System.Windows.Forms.ComboBox
		Me.label23 = New System.Windows.Forms.Label
		Me.CANW3OptCmb = New System.Windows.Forms.ComboBox
		Me.label22 = New System.Windows.Forms.Label
		Me.CANW2OptCmb = New System.Windows.Forms.ComboBox
		Me.label21 = New System.Windows.Forms.Label
		Me.CANW1OptCmb = New System.Windows.Forms.ComboBox
		Me.label20 = New System.Windows.Forms.Label
		Me.CANTx3RateTxt = New System.Windows.Forms.TextBox
		Me.label19 = New System.Windows.Forms.Label
		Me.CANTx2RateTxt = New System.Windows.Forms.TextBox
		Me.label3 = New System.Windows.Forms.Label
		Me.CANTx1RateTxt = New System.Windows.Forms.TextBox
		Me.label2 = New System.Windows.Forms.Label
		Me.CANTx3Txt = New System.Windows.Forms.TextBox
		Me.label1 = New System.Windows.Forms.Label
		Me.BCUTab2 = New System.Windows.Forms.TabPage
		Me.BCUTab4 = New System.Windows.Forms.TabPage
		Me.FailSafeGrp = New System.Windows.Forms.GroupBox
		Me.FailSafeCmb = New System.Windows.Forms.ComboBox
		Me.label44 = New System.Windows.Forms.Label
		Me.LimtsGrp = New System.Windows.Forms.GroupBox
		Me.InstabWindTxt = New System.Windows.Forms.TextBox
		Me.label33 = New System.Windows.Forms.Label
		Me.MaxRunToPTxt = New System.Windows.Forms.TextBox
		Me.InstabMaxCountTxt = New System.Windows.Forms.TextBox
		Me.label32 = New System.Windows.Forms.Label
		Me.MaxPWmDutyTxt = New System.Windows.Forms.TextBox
		Me.label31 = New System.Windows.Forms.Label
		Me.MinPWMDutyTxt = New System.Windows.Forms.TextBox
		Me.label30 = New System.Windows.Forms.Label
		Me.WindowDemPTxt = New System.Windows.Forms.TextBox
		Me.label29 = New System.Windows.Forms.Label
		Me.label28 = New System.Windows.Forms.Label
		Me.label27 = New System.Windows.Forms.Label
		Me.MaxTempTxt = New System.Windows.Forms.TextBox
		Me.label26 = New System.Windows.Forms.Label
		Me.MaxVoltsTxt = New System.Windows.Forms.TextBox
		Me.label25 = New System.Windows.Forms.Label
		Me.MinVoltsTxt = New System.Windows.Forms.TextBox
		Me.label24 = New System.Windows.Forms.Label
		Me.BCUTab5 = New System.Windows.Forms.TabPage
		Me.OBDSGrp = New System.Windows.Forms.GroupBox
		Me.OBDSFailPTxt = New System.Windows.Forms.TextBox
		Me.OBDSOnTimeTxt = New System.Windows.Forms.TextBox
		Me.label36 = New System.Windows.Forms.Label
		Me.OBDSMaxPTxt = New System.Windows.Forms.TextBox
		Me.label37 = New System.Windows.Forms.Label
		Me.label39 = New System.Windows.Forms.Label
		Me.OBDSMaxTTxt = New System.Windows.Forms.TextBox
		Me.label41 = New System.Windows.Forms.Label
		Me.OBDSMaxVTxt = New System.Windows.Forms.TextBox
		Me.label42 = New System.Windows.Forms.Label
		Me.OBDSMinVTxt = New System.Windows.Forms.TextBox
		Me.label43 = New System.Windows.Forms.Label
		Me.BCUTab3 = New System.Windows.Forms.TabPage
		Me.PWMGroup.SuspendLayout
		Me.toolStrip1.SuspendLayout
		Me.statusStrip1.SuspendLayout
		Me.AnScalGrp.SuspendLayout
		Me.BoostTabs.SuspendLayout
		Me.BCUTab1.SuspendLayout
		Me.CANDutyGrp.SuspendLayout
		Me.CANOptsGrp.SuspendLayout
		Me.BCUTab4.SuspendLayout
		Me.FailSafeGrp.SuspendLayout
		Me.LimtsGrp.SuspendLayout
		Me.BCUTab5.SuspendLayout
		Me.OBDSGrp.SuspendLayout
		Me.SuspendLayout
		'
		'PWMGroup
		'
		Me.PWMGroup.Controls.Add(Me.CANCfgRxTxt)
		Me.PWMGroup.Controls.Add(Me.CANCfgTxTxt)
		Me.PWMGroup.Controls.Add(Me.label11)
		Me.PWMGroup.Controls.Add(Me.label10)
		Me.PWMGroup.Controls.Add(Me.SysFiltTxt)
		Me.PWMGroup.Controls.Add(Me.label5)
		Me.PWMGroup.Controls.Add(Me.DemFiltTxt)
		Me.PWMGroup.Controls.Add(Me.label4)
		Me.PWMGroup.Controls.Add(Me.FailLbl)
		Me.PWMGroup.Location = New System.Drawing.Point(6, 6)
		Me.PWMGroup.Name = "PWMGroup"
		Me.PWMGroup.Size = New System.Drawing.Size(451, 75)
		Me.PWMGroup.TabIndex = 0
		Me.PWMGroup.TabStop = false
		Me.PWMGroup.Text = "Setup Options"
		'
		'CANCfgRxTxt
		'
		Me.CANCfgRxTxt.Location = New System.Drawing.Point(318, 45)
		Me.CANCfgRxTxt.Name = "CANCfgRxTxt"
		Me.CANCfgRxTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANCfgRxTxt.TabIndex = 10
		AddHandler Me.CANCfgRxTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANCfgRxTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'CANCfgTxTxt
		'
		Me.CANCfgTxTxt.Location = New System.Drawing.Point(318, 19)
		Me.CANCfgTxTxt.Name = "CANCfgTxTxt"
		Me.CANCfgTxTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANCfgTxTxt.TabIndex = 10
		AddHandler Me.CANCfgTxTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANCfgTxTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label11
		'
		Me.label11.Location = New System.Drawing.Point(224, 48)
		Me.label11.Name = "label11"
		Me.label11.Size = New System.Drawing.Size(100, 23)
		Me.label11.TabIndex = 9
		Me.label11.Text = "CANCfgRx"
		'
		'label10
		'
		Me.label10.Location = New System.Drawing.Point(224, 22)
		Me.label10.Name = "label10"
		Me.label10.Size = New System.Drawing.Size(100, 23)
		Me.label10.TabIndex = 9
		Me.label10.Text = "CANCfgTx"
		'
		'SysFiltTxt
		'
		Me.SysFiltTxt.Location = New System.Drawing.Point(101, 45)
		Me.SysFiltTxt.Name = "SysFiltTxt"
		Me.SysFiltTxt.Size = New System.Drawing.Size(100, 20)
		Me.SysFiltTxt.TabIndex = 10
		AddHandler Me.SysFiltTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.SysFiltTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label5
		'
		Me.label5.Location = New System.Drawing.Point(7, 48)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(100, 23)
		Me.label5.TabIndex = 9
		Me.label5.Text = "System Filter"
		'
		'DemFiltTxt
		'
		Me.DemFiltTxt.Location = New System.Drawing.Point(101, 19)
		Me.DemFiltTxt.Name = "DemFiltTxt"
		Me.DemFiltTxt.Size = New System.Drawing.Size(100, 20)
		Me.DemFiltTxt.TabIndex = 8
		AddHandler Me.DemFiltTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.DemFiltTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(7, 22)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(100, 23)
		Me.label4.TabIndex = 7
		Me.label4.Text = "Demand Filter"
		'
		'FailLbl
		'
		Me.FailLbl.ForeColor = System.Drawing.Color.Red
		Me.FailLbl.Location = New System.Drawing.Point(17, 95)
		Me.FailLbl.Name = "FailLbl"
		Me.FailLbl.Size = New System.Drawing.Size(172, 21)
		Me.FailLbl.TabIndex = 5
		'
		'FloatingCANCmb
		'
		Me.FloatingCANCmb.FormattingEnabled = true
		Me.FloatingCANCmb.Items.AddRange(New Object() {"VoltsRaw", "wgPRaw", "SysPRaw", "VoltsRawFilt", "wgPRawFilt", "SysPRawFilt", "Error", "ValveInDuty", "ValveOutDuty", "DempP", "wgP", "SysP", "InputDuty"})
		Me.FloatingCANCmb.Location = New System.Drawing.Point(318, 123)
		Me.FloatingCANCmb.Name = "FloatingCANCmb"
		Me.FloatingCANCmb.Size = New System.Drawing.Size(100, 21)
		Me.FloatingCANCmb.TabIndex = 11
		AddHandler Me.FloatingCANCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.FloatingCANCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'CANTx2Txt
		'
		Me.CANTx2Txt.Location = New System.Drawing.Point(101, 45)
		Me.CANTx2Txt.Name = "CANTx2Txt"
		Me.CANTx2Txt.Size = New System.Drawing.Size(100, 20)
		Me.CANTx2Txt.TabIndex = 10
		AddHandler Me.CANTx2Txt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANTx2Txt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'CANTx1Txt
		'
		Me.CANTx1Txt.Location = New System.Drawing.Point(101, 19)
		Me.CANTx1Txt.Name = "CANTx1Txt"
		Me.CANTx1Txt.Size = New System.Drawing.Size(100, 20)
		Me.CANTx1Txt.TabIndex = 10
		AddHandler Me.CANTx1Txt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANTx1Txt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label12
		'
		Me.label12.Location = New System.Drawing.Point(224, 126)
		Me.label12.Name = "label12"
		Me.label12.Size = New System.Drawing.Size(100, 23)
		Me.label12.TabIndex = 9
		Me.label12.Text = "CAN Tx Option"
		'
		'label9
		'
		Me.label9.Location = New System.Drawing.Point(7, 48)
		Me.label9.Name = "label9"
		Me.label9.Size = New System.Drawing.Size(100, 23)
		Me.label9.TabIndex = 9
		Me.label9.Text = "CANTx2"
		'
		'label8
		'
		Me.label8.Location = New System.Drawing.Point(7, 22)
		Me.label8.Name = "label8"
		Me.label8.Size = New System.Drawing.Size(100, 23)
		Me.label8.TabIndex = 9
		Me.label8.Text = "CANTx1"
		'
		'toolStrip1
		'
		Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenCfgCmd, Me.SaveCfgCmd, Me.CfgRevertCmd, Me.toolStripLabel1, Me.CANConIDcmb, Me.SWVerLbl, Me.SerialLbl, Me.AutoCalibCmd, Me.SaveCalibCmd, Me.tsResetOBDScmd, Me.toolStripSeparator1, Me.tsBootLoadBoost})
		Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
		Me.toolStrip1.Name = "toolStrip1"
		Me.toolStrip1.Size = New System.Drawing.Size(476, 25)
		Me.toolStrip1.TabIndex = 1
		Me.toolStrip1.Text = "toolStrip1"
		'
		'OpenCfgCmd
		'
		Me.OpenCfgCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.OpenCfgCmd.Image = My.Resources.Open
		Me.OpenCfgCmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.OpenCfgCmd.Name = "OpenCfgCmd"
		Me.OpenCfgCmd.Size = New System.Drawing.Size(23, 22)
		Me.OpenCfgCmd.Text = "Open Calibration from HDD"
		AddHandler Me.OpenCfgCmd.Click, AddressOf Me.OpenCfgCmdClick
		'
		'SaveCfgCmd
		'
		Me.SaveCfgCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.SaveCfgCmd.Image = My.Resources.Save
		Me.SaveCfgCmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.SaveCfgCmd.Name = "SaveCfgCmd"
		Me.SaveCfgCmd.Size = New System.Drawing.Size(23, 22)
		Me.SaveCfgCmd.Text = "Save Calibration to HDD"
		AddHandler Me.SaveCfgCmd.Click, AddressOf Me.SaveCfgCmdClick
		'
		'CfgRevertCmd
		'
		Me.CfgRevertCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.CfgRevertCmd.Image = My.Resources.Reset
		Me.CfgRevertCmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.CfgRevertCmd.Name = "CfgRevertCmd"
		Me.CfgRevertCmd.Size = New System.Drawing.Size(23, 22)
		Me.CfgRevertCmd.Text = "Revert to Live"
		AddHandler Me.CfgRevertCmd.Click, AddressOf Me.CfgRevertCmdClick
		'
		'toolStripLabel1
		'
		Me.toolStripLabel1.Name = "toolStripLabel1"
		Me.toolStripLabel1.Size = New System.Drawing.Size(61, 22)
		Me.toolStripLabel1.Text = "CAN Rx ID"
		'
		'CANConIDcmb
		'
		Me.CANConIDcmb.Name = "CANConIDcmb"
		Me.CANConIDcmb.Size = New System.Drawing.Size(121, 25)
		AddHandler Me.CANConIDcmb.Click, AddressOf Me.CANConIDcmbClick
		AddHandler Me.CANConIDcmb.TextChanged, AddressOf Me.CANConIDcmbTextChanged
		'
		'SWVerLbl
		'
		Me.SWVerLbl.Name = "SWVerLbl"
		Me.SWVerLbl.Size = New System.Drawing.Size(0, 22)
		'
		'SerialLbl
		'
		Me.SerialLbl.DoubleClickEnabled = true
		Me.SerialLbl.Name = "SerialLbl"
		Me.SerialLbl.Size = New System.Drawing.Size(0, 22)
		AddHandler Me.SerialLbl.DoubleClick, AddressOf Me.SerialLblDoubleClick
		'
		'AutoCalibCmd
		'
		Me.AutoCalibCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.AutoCalibCmd.Enabled = false
		Me.AutoCalibCmd.Image = My.Resources.Opts
		Me.AutoCalibCmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.AutoCalibCmd.Name = "AutoCalibCmd"
		Me.AutoCalibCmd.Size = New System.Drawing.Size(23, 22)
		Me.AutoCalibCmd.Text = "Auto Calibrate"
		AddHandler Me.AutoCalibCmd.Click, AddressOf Me.AutoCalibCmdClick
		'
		'SaveCalibCmd
		'
		Me.SaveCalibCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.SaveCalibCmd.Enabled = false
		Me.SaveCalibCmd.Image = My.Resources.Save
		Me.SaveCalibCmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.SaveCalibCmd.Name = "SaveCalibCmd"
		Me.SaveCalibCmd.Size = New System.Drawing.Size(23, 22)
		Me.SaveCalibCmd.Text = "Save Calibration"
		AddHandler Me.SaveCalibCmd.Click, AddressOf Me.SaveCalibCmdClick
		'
		'tsResetOBDScmd
		'
		Me.tsResetOBDScmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsResetOBDScmd.Image = My.Resources.CANReset
		Me.tsResetOBDScmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsResetOBDScmd.Name = "tsResetOBDScmd"
		Me.tsResetOBDScmd.Size = New System.Drawing.Size(23, 22)
		Me.tsResetOBDScmd.Text = "Reset OBDS"
		AddHandler Me.tsResetOBDScmd.Click, AddressOf Me.TsResetOBDScmdClick
		'
		'toolStripSeparator1
		'
		Me.toolStripSeparator1.Name = "toolStripSeparator1"
		Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
		'
		'tsBootLoadBoost
		'
		Me.tsBootLoadBoost.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsBootLoadBoost.Image = My.Resources.Flash
		Me.tsBootLoadBoost.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsBootLoadBoost.Name = "tsBootLoadBoost"
		Me.tsBootLoadBoost.Size = New System.Drawing.Size(23, 22)
		Me.tsBootLoadBoost.Text = "Upload Firmware"
		AddHandler Me.tsBootLoadBoost.Click, AddressOf Me.TsBootLoadBoostClick
		'
		'statusStrip1
		'
		Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditLbl, Me.tsWarnLbl, Me.toolStripStatusLabel1, Me.tsCommslbl})
		Me.statusStrip1.Location = New System.Drawing.Point(0, 577)
		Me.statusStrip1.Name = "statusStrip1"
		Me.statusStrip1.Size = New System.Drawing.Size(476, 22)
		Me.statusStrip1.SizingGrip = false
		Me.statusStrip1.TabIndex = 2
		Me.statusStrip1.Text = "statusStrip1"
		'
		'EditLbl
		'
		Me.EditLbl.Name = "EditLbl"
		Me.EditLbl.Size = New System.Drawing.Size(0, 17)
		'
		'tsWarnLbl
		'
		Me.tsWarnLbl.Image = My.Resources.Warning
		Me.tsWarnLbl.Name = "tsWarnLbl"
		Me.tsWarnLbl.Size = New System.Drawing.Size(135, 17)
		Me.tsWarnLbl.Text = "Incompatible Version"
		Me.tsWarnLbl.ToolTipText = "Incompatible Version"
		Me.tsWarnLbl.Visible = false
		'
		'toolStripStatusLabel1
		'
		Me.toolStripStatusLabel1.Name = "toolStripStatusLabel1"
		Me.toolStripStatusLabel1.Size = New System.Drawing.Size(311, 17)
		Me.toolStripStatusLabel1.Spring = true
		'
		'tsCommslbl
		'
		Me.tsCommslbl.AutoSize = false
		Me.tsCommslbl.BackColor = System.Drawing.Color.Red
		Me.tsCommslbl.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.tsCommslbl.Name = "tsCommslbl"
		Me.tsCommslbl.Size = New System.Drawing.Size(150, 17)
		Me.tsCommslbl.Text = "No Comms"
		'
		'AnScalGrp
		'
		Me.AnScalGrp.Controls.Add(Me.An2AllowNegChk)
		Me.AnScalGrp.Controls.Add(Me.An1AllowNegChk)
		Me.AnScalGrp.Controls.Add(Me.An2ScalMaxTxt)
		Me.AnScalGrp.Controls.Add(Me.An1ScalMaxTxt)
		Me.AnScalGrp.Controls.Add(Me.An2ScalMinTxt)
		Me.AnScalGrp.Controls.Add(Me.An1ScalMinTxt)
		Me.AnScalGrp.Controls.Add(Me.An2RawMaxTxt)
		Me.AnScalGrp.Controls.Add(Me.An1RawMaxTxt)
		Me.AnScalGrp.Controls.Add(Me.An2RawMinTxt)
		Me.AnScalGrp.Controls.Add(Me.label18)
		Me.AnScalGrp.Controls.Add(Me.An1RawMinTxt)
		Me.AnScalGrp.Controls.Add(Me.label17)
		Me.AnScalGrp.Controls.Add(Me.label13)
		Me.AnScalGrp.Controls.Add(Me.label16)
		Me.AnScalGrp.Controls.Add(Me.label6)
		Me.AnScalGrp.Controls.Add(Me.label15)
		Me.AnScalGrp.Controls.Add(Me.label7)
		Me.AnScalGrp.Controls.Add(Me.label14)
		Me.AnScalGrp.Location = New System.Drawing.Point(6, 362)
		Me.AnScalGrp.Name = "AnScalGrp"
		Me.AnScalGrp.Size = New System.Drawing.Size(451, 140)
		Me.AnScalGrp.TabIndex = 3
		Me.AnScalGrp.TabStop = false
		Me.AnScalGrp.Text = "Analogue Scaling"
		'
		'An2AllowNegChk
		'
		Me.An2AllowNegChk.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.An2AllowNegChk.Location = New System.Drawing.Point(224, 110)
		Me.An2AllowNegChk.Name = "An2AllowNegChk"
		Me.An2AllowNegChk.Size = New System.Drawing.Size(108, 24)
		Me.An2AllowNegChk.TabIndex = 11
		Me.An2AllowNegChk.Text = "An2 Allow Neg"
		Me.An2AllowNegChk.UseVisualStyleBackColor = true
		AddHandler Me.An2AllowNegChk.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'An1AllowNegChk
		'
		Me.An1AllowNegChk.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.An1AllowNegChk.Location = New System.Drawing.Point(7, 110)
		Me.An1AllowNegChk.Name = "An1AllowNegChk"
		Me.An1AllowNegChk.Size = New System.Drawing.Size(108, 24)
		Me.An1AllowNegChk.TabIndex = 11
		Me.An1AllowNegChk.Text = "An1 Allow Neg"
		Me.An1AllowNegChk.UseVisualStyleBackColor = true
		AddHandler Me.An1AllowNegChk.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'An2ScalMaxTxt
		'
		Me.An2ScalMaxTxt.Location = New System.Drawing.Point(317, 90)
		Me.An2ScalMaxTxt.Name = "An2ScalMaxTxt"
		Me.An2ScalMaxTxt.Size = New System.Drawing.Size(100, 20)
		Me.An2ScalMaxTxt.TabIndex = 10
		AddHandler Me.An2ScalMaxTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An2ScalMaxTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'An1ScalMaxTxt
		'
		Me.An1ScalMaxTxt.Location = New System.Drawing.Point(100, 90)
		Me.An1ScalMaxTxt.Name = "An1ScalMaxTxt"
		Me.An1ScalMaxTxt.Size = New System.Drawing.Size(100, 20)
		Me.An1ScalMaxTxt.TabIndex = 10
		AddHandler Me.An1ScalMaxTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An1ScalMaxTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'An2ScalMinTxt
		'
		Me.An2ScalMinTxt.Location = New System.Drawing.Point(317, 64)
		Me.An2ScalMinTxt.Name = "An2ScalMinTxt"
		Me.An2ScalMinTxt.Size = New System.Drawing.Size(100, 20)
		Me.An2ScalMinTxt.TabIndex = 10
		AddHandler Me.An2ScalMinTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An2ScalMinTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'An1ScalMinTxt
		'
		Me.An1ScalMinTxt.Location = New System.Drawing.Point(100, 64)
		Me.An1ScalMinTxt.Name = "An1ScalMinTxt"
		Me.An1ScalMinTxt.Size = New System.Drawing.Size(100, 20)
		Me.An1ScalMinTxt.TabIndex = 10
		AddHandler Me.An1ScalMinTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An1ScalMinTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'An2RawMaxTxt
		'
		Me.An2RawMaxTxt.Location = New System.Drawing.Point(317, 39)
		Me.An2RawMaxTxt.Name = "An2RawMaxTxt"
		Me.An2RawMaxTxt.Size = New System.Drawing.Size(100, 20)
		Me.An2RawMaxTxt.TabIndex = 10
		AddHandler Me.An2RawMaxTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An2RawMaxTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'An1RawMaxTxt
		'
		Me.An1RawMaxTxt.Location = New System.Drawing.Point(100, 39)
		Me.An1RawMaxTxt.Name = "An1RawMaxTxt"
		Me.An1RawMaxTxt.Size = New System.Drawing.Size(100, 20)
		Me.An1RawMaxTxt.TabIndex = 10
		AddHandler Me.An1RawMaxTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An1RawMaxTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'An2RawMinTxt
		'
		Me.An2RawMinTxt.Location = New System.Drawing.Point(317, 13)
		Me.An2RawMinTxt.Name = "An2RawMinTxt"
		Me.An2RawMinTxt.Size = New System.Drawing.Size(100, 20)
		Me.An2RawMinTxt.TabIndex = 10
		AddHandler Me.An2RawMinTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An2RawMinTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label18
		'
		Me.label18.Location = New System.Drawing.Point(223, 67)
		Me.label18.Name = "label18"
		Me.label18.Size = New System.Drawing.Size(100, 23)
		Me.label18.TabIndex = 9
		Me.label18.Text = "An2 Scaled Min"
		'
		'An1RawMinTxt
		'
		Me.An1RawMinTxt.Location = New System.Drawing.Point(100, 13)
		Me.An1RawMinTxt.Name = "An1RawMinTxt"
		Me.An1RawMinTxt.Size = New System.Drawing.Size(100, 20)
		Me.An1RawMinTxt.TabIndex = 10
		AddHandler Me.An1RawMinTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.An1RawMinTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label17
		'
		Me.label17.Location = New System.Drawing.Point(223, 16)
		Me.label17.Name = "label17"
		Me.label17.Size = New System.Drawing.Size(100, 23)
		Me.label17.TabIndex = 9
		Me.label17.Text = "An2 Raw Min"
		'
		'label13
		'
		Me.label13.Location = New System.Drawing.Point(6, 67)
		Me.label13.Name = "label13"
		Me.label13.Size = New System.Drawing.Size(100, 23)
		Me.label13.TabIndex = 9
		Me.label13.Text = "An1 Scaled Min"
		'
		'label16
		'
		Me.label16.Location = New System.Drawing.Point(223, 42)
		Me.label16.Name = "label16"
		Me.label16.Size = New System.Drawing.Size(100, 23)
		Me.label16.TabIndex = 9
		Me.label16.Text = "An2 Raw Max"
		'
		'label6
		'
		Me.label6.Location = New System.Drawing.Point(6, 16)
		Me.label6.Name = "label6"
		Me.label6.Size = New System.Drawing.Size(100, 23)
		Me.label6.TabIndex = 9
		Me.label6.Text = "An1 Raw Min"
		'
		'label15
		'
		Me.label15.Location = New System.Drawing.Point(223, 93)
		Me.label15.Name = "label15"
		Me.label15.Size = New System.Drawing.Size(100, 23)
		Me.label15.TabIndex = 9
		Me.label15.Text = "An2 Scaled Max"
		'
		'label7
		'
		Me.label7.Location = New System.Drawing.Point(6, 42)
		Me.label7.Name = "label7"
		Me.label7.Size = New System.Drawing.Size(100, 23)
		Me.label7.TabIndex = 9
		Me.label7.Text = "An1 Raw Max"
		'
		'label14
		'
		Me.label14.Location = New System.Drawing.Point(6, 93)
		Me.label14.Name = "label14"
		Me.label14.Size = New System.Drawing.Size(100, 23)
		Me.label14.TabIndex = 9
		Me.label14.Text = "An1 Scaled Max"
		'
		'BoostTabs
		'
		Me.BoostTabs.Controls.Add(Me.BCUTab1)
		Me.BoostTabs.Controls.Add(Me.BCUTab2)
		Me.BoostTabs.Controls.Add(Me.BCUTab4)
		Me.BoostTabs.Controls.Add(Me.BCUTab5)
		Me.BoostTabs.Controls.Add(Me.BCUTab3)
		Me.BoostTabs.Dock = System.Windows.Forms.DockStyle.Fill
		Me.BoostTabs.Location = New System.Drawing.Point(0, 25)
		Me.BoostTabs.Name = "BoostTabs"
		Me.BoostTabs.SelectedIndex = 0
		Me.BoostTabs.Size = New System.Drawing.Size(476, 552)
		Me.BoostTabs.TabIndex = 4
		'
		'BCUTab1
		'
		Me.BCUTab1.AutoScroll = true
		Me.BCUTab1.BackColor = System.Drawing.SystemColors.Control
		Me.BCUTab1.Controls.Add(Me.CANDutyGrp)
		Me.BCUTab1.Controls.Add(Me.CANOptsGrp)
		Me.BCUTab1.Controls.Add(Me.PWMGroup)
		Me.BCUTab1.Controls.Add(Me.AnScalGrp)
		Me.BCUTab1.Location = New System.Drawing.Point(4, 22)
		Me.BCUTab1.Name = "BCUTab1"
		Me.BCUTab1.Padding = New System.Windows.Forms.Padding(3)
		Me.BCUTab1.Size = New System.Drawing.Size(468, 526)
		Me.BCUTab1.TabIndex = 0
		Me.BCUTab1.Text = "Setup"
		'
		'CANDutyGrp
		'
		Me.CANDutyGrp.Controls.Add(Me.CANDutyWordCmb)
		Me.CANDutyGrp.Controls.Add(Me.CANDutyUseCmb)
		Me.CANDutyGrp.Controls.Add(Me.label40)
		Me.CANDutyGrp.Controls.Add(Me.CANDutyDefTxt)
		Me.CANDutyGrp.Controls.Add(Me.label38)
		Me.CANDutyGrp.Controls.Add(Me.label35)
		Me.CANDutyGrp.Controls.Add(Me.CANRxSidTxt)
		Me.CANDutyGrp.Controls.Add(Me.label34)
		Me.CANDutyGrp.Location = New System.Drawing.Point(6, 274)
		Me.CANDutyGrp.Name = "CANDutyGrp"
		Me.CANDutyGrp.Size = New System.Drawing.Size(451, 82)
		Me.CANDutyGrp.TabIndex = 5
		Me.CANDutyGrp.TabStop = false
		Me.CANDutyGrp.Text = "CAN Input Duty"
		'
		'CANDutyWordCmb
		'
		Me.CANDutyWordCmb.FormattingEnabled = true
		Me.CANDutyWordCmb.Items.AddRange(New Object() {"Word 1", "Word 2", "Word 3", "Word 4"})
		Me.CANDutyWordCmb.Location = New System.Drawing.Point(101, 45)
		Me.CANDutyWordCmb.Name = "CANDutyWordCmb"
		Me.CANDutyWordCmb.Size = New System.Drawing.Size(100, 21)
		Me.CANDutyWordCmb.TabIndex = 35
		AddHandler Me.CANDutyWordCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.CANDutyWordCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'CANDutyUseCmb
		'
		Me.CANDutyUseCmb.FormattingEnabled = true
		Me.CANDutyUseCmb.Items.AddRange(New Object() {"No", "Yes"})
		Me.CANDutyUseCmb.Location = New System.Drawing.Point(317, 45)
		Me.CANDutyUseCmb.Name = "CANDutyUseCmb"
		Me.CANDutyUseCmb.Size = New System.Drawing.Size(100, 21)
		Me.CANDutyUseCmb.TabIndex = 26
		AddHandler Me.CANDutyUseCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.CANDutyUseCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'label40
		'
		Me.label40.Location = New System.Drawing.Point(223, 48)
		Me.label40.Name = "label40"
		Me.label40.Size = New System.Drawing.Size(100, 23)
		Me.label40.TabIndex = 25
		Me.label40.Text = "Use CAN Duty"
		'
		'CANDutyDefTxt
		'
		Me.CANDutyDefTxt.Location = New System.Drawing.Point(317, 19)
		Me.CANDutyDefTxt.Name = "CANDutyDefTxt"
		Me.CANDutyDefTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANDutyDefTxt.TabIndex = 34
		AddHandler Me.CANDutyDefTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANDutyDefTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label38
		'
		Me.label38.Location = New System.Drawing.Point(224, 22)
		Me.label38.Name = "label38"
		Me.label38.Size = New System.Drawing.Size(100, 23)
		Me.label38.TabIndex = 33
		Me.label38.Text = "CAN Duty Default"
		'
		'label35
		'
		Me.label35.Location = New System.Drawing.Point(7, 48)
		Me.label35.Name = "label35"
		Me.label35.Size = New System.Drawing.Size(100, 23)
		Me.label35.TabIndex = 31
		Me.label35.Text = "CAN Duty Word"
		'
		'CANRxSidTxt
		'
		Me.CANRxSidTxt.Location = New System.Drawing.Point(100, 19)
		Me.CANRxSidTxt.Name = "CANRxSidTxt"
		Me.CANRxSidTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANRxSidTxt.TabIndex = 30
		AddHandler Me.CANRxSidTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANRxSidTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label34
		'
		Me.label34.Location = New System.Drawing.Point(7, 22)
		Me.label34.Name = "label34"
		Me.label34.Size = New System.Drawing.Size(100, 23)
		Me.label34.TabIndex = 29
		Me.label34.Text = "CAN Duty ID"
		'
		'CANOptsGrp
		'
		Me.CANOptsGrp.Controls.Add(Me.CANW4OptCmb)
		Me.CANOptsGrp.Controls.Add(Me.label23)
		Me.CANOptsGrp.Controls.Add(Me.FloatingCANCmb)
		Me.CANOptsGrp.Controls.Add(Me.CANW3OptCmb)
		Me.CANOptsGrp.Controls.Add(Me.label22)
		Me.CANOptsGrp.Controls.Add(Me.CANW2OptCmb)
		Me.CANOptsGrp.Controls.Add(Me.CANTx2Txt)
		Me.CANOptsGrp.Controls.Add(Me.CANTx1Txt)
		Me.CANOptsGrp.Controls.Add(Me.label21)
		Me.CANOptsGrp.Controls.Add(Me.CANW1OptCmb)
		Me.CANOptsGrp.Controls.Add(Me.label20)
		Me.CANOptsGrp.Controls.Add(Me.label12)
		Me.CANOptsGrp.Controls.Add(Me.CANTx3RateTxt)
		Me.CANOptsGrp.Controls.Add(Me.label9)
		Me.CANOptsGrp.Controls.Add(Me.label19)
		Me.CANOptsGrp.Controls.Add(Me.CANTx2RateTxt)
		Me.CANOptsGrp.Controls.Add(Me.label8)
		Me.CANOptsGrp.Controls.Add(Me.label3)
		Me.CANOptsGrp.Controls.Add(Me.CANTx1RateTxt)
		Me.CANOptsGrp.Controls.Add(Me.label2)
		Me.CANOptsGrp.Controls.Add(Me.CANTx3Txt)
		Me.CANOptsGrp.Controls.Add(Me.label1)
		Me.CANOptsGrp.Location = New System.Drawing.Point(6, 87)
		Me.CANOptsGrp.Name = "CANOptsGrp"
		Me.CANOptsGrp.Size = New System.Drawing.Size(451, 180)
		Me.CANOptsGrp.TabIndex = 4
		Me.CANOptsGrp.TabStop = false
		Me.CANOptsGrp.Text = "CAN Options"
		'
		'CANW4OptCmb
		'
		Me.CANW4OptCmb.FormattingEnabled = true
		Me.CANW4OptCmb.Items.AddRange(New Object() {"VoltsRaw", "wgPRaw", "SysPRaw", "VoltsRawFilt", "wgPRawFilt", "SysPRawFilt", "Error", "ValveInDuty", "ValveOutDuty", "DempP", "wgP", "SysP", "InputDuty"})
		Me.CANW4OptCmb.Location = New System.Drawing.Point(318, 96)
		Me.CANW4OptCmb.Name = "CANW4OptCmb"
		Me.CANW4OptCmb.Size = New System.Drawing.Size(100, 21)
		Me.CANW4OptCmb.TabIndex = 24
		AddHandler Me.CANW4OptCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.CANW4OptCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'label23
		'
		Me.label23.Location = New System.Drawing.Point(224, 99)
		Me.label23.Name = "label23"
		Me.label23.Size = New System.Drawing.Size(100, 23)
		Me.label23.TabIndex = 23
		Me.label23.Text = "CAN W4 Option"
		'
		'CANW3OptCmb
		'
		Me.CANW3OptCmb.FormattingEnabled = true
		Me.CANW3OptCmb.Items.AddRange(New Object() {"VoltsRaw", "wgPRaw", "SysPRaw", "VoltsRawFilt", "wgPRawFilt", "SysPRawFilt", "Error", "ValveInDuty", "ValveOutDuty", "DempP", "wgP", "SysP", "InputDuty"})
		Me.CANW3OptCmb.Location = New System.Drawing.Point(318, 70)
		Me.CANW3OptCmb.Name = "CANW3OptCmb"
		Me.CANW3OptCmb.Size = New System.Drawing.Size(100, 21)
		Me.CANW3OptCmb.TabIndex = 22
		AddHandler Me.CANW3OptCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.CANW3OptCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'label22
		'
		Me.label22.Location = New System.Drawing.Point(224, 73)
		Me.label22.Name = "label22"
		Me.label22.Size = New System.Drawing.Size(100, 23)
		Me.label22.TabIndex = 21
		Me.label22.Text = "CAN W3 Option"
		'
		'CANW2OptCmb
		'
		Me.CANW2OptCmb.FormattingEnabled = true
		Me.CANW2OptCmb.Items.AddRange(New Object() {"VoltsRaw", "wgPRaw", "SysPRaw", "VoltsRawFilt", "wgPRawFilt", "SysPRawFilt", "Error", "ValveInDuty", "ValveOutDuty", "DempP", "wgP", "SysP", "InputDuty"})
		Me.CANW2OptCmb.Location = New System.Drawing.Point(318, 44)
		Me.CANW2OptCmb.Name = "CANW2OptCmb"
		Me.CANW2OptCmb.Size = New System.Drawing.Size(100, 21)
		Me.CANW2OptCmb.TabIndex = 20
		AddHandler Me.CANW2OptCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.CANW2OptCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'label21
		'
		Me.label21.Location = New System.Drawing.Point(224, 47)
		Me.label21.Name = "label21"
		Me.label21.Size = New System.Drawing.Size(100, 23)
		Me.label21.TabIndex = 19
		Me.label21.Text = "CAN W2 Option"
		'
		'CANW1OptCmb
		'
		Me.CANW1OptCmb.FormattingEnabled = true
		Me.CANW1OptCmb.Items.AddRange(New Object() {"VoltsRaw", "wgPRaw", "SysPRaw", "VoltsRawFilt", "wgPRawFilt", "SysPRawFilt", "Error", "ValveInDuty", "ValveOutDuty", "DempP", "wgP", "SysP", "InputDuty"})
		Me.CANW1OptCmb.Location = New System.Drawing.Point(318, 19)
		Me.CANW1OptCmb.Name = "CANW1OptCmb"
		Me.CANW1OptCmb.Size = New System.Drawing.Size(100, 21)
		Me.CANW1OptCmb.TabIndex = 13
		AddHandler Me.CANW1OptCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.CANW1OptCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'label20
		'
		Me.label20.Location = New System.Drawing.Point(224, 22)
		Me.label20.Name = "label20"
		Me.label20.Size = New System.Drawing.Size(100, 23)
		Me.label20.TabIndex = 12
		Me.label20.Text = "CAN W1 Option"
		'
		'CANTx3RateTxt
		'
		Me.CANTx3RateTxt.Location = New System.Drawing.Point(101, 149)
		Me.CANTx3RateTxt.Name = "CANTx3RateTxt"
		Me.CANTx3RateTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANTx3RateTxt.TabIndex = 18
		AddHandler Me.CANTx3RateTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANTx3RateTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label19
		'
		Me.label19.Location = New System.Drawing.Point(8, 152)
		Me.label19.Name = "label19"
		Me.label19.Size = New System.Drawing.Size(100, 23)
		Me.label19.TabIndex = 17
		Me.label19.Text = "CANTx3Rate"
		'
		'CANTx2RateTxt
		'
		Me.CANTx2RateTxt.Location = New System.Drawing.Point(101, 123)
		Me.CANTx2RateTxt.Name = "CANTx2RateTxt"
		Me.CANTx2RateTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANTx2RateTxt.TabIndex = 16
		AddHandler Me.CANTx2RateTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANTx2RateTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(8, 126)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(100, 23)
		Me.label3.TabIndex = 15
		Me.label3.Text = "CANTx2Rate"
		'
		'CANTx1RateTxt
		'
		Me.CANTx1RateTxt.Location = New System.Drawing.Point(100, 97)
		Me.CANTx1RateTxt.Name = "CANTx1RateTxt"
		Me.CANTx1RateTxt.Size = New System.Drawing.Size(100, 20)
		Me.CANTx1RateTxt.TabIndex = 14
		AddHandler Me.CANTx1RateTxt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANTx1RateTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(7, 100)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(100, 23)
		Me.label2.TabIndex = 13
		Me.label2.Text = "CANTx1Rate"
		'
		'CANTx3Txt
		'
		Me.CANTx3Txt.Location = New System.Drawing.Point(101, 71)
		Me.CANTx3Txt.Name = "CANTx3Txt"
		Me.CANTx3Txt.Size = New System.Drawing.Size(100, 20)
		Me.CANTx3Txt.TabIndex = 12
		AddHandler Me.CANTx3Txt.KeyDown, AddressOf Me.ControlKeyDown
		AddHandler Me.CANTx3Txt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(7, 74)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(100, 23)
		Me.label1.TabIndex = 11
		Me.label1.Text = "CANTx3"
		'
		'BCUTab2
		'
		Me.BCUTab2.AutoScroll = true
		Me.BCUTab2.BackColor = System.Drawing.SystemColors.Control
		Me.BCUTab2.Location = New System.Drawing.Point(4, 22)
		Me.BCUTab2.Name = "BCUTab2"
		Me.BCUTab2.Padding = New System.Windows.Forms.Padding(3)
		Me.BCUTab2.Size = New System.Drawing.Size(468, 526)
		Me.BCUTab2.TabIndex = 1
		Me.BCUTab2.Text = "Tables"
		'
		'BCUTab4
		'
		Me.BCUTab4.BackColor = System.Drawing.SystemColors.Control
		Me.BCUTab4.Controls.Add(Me.FailSafeGrp)
		Me.BCUTab4.Controls.Add(Me.LimtsGrp)
		Me.BCUTab4.Location = New System.Drawing.Point(4, 22)
		Me.BCUTab4.Name = "BCUTab4"
		Me.BCUTab4.Size = New System.Drawing.Size(468, 526)
		Me.BCUTab4.TabIndex = 3
		Me.BCUTab4.Text = "Limits"
		'
		'FailSafeGrp
		'
		Me.FailSafeGrp.Controls.Add(Me.FailSafeCmb)
		Me.FailSafeGrp.Controls.Add(Me.label44)
		Me.FailSafeGrp.Location = New System.Drawing.Point(9, 170)
		Me.FailSafeGrp.Name = "FailSafeGrp"
		Me.FailSafeGrp.Size = New System.Drawing.Size(433, 55)
		Me.FailSafeGrp.TabIndex = 1
		Me.FailSafeGrp.TabStop = false
		Me.FailSafeGrp.Text = "Fail Safe"
		Me.FailSafeGrp.Visible = false
		'
		'FailSafeCmb
		'
		Me.FailSafeCmb.FormattingEnabled = true
		Me.FailSafeCmb.Items.AddRange(New Object() {"None", "Fail Low", "Fail High"})
		Me.FailSafeCmb.Location = New System.Drawing.Point(99, 20)
		Me.FailSafeCmb.Name = "FailSafeCmb"
		Me.FailSafeCmb.Size = New System.Drawing.Size(100, 21)
		Me.FailSafeCmb.TabIndex = 1
		AddHandler Me.FailSafeCmb.SelectedIndexChanged, AddressOf Me.CANW1OptCmbSelectedIndexChanged
		AddHandler Me.FailSafeCmb.Click, AddressOf Me.FloatingCANCmbSelectedIndexChanged
		'
		'label44
		'
		Me.label44.Location = New System.Drawing.Point(6, 23)
		Me.label44.Name = "label44"
		Me.label44.Size = New System.Drawing.Size(100, 23)
		Me.label44.TabIndex = 0
		Me.label44.Text = "Fail Safe"
		'
		'LimtsGrp
		'
		Me.LimtsGrp.Controls.Add(Me.InstabWindTxt)
		Me.LimtsGrp.Controls.Add(Me.label33)
		Me.LimtsGrp.Controls.Add(Me.MaxRunToPTxt)
		Me.LimtsGrp.Controls.Add(Me.InstabMaxCountTxt)
		Me.LimtsGrp.Controls.Add(Me.label32)
		Me.LimtsGrp.Controls.Add(Me.MaxPWmDutyTxt)
		Me.LimtsGrp.Controls.Add(Me.label31)
		Me.LimtsGrp.Controls.Add(Me.MinPWMDutyTxt)
		Me.LimtsGrp.Controls.Add(Me.label30)
		Me.LimtsGrp.Controls.Add(Me.WindowDemPTxt)
		Me.LimtsGrp.Controls.Add(Me.label29)
		Me.LimtsGrp.Controls.Add(Me.label28)
		Me.LimtsGrp.Controls.Add(Me.label27)
		Me.LimtsGrp.Controls.Add(Me.MaxTempTxt)
		Me.LimtsGrp.Controls.Add(Me.label26)
		Me.LimtsGrp.Controls.Add(Me.MaxVoltsTxt)
		Me.LimtsGrp.Controls.Add(Me.label25)
		Me.LimtsGrp.Controls.Add(Me.MinVoltsTxt)
		Me.LimtsGrp.Controls.Add(Me.label24)
		Me.LimtsGrp.Location = New System.Drawing.Point(9, 4)
		Me.LimtsGrp.Name = "LimtsGrp"
		Me.LimtsGrp.Size = New System.Drawing.Size(433, 159)
		Me.LimtsGrp.TabIndex = 0
		Me.LimtsGrp.TabStop = false
		Me.LimtsGrp.Text = "Limits"
		'
		'InstabWindTxt
		'
		Me.InstabWindTxt.Location = New System.Drawing.Point(316, 97)
		Me.InstabWindTxt.Name = "InstabWindTxt"
		Me.InstabWindTxt.Size = New System.Drawing.Size(100, 20)
		Me.InstabWindTxt.TabIndex = 26
		'
		'label33
		'
		Me.label33.Location = New System.Drawing.Point(222, 100)
		Me.label33.Name = "label33"
		Me.label33.Size = New System.Drawing.Size(100, 23)
		Me.label33.TabIndex = 25
		Me.label33.Text = "Instability Window"
		'
		'MaxRunToPTxt
		'
		Me.MaxRunToPTxt.Location = New System.Drawing.Point(316, 19)
		Me.MaxRunToPTxt.Name = "MaxRunToPTxt"
		Me.MaxRunToPTxt.Size = New System.Drawing.Size(100, 20)
		Me.MaxRunToPTxt.TabIndex = 16
		AddHandler Me.MaxRunToPTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'InstabMaxCountTxt
		'
		Me.InstabMaxCountTxt.Location = New System.Drawing.Point(316, 71)
		Me.InstabMaxCountTxt.Name = "InstabMaxCountTxt"
		Me.InstabMaxCountTxt.Size = New System.Drawing.Size(100, 20)
		Me.InstabMaxCountTxt.TabIndex = 24
		AddHandler Me.InstabMaxCountTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label32
		'
		Me.label32.Location = New System.Drawing.Point(222, 74)
		Me.label32.Name = "label32"
		Me.label32.Size = New System.Drawing.Size(100, 23)
		Me.label32.TabIndex = 23
		Me.label32.Text = "Instability Max Cnt"
		'
		'MaxPWmDutyTxt
		'
		Me.MaxPWmDutyTxt.Location = New System.Drawing.Point(99, 123)
		Me.MaxPWmDutyTxt.Name = "MaxPWmDutyTxt"
		Me.MaxPWmDutyTxt.Size = New System.Drawing.Size(100, 20)
		Me.MaxPWmDutyTxt.TabIndex = 22
		AddHandler Me.MaxPWmDutyTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label31
		'
		Me.label31.Location = New System.Drawing.Point(5, 126)
		Me.label31.Name = "label31"
		Me.label31.Size = New System.Drawing.Size(100, 23)
		Me.label31.TabIndex = 21
		Me.label31.Text = "Max PWM Duty"
		'
		'MinPWMDutyTxt
		'
		Me.MinPWMDutyTxt.Location = New System.Drawing.Point(99, 97)
		Me.MinPWMDutyTxt.Name = "MinPWMDutyTxt"
		Me.MinPWMDutyTxt.Size = New System.Drawing.Size(100, 20)
		Me.MinPWMDutyTxt.TabIndex = 20
		AddHandler Me.MinPWMDutyTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label30
		'
		Me.label30.Location = New System.Drawing.Point(5, 100)
		Me.label30.Name = "label30"
		Me.label30.Size = New System.Drawing.Size(100, 23)
		Me.label30.TabIndex = 19
		Me.label30.Text = "Min PWM Duty"
		'
		'WindowDemPTxt
		'
		Me.WindowDemPTxt.Location = New System.Drawing.Point(316, 45)
		Me.WindowDemPTxt.Name = "WindowDemPTxt"
		Me.WindowDemPTxt.Size = New System.Drawing.Size(100, 20)
		Me.WindowDemPTxt.TabIndex = 18
		AddHandler Me.WindowDemPTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label29
		'
		Me.label29.Location = New System.Drawing.Point(222, 48)
		Me.label29.Name = "label29"
		Me.label29.Size = New System.Drawing.Size(100, 23)
		Me.label29.TabIndex = 17
		Me.label29.Text = "Window DemP"
		'
		'label28
		'
		Me.label28.Location = New System.Drawing.Point(222, 22)
		Me.label28.Name = "label28"
		Me.label28.Size = New System.Drawing.Size(100, 23)
		Me.label28.TabIndex = 15
		Me.label28.Text = "Run Time to DemP"
		'
		'label27
		'
		Me.label27.Location = New System.Drawing.Point(222, 22)
		Me.label27.Name = "label27"
		Me.label27.Size = New System.Drawing.Size(100, 23)
		Me.label27.TabIndex = 15
		Me.label27.Text = "Run Time to DemP"
		'
		'MaxTempTxt
		'
		Me.MaxTempTxt.Location = New System.Drawing.Point(99, 71)
		Me.MaxTempTxt.Name = "MaxTempTxt"
		Me.MaxTempTxt.Size = New System.Drawing.Size(100, 20)
		Me.MaxTempTxt.TabIndex = 14
		AddHandler Me.MaxTempTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label26
		'
		Me.label26.Location = New System.Drawing.Point(5, 74)
		Me.label26.Name = "label26"
		Me.label26.Size = New System.Drawing.Size(100, 23)
		Me.label26.TabIndex = 13
		Me.label26.Text = "Max Temperature"
		'
		'MaxVoltsTxt
		'
		Me.MaxVoltsTxt.Location = New System.Drawing.Point(99, 45)
		Me.MaxVoltsTxt.Name = "MaxVoltsTxt"
		Me.MaxVoltsTxt.Size = New System.Drawing.Size(100, 20)
		Me.MaxVoltsTxt.TabIndex = 12
		AddHandler Me.MaxVoltsTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label25
		'
		Me.label25.Location = New System.Drawing.Point(5, 48)
		Me.label25.Name = "label25"
		Me.label25.Size = New System.Drawing.Size(100, 23)
		Me.label25.TabIndex = 11
		Me.label25.Text = "Max Volts"
		'
		'MinVoltsTxt
		'
		Me.MinVoltsTxt.Location = New System.Drawing.Point(99, 19)
		Me.MinVoltsTxt.Name = "MinVoltsTxt"
		Me.MinVoltsTxt.Size = New System.Drawing.Size(100, 20)
		Me.MinVoltsTxt.TabIndex = 10
		AddHandler Me.MinVoltsTxt.KeyPress, AddressOf Me.ControlKeyPress
		'
		'label24
		'
		Me.label24.Location = New System.Drawing.Point(5, 22)
		Me.label24.Name = "label24"
		Me.label24.Size = New System.Drawing.Size(100, 23)
		Me.label24.TabIndex = 9
		Me.label24.Text = "Min Volts"
		'
		'BCUTab5
		'
		Me.BCUTab5.BackColor = System.Drawing.SystemColors.Control
		Me.BCUTab5.Controls.Add(Me.OBDSGrp)
		Me.BCUTab5.Location = New System.Drawing.Point(4, 22)
		Me.BCUTab5.Name = "BCUTab5"
		Me.BCUTab5.Size = New System.Drawing.Size(468, 526)
		Me.BCUTab5.TabIndex = 4
		Me.BCUTab5.Text = "OBDS"
		'
		'OBDSGrp
		'
		Me.OBDSGrp.Controls.Add(Me.OBDSFailPTxt)
		Me.OBDSGrp.Controls.Add(Me.OBDSOnTimeTxt)
		Me.OBDSGrp.Controls.Add(Me.label36)
		Me.OBDSGrp.Controls.Add(Me.OBDSMaxPTxt)
		Me.OBDSGrp.Controls.Add(Me.label37)
		Me.OBDSGrp.Controls.Add(Me.label39)
		Me.OBDSGrp.Controls.Add(Me.OBDSMaxTTxt)
		Me.OBDSGrp.Controls.Add(Me.label41)
		Me.OBDSGrp.Controls.Add(Me.OBDSMaxVTxt)
		Me.OBDSGrp.Controls.Add(Me.label42)
		Me.OBDSGrp.Controls.Add(Me.OBDSMinVTxt)
		Me.OBDSGrp.Controls.Add(Me.label43)
		Me.OBDSGrp.Location = New System.Drawing.Point(8, 3)
		Me.OBDSGrp.Name = "OBDSGrp"
		Me.OBDSGrp.Size = New System.Drawing.Size(433, 198)
		Me.OBDSGrp.TabIndex = 1
		Me.OBDSGrp.TabStop = false
		Me.OBDSGrp.Text = "OBDS"
		'
		'OBDSFailPTxt
		'
		Me.OBDSFailPTxt.Enabled = false
		Me.OBDSFailPTxt.Location = New System.Drawing.Point(99, 149)
		Me.OBDSFailPTxt.Name = "OBDSFailPTxt"
		Me.OBDSFailPTxt.Size = New System.Drawing.Size(100, 20)
		Me.OBDSFailPTxt.TabIndex = 16
		'
		'OBDSOnTimeTxt
		'
		Me.OBDSOnTimeTxt.Enabled = false
		Me.OBDSOnTimeTxt.Location = New System.Drawing.Point(99, 123)
		Me.OBDSOnTimeTxt.Name = "OBDSOnTimeTxt"
		Me.OBDSOnTimeTxt.Size = New System.Drawing.Size(100, 20)
		Me.OBDSOnTimeTxt.TabIndex = 22
		'
		'label36
		'
		Me.label36.Location = New System.Drawing.Point(5, 126)
		Me.label36.Name = "label36"
		Me.label36.Size = New System.Drawing.Size(100, 23)
		Me.label36.TabIndex = 21
		Me.label36.Text = "On Time"
		'
		'OBDSMaxPTxt
		'
		Me.OBDSMaxPTxt.Enabled = false
		Me.OBDSMaxPTxt.Location = New System.Drawing.Point(99, 97)
		Me.OBDSMaxPTxt.Name = "OBDSMaxPTxt"
		Me.OBDSMaxPTxt.Size = New System.Drawing.Size(100, 20)
		Me.OBDSMaxPTxt.TabIndex = 20
		'
		'label37
		'
		Me.label37.Location = New System.Drawing.Point(5, 100)
		Me.label37.Name = "label37"
		Me.label37.Size = New System.Drawing.Size(100, 23)
		Me.label37.TabIndex = 19
		Me.label37.Text = "Max Pressure"
		'
		'label39
		'
		Me.label39.Location = New System.Drawing.Point(5, 152)
		Me.label39.Name = "label39"
		Me.label39.Size = New System.Drawing.Size(100, 23)
		Me.label39.TabIndex = 15
		Me.label39.Text = "Fail to Achieve P"
		'
		'OBDSMaxTTxt
		'
		Me.OBDSMaxTTxt.Enabled = false
		Me.OBDSMaxTTxt.Location = New System.Drawing.Point(99, 71)
		Me.OBDSMaxTTxt.Name = "OBDSMaxTTxt"
		Me.OBDSMaxTTxt.Size = New System.Drawing.Size(100, 20)
		Me.OBDSMaxTTxt.TabIndex = 14
		'
		'label41
		'
		Me.label41.Location = New System.Drawing.Point(5, 74)
		Me.label41.Name = "label41"
		Me.label41.Size = New System.Drawing.Size(100, 23)
		Me.label41.TabIndex = 13
		Me.label41.Text = "Max Temperature"
		'
		'OBDSMaxVTxt
		'
		Me.OBDSMaxVTxt.Enabled = false
		Me.OBDSMaxVTxt.Location = New System.Drawing.Point(99, 45)
		Me.OBDSMaxVTxt.Name = "OBDSMaxVTxt"
		Me.OBDSMaxVTxt.Size = New System.Drawing.Size(100, 20)
		Me.OBDSMaxVTxt.TabIndex = 12
		'
		'label42
		'
		Me.label42.Location = New System.Drawing.Point(5, 48)
		Me.label42.Name = "label42"
		Me.label42.Size = New System.Drawing.Size(100, 23)
		Me.label42.TabIndex = 11
		Me.label42.Text = "Max Volts"
		'
		'OBDSMinVTxt
		'
		Me.OBDSMinVTxt.Enabled = false
		Me.OBDSMinVTxt.Location = New System.Drawing.Point(99, 19)
		Me.OBDSMinVTxt.Name = "OBDSMinVTxt"
		Me.OBDSMinVTxt.Size = New System.Drawing.Size(100, 20)
		Me.OBDSMinVTxt.TabIndex = 10
		'
		'label43
		'
		Me.label43.Location = New System.Drawing.Point(5, 22)
		Me.label43.Name = "label43"
		Me.label43.Size = New System.Drawing.Size(100, 23)
		Me.label43.TabIndex = 9
		Me.label43.Text = "Min Volts"
		'
		'BCUTab3
		'
		Me.BCUTab3.BackColor = System.Drawing.SystemColors.Control
		Me.BCUTab3.Location = New System.Drawing.Point(4, 22)
		Me.BCUTab3.Name = "BCUTab3"
		Me.BCUTab3.Size = New System.Drawing.Size(468, 526)
		Me.BCUTab3.TabIndex = 2
		Me.BCUTab3.Text = "Notes"
		'
		'BoostControlSetup
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoScroll = true
		Me.ClientSize = New System.Drawing.Size(476, 599)
		Me.Controls.Add(Me.BoostTabs)
		Me.Controls.Add(Me.statusStrip1)
		Me.Controls.Add(Me.toolStrip1)
		Me.DockAreas = CType(((((WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft _
			Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight) _
			Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop) _
			Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom) _
			Or WeifenLuo.WinFormsUI.Docking.DockAreas.Document),WeifenLuo.WinFormsUI.Docking.DockAreas)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Icon = My.Resources.TabIcon
		Me.Name = "BoostControlSetup"
		Me.Text = "WGC Setup"
		AddHandler Me.FormClosing, AddressOf Me.BoostControlSetupFormClosing
		Me.PWMGroup.ResumeLayout(false)
		Me.PWMGroup.PerformLayout
		Me.toolStrip1.ResumeLayout(false)
		Me.toolStrip1.PerformLayout
		Me.statusStrip1.ResumeLayout(false)
		Me.statusStrip1.PerformLayout
		Me.AnScalGrp.ResumeLayout(false)
		Me.AnScalGrp.PerformLayout
		Me.BoostTabs.ResumeLayout(false)
		Me.BCUTab1.ResumeLayout(false)
		Me.CANDutyGrp.ResumeLayout(false)
		Me.CANDutyGrp.PerformLayout
		Me.CANOptsGrp.ResumeLayout(false)
		Me.CANOptsGrp.PerformLayout
		Me.BCUTab4.ResumeLayout(false)
		Me.FailSafeGrp.ResumeLayout(false)
		Me.LimtsGrp.ResumeLayout(false)
		Me.LimtsGrp.PerformLayout
		Me.BCUTab5.ResumeLayout(false)
		Me.OBDSGrp.ResumeLayout(false)
		Me.OBDSGrp.PerformLayout
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
	
End Class
