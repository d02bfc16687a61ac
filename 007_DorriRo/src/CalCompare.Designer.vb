Partial Class CalCompare
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalCompare))
        Me.MenuStr = New System.Windows.Forms.MenuStrip()
        Me.toolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveCalibration1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveCalibration2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveMergeAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.applyAndExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStr = New System.Windows.Forms.ToolStrip()
        Me.Save1Cmd = New System.Windows.Forms.ToolStripButton()
        Me.Save2Cmd = New System.Windows.Forms.ToolStripButton()
        Me.SaveMerge = New System.Windows.Forms.ToolStripButton()
        Me.ApplyMergeCmd = New System.Windows.Forms.ToolStripButton()
        Me.StatStr = New System.Windows.Forms.StatusStrip()
        Me.ChangeFoundLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Cal1Lbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Cal2Lbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MergeLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.DiffTab = New System.Windows.Forms.TabPage()
        Me.DiffMainSplit = New System.Windows.Forms.SplitContainer()
        Me.DiffTree = New System.Windows.Forms.TreeView()
        Me.CtxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.deselectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.selectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.deselectOthersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiffCtrlSplit = New System.Windows.Forms.SplitContainer()
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuStr.SuspendLayout()
        Me.ToolStr.SuspendLayout()
        Me.StatStr.SuspendLayout()
        Me.Tabs.SuspendLayout()
        Me.DiffTab.SuspendLayout()
        CType(Me.DiffMainSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DiffMainSplit.Panel1.SuspendLayout()
        Me.DiffMainSplit.Panel2.SuspendLayout()
        Me.DiffMainSplit.SuspendLayout()
        Me.CtxMenu.SuspendLayout()
        CType(Me.DiffCtrlSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DiffCtrlSplit.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStr
        '
        Me.MenuStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripMenuItem1})
        Me.MenuStr.Location = New System.Drawing.Point(0, 0)
        Me.MenuStr.Name = "MenuStr"
        Me.MenuStr.Size = New System.Drawing.Size(801, 24)
        Me.MenuStr.TabIndex = 0
        Me.MenuStr.Text = "menuStrip1"
        '
        'toolStripMenuItem1
        '
        Me.toolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.saveCalibration1ToolStripMenuItem, Me.saveCalibration2ToolStripMenuItem, Me.saveMergeAsToolStripMenuItem, Me.toolStripSeparator3, Me.applyAndExitToolStripMenuItem, Me.exitToolStripMenuItem, Me.toolStripSeparator2})
        Me.toolStripMenuItem1.Name = "toolStripMenuItem1"
        Me.toolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.toolStripMenuItem1.Text = "File"
        '
        'saveCalibration1ToolStripMenuItem
        '
        Me.saveCalibration1ToolStripMenuItem.Enabled = False
        Me.saveCalibration1ToolStripMenuItem.Name = "saveCalibration1ToolStripMenuItem"
        Me.saveCalibration1ToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.saveCalibration1ToolStripMenuItem.Text = "Save Calibration 1"
        AddHandler Me.saveCalibration1ToolStripMenuItem.Click, AddressOf Me.ToolStripButton1Click
        '
        'saveCalibration2ToolStripMenuItem
        '
        Me.saveCalibration2ToolStripMenuItem.Enabled = False
        Me.saveCalibration2ToolStripMenuItem.Name = "saveCalibration2ToolStripMenuItem"
        Me.saveCalibration2ToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.saveCalibration2ToolStripMenuItem.Text = "Save Calibration 2"
        AddHandler Me.saveCalibration2ToolStripMenuItem.Click, AddressOf Me.ToolStripButton2Click
        '
        'saveMergeAsToolStripMenuItem
        '
        Me.saveMergeAsToolStripMenuItem.Enabled = False
        Me.saveMergeAsToolStripMenuItem.Name = "saveMergeAsToolStripMenuItem"
        Me.saveMergeAsToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.saveMergeAsToolStripMenuItem.Text = "Save Merge As"
        AddHandler Me.saveMergeAsToolStripMenuItem.Click, AddressOf Me.SaveMergeClick
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(165, 6)
        '
        'applyAndExitToolStripMenuItem
        '
        Me.applyAndExitToolStripMenuItem.Name = "applyAndExitToolStripMenuItem"
        Me.applyAndExitToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.applyAndExitToolStripMenuItem.Text = "Apply and Exit"
        AddHandler Me.applyAndExitToolStripMenuItem.Click, AddressOf Me.ApplyMergeCmdClick
        '
        'exitToolStripMenuItem
        '
        Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
        Me.exitToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.exitToolStripMenuItem.Text = "Exit"
        AddHandler Me.exitToolStripMenuItem.Click, AddressOf Me.ExitToolStripMenuItemClick
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(165, 6)
        '
        'ToolStr
        '
        Me.ToolStr.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Save1Cmd, Me.Save2Cmd, Me.SaveMerge, Me.ApplyMergeCmd})
        Me.ToolStr.Location = New System.Drawing.Point(0, 24)
        Me.ToolStr.Name = "ToolStr"
        Me.ToolStr.Size = New System.Drawing.Size(801, 39)
        Me.ToolStr.TabIndex = 1
        Me.ToolStr.Text = "toolStrip1"
        '
        'Save1Cmd
        '
        Me.Save1Cmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Save1Cmd.Enabled = False
        Me.Save1Cmd.Image = Global.DorriRo.My.Resources.Resources.saveLeft
        Me.Save1Cmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Save1Cmd.Name = "Save1Cmd"
        Me.Save1Cmd.Size = New System.Drawing.Size(36, 36)
        Me.Save1Cmd.Text = "Save 1 As"
        AddHandler Me.Save1Cmd.Click, AddressOf Me.ToolStripButton1Click
        '
        'Save2Cmd
        '
        Me.Save2Cmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Save2Cmd.Enabled = False
        Me.Save2Cmd.Image = Global.DorriRo.My.Resources.Resources.saveRight
        Me.Save2Cmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Save2Cmd.Name = "Save2Cmd"
        Me.Save2Cmd.Size = New System.Drawing.Size(36, 36)
        Me.Save2Cmd.Text = "Save 2 as"
        AddHandler Me.Save2Cmd.Click, AddressOf Me.ToolStripButton2Click
        '
        'SaveMerge
        '
        Me.SaveMerge.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveMerge.Enabled = False
        Me.SaveMerge.Image = Global.DorriRo.My.Resources.Resources.Merge
        Me.SaveMerge.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveMerge.Name = "SaveMerge"
        Me.SaveMerge.Size = New System.Drawing.Size(36, 36)
        Me.SaveMerge.Text = "Save Merge"
        AddHandler Me.SaveMerge.Click, AddressOf Me.SaveMergeClick
        '
        'ApplyMergeCmd
        '
        Me.ApplyMergeCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ApplyMergeCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.ApplyMergeCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ApplyMergeCmd.Name = "ApplyMergeCmd"
        Me.ApplyMergeCmd.Size = New System.Drawing.Size(36, 36)
        Me.ApplyMergeCmd.Text = "Apply and Exit"
        AddHandler Me.ApplyMergeCmd.Click, AddressOf Me.ApplyMergeCmdClick
        '
        'StatStr
        '
        Me.StatStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeFoundLbl, Me.Cal1Lbl, Me.Cal2Lbl, Me.MergeLbl})
        Me.StatStr.Location = New System.Drawing.Point(0, 556)
        Me.StatStr.Name = "StatStr"
        Me.StatStr.Size = New System.Drawing.Size(801, 22)
        Me.StatStr.TabIndex = 2
        Me.StatStr.Text = "statusStrip1"
        '
        'ChangeFoundLbl
        '
        Me.ChangeFoundLbl.Name = "ChangeFoundLbl"
        Me.ChangeFoundLbl.Size = New System.Drawing.Size(88, 17)
        Me.ChangeFoundLbl.Text = "Changes found"
        '
        'Cal1Lbl
        '
        Me.Cal1Lbl.Name = "Cal1Lbl"
        Me.Cal1Lbl.Size = New System.Drawing.Size(17, 17)
        Me.Cal1Lbl.Text = "__"
        '
        'Cal2Lbl
        '
        Me.Cal2Lbl.Name = "Cal2Lbl"
        Me.Cal2Lbl.Size = New System.Drawing.Size(17, 17)
        Me.Cal2Lbl.Text = "__"
        '
        'MergeLbl
        '
        Me.MergeLbl.Name = "MergeLbl"
        Me.MergeLbl.Size = New System.Drawing.Size(17, 17)
        Me.MergeLbl.Text = "__"
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.DiffTab)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(0, 63)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(801, 493)
        Me.Tabs.TabIndex = 3
        '
        'DiffTab
        '
        Me.DiffTab.Controls.Add(Me.DiffMainSplit)
        Me.DiffTab.Location = New System.Drawing.Point(4, 22)
        Me.DiffTab.Name = "DiffTab"
        Me.DiffTab.Size = New System.Drawing.Size(793, 467)
        Me.DiffTab.TabIndex = 2
        Me.DiffTab.Text = "Differences"
        Me.DiffTab.UseVisualStyleBackColor = True
        '
        'DiffMainSplit
        '
        Me.DiffMainSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiffMainSplit.Location = New System.Drawing.Point(0, 0)
        Me.DiffMainSplit.Name = "DiffMainSplit"
        Me.DiffMainSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'DiffMainSplit.Panel1
        '
        Me.DiffMainSplit.Panel1.Controls.Add(Me.DiffTree)
        '
        'DiffMainSplit.Panel2
        '
        Me.DiffMainSplit.Panel2.Controls.Add(Me.DiffCtrlSplit)
        Me.DiffMainSplit.Size = New System.Drawing.Size(793, 467)
        Me.DiffMainSplit.SplitterDistance = 256
        Me.DiffMainSplit.TabIndex = 0
        '
        'DiffTree
        '
        Me.DiffTree.CheckBoxes = True
        Me.DiffTree.ContextMenuStrip = Me.CtxMenu
        Me.DiffTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiffTree.Location = New System.Drawing.Point(0, 0)
        Me.DiffTree.Name = "DiffTree"
        Me.DiffTree.Size = New System.Drawing.Size(793, 256)
        Me.DiffTree.TabIndex = 0
        AddHandler Me.DiffTree.AfterCheck, AddressOf Me.DiffTreeAfterCheck
        AddHandler Me.DiffTree.AfterSelect, AddressOf Me.DiffTreeAfterSelect
        AddHandler Me.DiffTree.NodeMouseClick, AddressOf Me.DiffTreeMouseClick
        '
        'CtxMenu
        '
        Me.CtxMenu.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.CtxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.deselectAllToolStripMenuItem, Me.selectAllToolStripMenuItem, Me.deselectOthersToolStripMenuItem})
        Me.CtxMenu.Name = "CtxMenu"
        Me.CtxMenu.Size = New System.Drawing.Size(163, 94)
        '
        'deselectAllToolStripMenuItem
        '
        Me.deselectAllToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.SelectNone
        Me.deselectAllToolStripMenuItem.Name = "deselectAllToolStripMenuItem"
        Me.deselectAllToolStripMenuItem.Size = New System.Drawing.Size(162, 30)
        Me.deselectAllToolStripMenuItem.Text = "Deselect all"
        AddHandler Me.deselectAllToolStripMenuItem.Click, AddressOf Me.DeselectAllToolStripMenuItemClick
        '
        'selectAllToolStripMenuItem
        '
        Me.selectAllToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.SelectAll
        Me.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem"
        Me.selectAllToolStripMenuItem.Size = New System.Drawing.Size(162, 30)
        Me.selectAllToolStripMenuItem.Text = "Select all"
        AddHandler Me.selectAllToolStripMenuItem.Click, AddressOf Me.SelectAllToolStripMenuItemClick
        '
        'deselectOthersToolStripMenuItem
        '
        Me.deselectOthersToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.SelectOne
        Me.deselectOthersToolStripMenuItem.Name = "deselectOthersToolStripMenuItem"
        Me.deselectOthersToolStripMenuItem.Size = New System.Drawing.Size(162, 30)
        Me.deselectOthersToolStripMenuItem.Text = "Deselect others"
        AddHandler Me.deselectOthersToolStripMenuItem.Click, AddressOf Me.DeselectOthersToolStripMenuItemClick
        '
        'DiffCtrlSplit
        '
        Me.DiffCtrlSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiffCtrlSplit.Location = New System.Drawing.Point(0, 0)
        Me.DiffCtrlSplit.Name = "DiffCtrlSplit"
        Me.DiffCtrlSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.DiffCtrlSplit.Size = New System.Drawing.Size(793, 207)
        Me.DiffCtrlSplit.SplitterDistance = 96
        Me.DiffCtrlSplit.TabIndex = 0
        '
        'ImgList
        '
        Me.ImgList.ImageStream = CType(resources.GetObject("ImgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgList.Images.SetKeyName(0, "EMPTY")
        Me.ImgList.Images.SetKeyName(1, "CANRx")
        Me.ImgList.Images.SetKeyName(2, "CANTx")
        Me.ImgList.Images.SetKeyName(3, "CAL")
        Me.ImgList.Images.SetKeyName(4, "LOGO")
        Me.ImgList.Images.SetKeyName(5, "LOG")
        Me.ImgList.Images.SetKeyName(6, "INPUT")
        '
        'CalCompare
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(801, 578)
        Me.Controls.Add(Me.Tabs)
        Me.Controls.Add(Me.StatStr)
        Me.Controls.Add(Me.ToolStr)
        Me.Controls.Add(Me.MenuStr)
        Me.Icon = Global.DorriRo.My.Resources.Resources.TabIcon
        Me.MainMenuStrip = Me.MenuStr
        Me.MinimizeBox = False
        Me.Name = "CalCompare"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calibration Compare"
        AddHandler Me.FormClosing, AddressOf Me.CalCompareFormClosing
        AddHandler Me.Shown, AddressOf Me.CalCompareShown
        AddHandler Me.ResizeEnd, AddressOf Me.CalCompareResizeEnd
        Me.MenuStr.ResumeLayout(False)
        Me.MenuStr.PerformLayout()
        Me.ToolStr.ResumeLayout(False)
        Me.ToolStr.PerformLayout()
        Me.StatStr.ResumeLayout(False)
        Me.StatStr.PerformLayout()
        Me.Tabs.ResumeLayout(False)
        Me.DiffTab.ResumeLayout(False)
        Me.DiffMainSplit.Panel1.ResumeLayout(False)
        Me.DiffMainSplit.Panel2.ResumeLayout(False)
        CType(Me.DiffMainSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DiffMainSplit.ResumeLayout(False)
        Me.CtxMenu.ResumeLayout(False)
        CType(Me.DiffCtrlSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DiffCtrlSplit.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub

    Private applyAndExitToolStripMenuItem As ToolStripMenuItem

    Private SaveMerge As ToolStripButton
    Private Save1Cmd As ToolStripButton
    Private Save2Cmd As ToolStripButton
    Private ApplyMergeCmd As ToolStripButton
    Private toolStripSeparator3 As ToolStripSeparator
    Private MergeLbl As ToolStripStatusLabel
    Private Cal1Lbl As ToolStripStatusLabel
    Private Cal2Lbl As ToolStripStatusLabel
    Private ChangeFoundLbl As ToolStripStatusLabel
    Private deselectOthersToolStripMenuItem As ToolStripMenuItem
    Private selectAllToolStripMenuItem As ToolStripMenuItem
    Private deselectAllToolStripMenuItem As ToolStripMenuItem
    Private CtxMenu As ContextMenuStrip
    Private toolStripSeparator2 As ToolStripSeparator
    Private saveCalibration2ToolStripMenuItem As ToolStripMenuItem
    Private saveCalibration1ToolStripMenuItem As ToolStripMenuItem
    Private DiffTree As TreeView
    Private DiffCtrlSplit As SplitContainer
    Private DiffMainSplit As SplitContainer
    Private DiffTab As TabPage
    Private ImgList As ImageList
    Private exitToolStripMenuItem As ToolStripMenuItem
    Private saveMergeAsToolStripMenuItem As ToolStripMenuItem
    Private Tabs As TabControl
    Private StatStr As StatusStrip
    Private ToolStr As ToolStrip
    Private toolStripMenuItem1 As ToolStripMenuItem
    Private MenuStr As MenuStrip
End Class
