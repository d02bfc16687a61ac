Partial Class ShiftSim
	Inherits WeifenLuo.WinFormsUI.Docking.DockContent
	
	Private mmTimer As Multimedia.Timer
	Private components As System.ComponentModel.IContainer
	
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.SimOptGrp = New System.Windows.Forms.GroupBox()
		Me.label4 = New System.Windows.Forms.Label()
		Me.RepeatCntTxt = New System.Windows.Forms.TextBox()
		Me.label3 = New System.Windows.Forms.Label()
		Me.label2 = New System.Windows.Forms.Label()
		Me.GearFieldCmb = New System.Windows.Forms.ComboBox()
		Me.TimeStyleCmb = New System.Windows.Forms.ComboBox()
		Me.TimeFieldCmb = New System.Windows.Forms.ComboBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.SimFileGrp = New System.Windows.Forms.GroupBox()
		Me.FilePgb = New System.Windows.Forms.ProgressBar()
		Me.SimFileBrowseCmd = New System.Windows.Forms.Button()
		Me.FileNameTxt = New System.Windows.Forms.TextBox()
		Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
		Me.tsPlaycmd = New System.Windows.Forms.ToolStripButton()
		Me.tsStopCmd = New System.Windows.Forms.ToolStripButton()
		Me.groupBox1 = New System.Windows.Forms.GroupBox()
		Me.LapPgb = New System.Windows.Forms.ProgressBar()
		Me.GearNumLbl = New System.Windows.Forms.Label()
		Me.mmTimer = New Multimedia.Timer(Me.components)
		Me.SimOptGrp.SuspendLayout
		Me.SimFileGrp.SuspendLayout
		Me.toolStrip1.SuspendLayout
		Me.groupBox1.SuspendLayout
		Me.SuspendLayout
		'
		'SimOptGrp
		'
		Me.SimOptGrp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.SimOptGrp.Controls.Add(Me.label4)
		Me.SimOptGrp.Controls.Add(Me.RepeatCntTxt)
		Me.SimOptGrp.Controls.Add(Me.label3)
		Me.SimOptGrp.Controls.Add(Me.label2)
		Me.SimOptGrp.Controls.Add(Me.GearFieldCmb)
		Me.SimOptGrp.Controls.Add(Me.TimeStyleCmb)
		Me.SimOptGrp.Controls.Add(Me.TimeFieldCmb)
		Me.SimOptGrp.Controls.Add(Me.label1)
		Me.SimOptGrp.Location = New System.Drawing.Point(12, 108)
		Me.SimOptGrp.Name = "SimOptGrp"
		Me.SimOptGrp.Size = New System.Drawing.Size(215, 133)
		Me.SimOptGrp.TabIndex = 4
		Me.SimOptGrp.TabStop = false
		Me.SimOptGrp.Text = "Simulate Options"
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(7, 102)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(65, 23)
		Me.label4.TabIndex = 5
		Me.label4.Text = "Repeat"
		'
		'RepeatCntTxt
		'
		Me.RepeatCntTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.RepeatCntTxt.Location = New System.Drawing.Point(71, 99)
		Me.RepeatCntTxt.Name = "RepeatCntTxt"
		Me.RepeatCntTxt.Size = New System.Drawing.Size(128, 20)
		Me.RepeatCntTxt.TabIndex = 4
		Me.RepeatCntTxt.Text = "1"
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(7, 74)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(65, 23)
		Me.label3.TabIndex = 3
		Me.label3.Text = "Gear Field"
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(7, 47)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(65, 23)
		Me.label2.TabIndex = 2
		Me.label2.Text = "Time Style"
		'
		'GearFieldCmb
		'
		Me.GearFieldCmb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.GearFieldCmb.FormattingEnabled = true
		Me.GearFieldCmb.Location = New System.Drawing.Point(71, 71)
		Me.GearFieldCmb.Name = "GearFieldCmb"
		Me.GearFieldCmb.Size = New System.Drawing.Size(128, 21)
		Me.GearFieldCmb.TabIndex = 1
		'
		'TimeStyleCmb
		'
		Me.TimeStyleCmb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.TimeStyleCmb.FormattingEnabled = true
		Me.TimeStyleCmb.Location = New System.Drawing.Point(71, 44)
		Me.TimeStyleCmb.Name = "TimeStyleCmb"
		Me.TimeStyleCmb.Size = New System.Drawing.Size(128, 21)
		Me.TimeStyleCmb.TabIndex = 1
		'
		'TimeFieldCmb
		'
		Me.TimeFieldCmb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.TimeFieldCmb.FormattingEnabled = true
		Me.TimeFieldCmb.Location = New System.Drawing.Point(71, 17)
		Me.TimeFieldCmb.Name = "TimeFieldCmb"
		Me.TimeFieldCmb.Size = New System.Drawing.Size(128, 21)
		Me.TimeFieldCmb.TabIndex = 1
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(7, 20)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(65, 23)
		Me.label1.TabIndex = 0
		Me.label1.Text = "Time Field"
		'
		'SimFileGrp
		'
		Me.SimFileGrp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.SimFileGrp.Controls.Add(Me.FilePgb)
		Me.SimFileGrp.Controls.Add(Me.SimFileBrowseCmd)
		Me.SimFileGrp.Controls.Add(Me.FileNameTxt)
		Me.SimFileGrp.Location = New System.Drawing.Point(12, 28)
		Me.SimFileGrp.Name = "SimFileGrp"
		Me.SimFileGrp.Size = New System.Drawing.Size(215, 74)
		Me.SimFileGrp.TabIndex = 6
		Me.SimFileGrp.TabStop = false
		Me.SimFileGrp.Text = "Simulator File"
		'
		'FilePgb
		'
		Me.FilePgb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.FilePgb.Location = New System.Drawing.Point(6, 53)
		Me.FilePgb.Name = "FilePgb"
		Me.FilePgb.Size = New System.Drawing.Size(203, 15)
		Me.FilePgb.TabIndex = 3
		'
		'SimFileBrowseCmd
		'
		Me.SimFileBrowseCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.SimFileBrowseCmd.Image = Global.DorriRo.My.Resources.Resources.Open
		Me.SimFileBrowseCmd.Location = New System.Drawing.Point(176, 19)
		Me.SimFileBrowseCmd.Name = "SimFileBrowseCmd"
		Me.SimFileBrowseCmd.Size = New System.Drawing.Size(33, 28)
		Me.SimFileBrowseCmd.TabIndex = 7
		AddHandler Me.SimFileBrowseCmd.Click, AddressOf Me.SimFileBrowseCmdClick
		'
		'FileNameTxt
		'
		Me.FileNameTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.FileNameTxt.Enabled = false
		Me.FileNameTxt.Location = New System.Drawing.Point(6, 20)
		Me.FileNameTxt.Name = "FileNameTxt"
		Me.FileNameTxt.Size = New System.Drawing.Size(164, 20)
		Me.FileNameTxt.TabIndex = 2
		'
		'toolStrip1
		'
		Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsPlaycmd, Me.tsStopCmd})
		Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
		Me.toolStrip1.Name = "toolStrip1"
		Me.toolStrip1.Size = New System.Drawing.Size(238, 25)
		Me.toolStrip1.TabIndex = 7
		Me.toolStrip1.Text = "toolStrip1"
		'
		'tsPlaycmd
		'
		Me.tsPlaycmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsPlaycmd.Image = Global.DorriRo.My.Resources.Resources.Play
		Me.tsPlaycmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsPlaycmd.Name = "tsPlaycmd"
		Me.tsPlaycmd.Size = New System.Drawing.Size(23, 22)
		Me.tsPlaycmd.Text = "Run Simulation"
		AddHandler Me.tsPlaycmd.Click, AddressOf Me.TsPlaycmdClick
		'
		'tsStopCmd
		'
		Me.tsStopCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsStopCmd.Image = Global.DorriRo.My.Resources.Resources._Stop
		Me.tsStopCmd.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsStopCmd.Name = "tsStopCmd"
		Me.tsStopCmd.Size = New System.Drawing.Size(23, 22)
		Me.tsStopCmd.Text = "Stop Simulation"
		AddHandler Me.tsStopCmd.Click, AddressOf Me.TsStopCmdClick
		'
		'groupBox1
		'
		Me.groupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.groupBox1.Controls.Add(Me.LapPgb)
		Me.groupBox1.Controls.Add(Me.GearNumLbl)
		Me.groupBox1.Location = New System.Drawing.Point(12, 247)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(215, 85)
		Me.groupBox1.TabIndex = 8
		Me.groupBox1.TabStop = false
		Me.groupBox1.Text = "Status"
		'
		'LapPgb
		'
		Me.LapPgb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.LapPgb.Location = New System.Drawing.Point(7, 56)
		Me.LapPgb.Name = "LapPgb"
		Me.LapPgb.Size = New System.Drawing.Size(193, 15)
		Me.LapPgb.Style = System.Windows.Forms.ProgressBarStyle.Continuous
		Me.LapPgb.TabIndex = 1
		'
		'GearNumLbl
		'
		Me.GearNumLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.GearNumLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.GearNumLbl.Location = New System.Drawing.Point(7, 20)
		Me.GearNumLbl.Name = "GearNumLbl"
		Me.GearNumLbl.Size = New System.Drawing.Size(193, 23)
		Me.GearNumLbl.TabIndex = 0
		Me.GearNumLbl.Text = "Gear: 1"
		'
		'mmTimer
		'
		Me.mmTimer.Mode = Multimedia.TimerMode.Periodic
		Me.mmTimer.Period = 50
		Me.mmTimer.Resolution = 1
		Me.mmTimer.SynchronizingObject = Me
		AddHandler Me.mmTimer.Tick, AddressOf Me.MmTimerTick
		'
		'ShiftSim
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(238, 474)
		Me.Controls.Add(Me.groupBox1)
		Me.Controls.Add(Me.toolStrip1)
		Me.Controls.Add(Me.SimFileGrp)
		Me.Controls.Add(Me.SimOptGrp)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Name = "ShiftSim"
		Me.Text = "ShiftSim"
		AddHandler Me.FormClosing, AddressOf Me.ShiftSimFormClosing
		Me.SimOptGrp.ResumeLayout(false)
		Me.SimOptGrp.PerformLayout
		Me.SimFileGrp.ResumeLayout(false)
		Me.SimFileGrp.PerformLayout
		Me.toolStrip1.ResumeLayout(false)
		Me.toolStrip1.PerformLayout
		Me.groupBox1.ResumeLayout(false)
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
	Private groupBox1 As System.Windows.Forms.GroupBox
	Private tsStopCmd As System.Windows.Forms.ToolStripButton
	Private tsPlaycmd As System.Windows.Forms.ToolStripButton
	Private toolStrip1 As System.Windows.Forms.ToolStrip
	Private FileNameTxt As System.Windows.Forms.TextBox
	Private SimFileBrowseCmd As System.Windows.Forms.Button
	Private FilePgb As System.Windows.Forms.ProgressBar
	Private SimFileGrp As System.Windows.Forms.GroupBox
	Private label1 As System.Windows.Forms.Label
	Private TimeFieldCmb As System.Windows.Forms.ComboBox
	Private TimeStyleCmb As System.Windows.Forms.ComboBox
	Private GearFieldCmb As System.Windows.Forms.ComboBox
	Private label2 As System.Windows.Forms.Label
	Private label3 As System.Windows.Forms.Label
	Private RepeatCntTxt As System.Windows.Forms.TextBox
	Private label4 As System.Windows.Forms.Label
	Private SimOptGrp As System.Windows.Forms.GroupBox
	Private GearNumLbl As System.Windows.Forms.Label
	Private LapPgb As System.Windows.Forms.ProgressBar
End Class
