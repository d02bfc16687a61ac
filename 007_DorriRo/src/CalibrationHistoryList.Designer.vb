<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrationHistoryList
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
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

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.folvModuleList = New BrightIdeasSoftware.FastObjectListView()
		Me.CtxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.ViewHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.DeleteHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.lblFilter = New System.Windows.Forms.Label()
		Me.ClearFiltCmd = New System.Windows.Forms.Button()
		Me.FilterTxt = New System.Windows.Forms.TextBox()
		Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
		Me.tsViewHistory = New System.Windows.Forms.ToolStripButton()
		Me.tsDeleteHistory = New System.Windows.Forms.ToolStripButton()
		CType(Me.folvModuleList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.CtxMenu.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.toolStrip1.SuspendLayout()
		Me.SuspendLayout()
		'
		'folvModuleList
		'
		Me.folvModuleList.AlternateRowBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
		Me.folvModuleList.ContextMenuStrip = Me.CtxMenu
		Me.folvModuleList.FullRowSelect = True
		Me.folvModuleList.GridLines = True
		Me.folvModuleList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.folvModuleList.Location = New System.Drawing.Point(0, 62)
		Me.folvModuleList.Name = "folvModuleList"
		Me.folvModuleList.ShowGroups = False
		Me.folvModuleList.Size = New System.Drawing.Size(284, 373)
		Me.folvModuleList.TabIndex = 18
		Me.folvModuleList.UseAlternatingBackColors = True
		Me.folvModuleList.UseCompatibleStateImageBehavior = False
		Me.folvModuleList.View = System.Windows.Forms.View.Details
		Me.folvModuleList.VirtualMode = True
		'
		'CtxMenu
		'
		Me.CtxMenu.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CtxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewHistoryToolStripMenuItem, Me.DeleteHistoryToolStripMenuItem})
		Me.CtxMenu.Name = "CtxMenu"
		Me.CtxMenu.Size = New System.Drawing.Size(160, 48)
		'
		'ViewHistoryToolStripMenuItem
		'
		Me.ViewHistoryToolStripMenuItem.Image = My.Resources.Resources.Edit
		Me.ViewHistoryToolStripMenuItem.Name = "ViewHistoryToolStripMenuItem"
		Me.ViewHistoryToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
		Me.ViewHistoryToolStripMenuItem.Text = "View History"
		'
		'DeleteHistoryToolStripMenuItem
		'
		Me.DeleteHistoryToolStripMenuItem.Image = My.Resources.Resources.Delete
		Me.DeleteHistoryToolStripMenuItem.Name = "DeleteHistoryToolStripMenuItem"
		Me.DeleteHistoryToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
		Me.DeleteHistoryToolStripMenuItem.Text = "Delete History"
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.lblFilter)
		Me.Panel1.Controls.Add(Me.ClearFiltCmd)
		Me.Panel1.Controls.Add(Me.FilterTxt)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel1.Location = New System.Drawing.Point(0, 31)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(284, 31)
		Me.Panel1.TabIndex = 20
		'
		'lblFilter
		'
		Me.lblFilter.AutoSize = True
		Me.lblFilter.Location = New System.Drawing.Point(3, 8)
		Me.lblFilter.Name = "lblFilter"
		Me.lblFilter.Size = New System.Drawing.Size(32, 13)
		Me.lblFilter.TabIndex = 7
		Me.lblFilter.Text = "Filter:"
		'
		'ClearFiltCmd
		'
		Me.ClearFiltCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ClearFiltCmd.Image = My.Resources.Resources.Cancel
		Me.ClearFiltCmd.Location = New System.Drawing.Point(253, 0)
		Me.ClearFiltCmd.Name = "ClearFiltCmd"
		Me.ClearFiltCmd.Size = New System.Drawing.Size(29, 29)
		Me.ClearFiltCmd.TabIndex = 5
		Me.ClearFiltCmd.UseVisualStyleBackColor = True
		'
		'FilterTxt
		'
		Me.FilterTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.FilterTxt.Location = New System.Drawing.Point(38, 5)
		Me.FilterTxt.Name = "FilterTxt"
		Me.FilterTxt.Size = New System.Drawing.Size(210, 20)
		Me.FilterTxt.TabIndex = 4
		'
		'toolStrip1
		'
		Me.toolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
		Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsViewHistory, Me.tsDeleteHistory})
		Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
		Me.toolStrip1.Name = "toolStrip1"
		Me.toolStrip1.Size = New System.Drawing.Size(284, 31)
		Me.toolStrip1.TabIndex = 19
		Me.toolStrip1.Text = "toolStrip1"
		'
		'tsViewHistory
		'
		Me.tsViewHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsViewHistory.Image = My.Resources.Resources.Edit
		Me.tsViewHistory.Name = "tsViewHistory"
		Me.tsViewHistory.Size = New System.Drawing.Size(28, 28)
		Me.tsViewHistory.Text = "View History"
		'
		'tsDeleteHistory
		'
		Me.tsDeleteHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsDeleteHistory.Image = My.Resources.Resources.Delete
		Me.tsDeleteHistory.Name = "tsDeleteHistory"
		Me.tsDeleteHistory.Size = New System.Drawing.Size(28, 28)
		Me.tsDeleteHistory.Text = "Delete History"
		'
		'CalibrationHistoryList
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(284, 436)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.toolStrip1)
		Me.Controls.Add(Me.folvModuleList)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = My.Resources.Resources.TabIcon
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CalibrationHistoryList"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Calibration History List"
		CType(Me.folvModuleList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.CtxMenu.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.Panel1.PerformLayout()
		Me.toolStrip1.ResumeLayout(False)
		Me.toolStrip1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout

End Sub
	Private WithEvents folvModuleList As BrightIdeasSoftware.FastObjectListView
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents lblFilter As System.Windows.Forms.Label
	Private WithEvents ClearFiltCmd As System.Windows.Forms.Button
	Private WithEvents FilterTxt As System.Windows.Forms.TextBox
	Private WithEvents toolStrip1 As System.Windows.Forms.ToolStrip
	Private WithEvents tsViewHistory As System.Windows.Forms.ToolStripButton
	Private WithEvents tsDeleteHistory As System.Windows.Forms.ToolStripButton
	Private WithEvents CtxMenu As System.Windows.Forms.ContextMenuStrip
	Private WithEvents ViewHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents DeleteHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
