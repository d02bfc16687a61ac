<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class APSProdTest
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolsBar = New System.Windows.Forms.ToolStrip()
        Me.OptionsCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RunCmd = New System.Windows.Forms.ToolStripButton()
        Me.StopCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsOpenLogCmd = New System.Windows.Forms.ToolStripButton()
        Me.StatStr = New System.Windows.Forms.StatusStrip()
        Me.TsStat = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSPBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.AvgCurrentLbl = New System.Windows.Forms.Label()
        Me.SWVerLbl = New System.Windows.Forms.Label()
        Me.CurrentLbl = New System.Windows.Forms.Label()
        Me.TempLbl = New System.Windows.Forms.Label()
        Me.OnTimeLbl = New System.Windows.Forms.Label()
        Me.VoltLbl = New System.Windows.Forms.Label()
        Me.SerialNumLbl = New System.Windows.Forms.Label()
        Me.PresLbl = New System.Windows.Forms.Label()
        Me.TestGrp = New System.Windows.Forms.GroupBox()
        Me.Test10Chk = New System.Windows.Forms.CheckBox()
        Me.Test09Chk = New System.Windows.Forms.CheckBox()
        Me.Test08Chk = New System.Windows.Forms.CheckBox()
        Me.Test07Chk = New System.Windows.Forms.CheckBox()
        Me.Test06Chk = New System.Windows.Forms.CheckBox()
        Me.Test05Chk = New System.Windows.Forms.CheckBox()
        Me.Test04Chk = New System.Windows.Forms.CheckBox()
        Me.Test03Chk = New System.Windows.Forms.CheckBox()
        Me.Test02Chk = New System.Windows.Forms.CheckBox()
        Me.Test01Chk = New System.Windows.Forms.CheckBox()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.StatLst = New System.Windows.Forms.ListBox()
        Me.ShowStatusLbl = New System.Windows.Forms.Label()
        Me.mmTimer = New Multimedia.Timer(Me.components)
        Me.ToolsBar.SuspendLayout()
        Me.StatStr.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.TestGrp.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolsBar
        '
        Me.ToolsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsCmd, Me.toolStripSeparator1, Me.RunCmd, Me.StopCmd, Me.toolStripSeparator2, Me.tsOpenLogCmd})
        Me.ToolsBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolsBar.Name = "ToolsBar"
        Me.ToolsBar.Size = New System.Drawing.Size(559, 25)
        Me.ToolsBar.TabIndex = 0
        Me.ToolsBar.Text = "toolStrip1"
        '
        'OptionsCmd
        '
        Me.OptionsCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OptionsCmd.Image = Global.DorriRo.My.Resources.Resources.Opts
        Me.OptionsCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OptionsCmd.Name = "OptionsCmd"
        Me.OptionsCmd.Size = New System.Drawing.Size(23, 22)
        Me.OptionsCmd.Text = "Setup Options"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'RunCmd
        '
        Me.RunCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RunCmd.Image = Global.DorriRo.My.Resources.Resources.Send
        Me.RunCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunCmd.Name = "RunCmd"
        Me.RunCmd.Size = New System.Drawing.Size(23, 22)
        Me.RunCmd.Text = "Run Tests"
        '
        'StopCmd
        '
        Me.StopCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StopCmd.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.StopCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StopCmd.Name = "StopCmd"
        Me.StopCmd.Size = New System.Drawing.Size(23, 22)
        Me.StopCmd.Text = "Stop Tests"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsOpenLogCmd
        '
        Me.tsOpenLogCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsOpenLogCmd.Image = Global.DorriRo.My.Resources.Resources._Goto
        Me.tsOpenLogCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsOpenLogCmd.Name = "tsOpenLogCmd"
        Me.tsOpenLogCmd.Size = New System.Drawing.Size(23, 22)
        Me.tsOpenLogCmd.Text = "Goto logging folder"
        '
        'StatStr
        '
        Me.StatStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsStat, Me.TSPBar})
        Me.StatStr.Location = New System.Drawing.Point(0, 561)
        Me.StatStr.Name = "StatStr"
        Me.StatStr.Size = New System.Drawing.Size(559, 22)
        Me.StatStr.SizingGrip = False
        Me.StatStr.TabIndex = 1
        Me.StatStr.Text = "statusStrip1"
        '
        'TsStat
        '
        Me.TsStat.Name = "TsStat"
        Me.TsStat.Size = New System.Drawing.Size(0, 17)
        '
        'TSPBar
        '
        Me.TSPBar.Name = "TSPBar"
        Me.TSPBar.Size = New System.Drawing.Size(100, 16)
        Me.TSPBar.Visible = False
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.AvgCurrentLbl)
        Me.groupBox1.Controls.Add(Me.SWVerLbl)
        Me.groupBox1.Controls.Add(Me.CurrentLbl)
        Me.groupBox1.Controls.Add(Me.TempLbl)
        Me.groupBox1.Controls.Add(Me.OnTimeLbl)
        Me.groupBox1.Controls.Add(Me.VoltLbl)
        Me.groupBox1.Controls.Add(Me.SerialNumLbl)
        Me.groupBox1.Controls.Add(Me.PresLbl)
        Me.groupBox1.Location = New System.Drawing.Point(13, 29)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(534, 126)
        Me.groupBox1.TabIndex = 2
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Live readings"
        '
        'AvgCurrentLbl
        '
        Me.AvgCurrentLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AvgCurrentLbl.Location = New System.Drawing.Point(247, 89)
        Me.AvgCurrentLbl.Name = "AvgCurrentLbl"
        Me.AvgCurrentLbl.Size = New System.Drawing.Size(280, 23)
        Me.AvgCurrentLbl.TabIndex = 1
        Me.AvgCurrentLbl.Text = "Avg Current: "
        '
        'SWVerLbl
        '
        Me.SWVerLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SWVerLbl.Location = New System.Drawing.Point(247, 66)
        Me.SWVerLbl.Name = "SWVerLbl"
        Me.SWVerLbl.Size = New System.Drawing.Size(280, 23)
        Me.SWVerLbl.TabIndex = 0
        Me.SWVerLbl.Text = "SW Ver: "
        '
        'CurrentLbl
        '
        Me.CurrentLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentLbl.Location = New System.Drawing.Point(7, 89)
        Me.CurrentLbl.Name = "CurrentLbl"
        Me.CurrentLbl.Size = New System.Drawing.Size(235, 23)
        Me.CurrentLbl.TabIndex = 0
        Me.CurrentLbl.Text = "Current: "
        '
        'TempLbl
        '
        Me.TempLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempLbl.Location = New System.Drawing.Point(6, 66)
        Me.TempLbl.Name = "TempLbl"
        Me.TempLbl.Size = New System.Drawing.Size(235, 23)
        Me.TempLbl.TabIndex = 0
        Me.TempLbl.Text = "Temp: "
        '
        'OnTimeLbl
        '
        Me.OnTimeLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OnTimeLbl.Location = New System.Drawing.Point(248, 43)
        Me.OnTimeLbl.Name = "OnTimeLbl"
        Me.OnTimeLbl.Size = New System.Drawing.Size(280, 23)
        Me.OnTimeLbl.TabIndex = 0
        Me.OnTimeLbl.Text = "On-Time:"
        '
        'VoltLbl
        '
        Me.VoltLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VoltLbl.Location = New System.Drawing.Point(7, 43)
        Me.VoltLbl.Name = "VoltLbl"
        Me.VoltLbl.Size = New System.Drawing.Size(235, 23)
        Me.VoltLbl.TabIndex = 0
        Me.VoltLbl.Text = "Voltage:"
        '
        'SerialNumLbl
        '
        Me.SerialNumLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialNumLbl.Location = New System.Drawing.Point(248, 20)
        Me.SerialNumLbl.Name = "SerialNumLbl"
        Me.SerialNumLbl.Size = New System.Drawing.Size(280, 23)
        Me.SerialNumLbl.TabIndex = 0
        Me.SerialNumLbl.Text = "S/N: "
        '
        'PresLbl
        '
        Me.PresLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PresLbl.Location = New System.Drawing.Point(7, 20)
        Me.PresLbl.Name = "PresLbl"
        Me.PresLbl.Size = New System.Drawing.Size(235, 23)
        Me.PresLbl.TabIndex = 0
        Me.PresLbl.Text = "Pressure: "
        '
        'TestGrp
        '
        Me.TestGrp.Controls.Add(Me.Test10Chk)
        Me.TestGrp.Controls.Add(Me.Test09Chk)
        Me.TestGrp.Controls.Add(Me.Test08Chk)
        Me.TestGrp.Controls.Add(Me.Test07Chk)
        Me.TestGrp.Controls.Add(Me.Test06Chk)
        Me.TestGrp.Controls.Add(Me.Test05Chk)
        Me.TestGrp.Controls.Add(Me.Test04Chk)
        Me.TestGrp.Controls.Add(Me.Test03Chk)
        Me.TestGrp.Controls.Add(Me.Test02Chk)
        Me.TestGrp.Controls.Add(Me.Test01Chk)
        Me.TestGrp.Location = New System.Drawing.Point(13, 161)
        Me.TestGrp.Name = "TestGrp"
        Me.TestGrp.Size = New System.Drawing.Size(534, 172)
        Me.TestGrp.TabIndex = 3
        Me.TestGrp.TabStop = False
        Me.TestGrp.Text = "Tests"
        '
        'Test10Chk
        '
        Me.Test10Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test10Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test10Chk.Location = New System.Drawing.Point(247, 139)
        Me.Test10Chk.Name = "Test10Chk"
        Me.Test10Chk.Size = New System.Drawing.Size(181, 24)
        Me.Test10Chk.TabIndex = 7
        Me.Test10Chk.Text = "Duty Cycle"
        Me.Test10Chk.UseVisualStyleBackColor = True
        '
        'Test09Chk
        '
        Me.Test09Chk.Checked = True
        Me.Test09Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test09Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test09Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test09Chk.Location = New System.Drawing.Point(247, 109)
        Me.Test09Chk.Name = "Test09Chk"
        Me.Test09Chk.Size = New System.Drawing.Size(181, 24)
        Me.Test09Chk.TabIndex = 6
        Me.Test09Chk.Text = "Algorithm test"
        Me.Test09Chk.UseVisualStyleBackColor = True
        '
        'Test08Chk
        '
        Me.Test08Chk.Checked = True
        Me.Test08Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test08Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test08Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test08Chk.Location = New System.Drawing.Point(247, 79)
        Me.Test08Chk.Name = "Test08Chk"
        Me.Test08Chk.Size = New System.Drawing.Size(181, 24)
        Me.Test08Chk.TabIndex = 5
        Me.Test08Chk.Text = "Max pressure check"
        Me.Test08Chk.UseVisualStyleBackColor = True
        '
        'Test07Chk
        '
        Me.Test07Chk.Checked = True
        Me.Test07Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test07Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test07Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test07Chk.Location = New System.Drawing.Point(247, 49)
        Me.Test07Chk.Name = "Test07Chk"
        Me.Test07Chk.Size = New System.Drawing.Size(181, 24)
        Me.Test07Chk.TabIndex = 4
        Me.Test07Chk.Text = "CAN fail test"
        Me.Test07Chk.UseVisualStyleBackColor = True
        '
        'Test06Chk
        '
        Me.Test06Chk.Checked = True
        Me.Test06Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test06Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test06Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test06Chk.Location = New System.Drawing.Point(248, 19)
        Me.Test06Chk.Name = "Test06Chk"
        Me.Test06Chk.Size = New System.Drawing.Size(179, 24)
        Me.Test06Chk.TabIndex = 3
        Me.Test06Chk.Text = "Leak test"
        Me.Test06Chk.UseVisualStyleBackColor = True
        '
        'Test05Chk
        '
        Me.Test05Chk.Checked = True
        Me.Test05Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test05Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test05Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test05Chk.Location = New System.Drawing.Point(6, 139)
        Me.Test05Chk.Name = "Test05Chk"
        Me.Test05Chk.Size = New System.Drawing.Size(177, 24)
        Me.Test05Chk.TabIndex = 2
        Me.Test05Chk.Text = "Off load current check"
        Me.Test05Chk.UseVisualStyleBackColor = True
        '
        'Test04Chk
        '
        Me.Test04Chk.Checked = True
        Me.Test04Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test04Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test04Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test04Chk.Location = New System.Drawing.Point(6, 109)
        Me.Test04Chk.Name = "Test04Chk"
        Me.Test04Chk.Size = New System.Drawing.Size(177, 24)
        Me.Test04Chk.TabIndex = 1
        Me.Test04Chk.Text = "RampTest"
        Me.Test04Chk.UseVisualStyleBackColor = True
        '
        'Test03Chk
        '
        Me.Test03Chk.Checked = True
        Me.Test03Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test03Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test03Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test03Chk.Location = New System.Drawing.Point(6, 79)
        Me.Test03Chk.Name = "Test03Chk"
        Me.Test03Chk.Size = New System.Drawing.Size(177, 24)
        Me.Test03Chk.TabIndex = 1
        Me.Test03Chk.Text = "Ramp test"
        Me.Test03Chk.UseVisualStyleBackColor = True
        '
        'Test02Chk
        '
        Me.Test02Chk.Checked = True
        Me.Test02Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test02Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test02Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test02Chk.Location = New System.Drawing.Point(6, 49)
        Me.Test02Chk.Name = "Test02Chk"
        Me.Test02Chk.Size = New System.Drawing.Size(177, 24)
        Me.Test02Chk.TabIndex = 1
        Me.Test02Chk.Text = "Ramp test"
        Me.Test02Chk.UseVisualStyleBackColor = True
        '
        'Test01Chk
        '
        Me.Test01Chk.Checked = True
        Me.Test01Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test01Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test01Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test01Chk.Location = New System.Drawing.Point(7, 19)
        Me.Test01Chk.Name = "Test01Chk"
        Me.Test01Chk.Size = New System.Drawing.Size(175, 24)
        Me.Test01Chk.TabIndex = 1
        Me.Test01Chk.Text = "Ramp test"
        Me.Test01Chk.UseVisualStyleBackColor = True
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.StatLst)
        Me.groupBox3.Controls.Add(Me.ShowStatusLbl)
        Me.groupBox3.Location = New System.Drawing.Point(13, 331)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(534, 215)
        Me.groupBox3.TabIndex = 4
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "Status"
        '
        'StatLst
        '
        Me.StatLst.FormattingEnabled = True
        Me.StatLst.Location = New System.Drawing.Point(7, 57)
        Me.StatLst.Name = "StatLst"
        Me.StatLst.ScrollAlwaysVisible = True
        Me.StatLst.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.StatLst.Size = New System.Drawing.Size(520, 147)
        Me.StatLst.TabIndex = 1
        '
        'ShowStatusLbl
        '
        Me.ShowStatusLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowStatusLbl.Location = New System.Drawing.Point(7, 20)
        Me.ShowStatusLbl.Name = "ShowStatusLbl"
        Me.ShowStatusLbl.Size = New System.Drawing.Size(520, 33)
        Me.ShowStatusLbl.TabIndex = 0
        Me.ShowStatusLbl.Text = "Waiting"
        Me.ShowStatusLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mmTimer
        '
        Me.mmTimer.Mode = Multimedia.TimerMode.Periodic
        Me.mmTimer.Period = 50
        Me.mmTimer.Resolution = 1
        Me.mmTimer.SynchronizingObject = Me
        '
        'APSProdTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(559, 583)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.TestGrp)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.StatStr)
        Me.Controls.Add(Me.ToolsBar)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "APSProdTest"
        Me.Text = "APS Production Test"
        Me.ToolsBar.ResumeLayout(False)
        Me.ToolsBar.PerformLayout()
        Me.StatStr.ResumeLayout(False)
        Me.StatStr.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.TestGrp.ResumeLayout(False)
        Me.groupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tsOpenLogCmd As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private AvgCurrentLbl As System.Windows.Forms.Label
    Private TSPBar As System.Windows.Forms.ToolStripProgressBar
    Private TsStat As System.Windows.Forms.ToolStripStatusLabel
    Private Test09Chk As System.Windows.Forms.CheckBox
    Private Test08Chk As System.Windows.Forms.CheckBox
    Private Test07Chk As System.Windows.Forms.CheckBox
    Private Test06Chk As System.Windows.Forms.CheckBox
    Private Test05Chk As System.Windows.Forms.CheckBox
    Private Test04Chk As System.Windows.Forms.CheckBox
    Private Test03Chk As System.Windows.Forms.CheckBox
    Private Test02Chk As System.Windows.Forms.CheckBox
    Private Test01Chk As System.Windows.Forms.CheckBox
    Private StatLst As System.Windows.Forms.ListBox
    Private TestGrp As System.Windows.Forms.GroupBox
    Private Test10Chk As System.Windows.Forms.CheckBox
    Private CurrentLbl As System.Windows.Forms.Label
    Private ShowStatusLbl As System.Windows.Forms.Label
    Private SWVerLbl As System.Windows.Forms.Label
    Private WithEvents mmTimer As Multimedia.Timer
    Private groupBox3 As System.Windows.Forms.GroupBox
    Private PresLbl As System.Windows.Forms.Label
    Private SerialNumLbl As System.Windows.Forms.Label
    Private VoltLbl As System.Windows.Forms.Label
    Private OnTimeLbl As System.Windows.Forms.Label
    Private TempLbl As System.Windows.Forms.Label
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents StopCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents RunCmd As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private StatStr As System.Windows.Forms.StatusStrip
    Private WithEvents OptionsCmd As System.Windows.Forms.ToolStripButton
    Private ToolsBar As System.Windows.Forms.ToolStrip
End Class
