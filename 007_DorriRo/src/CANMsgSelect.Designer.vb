<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANMsgSelect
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
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.AddParameterCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsEditCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsDeleteCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsCopyCmd = New System.Windows.Forms.ToolStripButton()
        Me.tsImpDBC = New System.Windows.Forms.ToolStripButton()
        Me.ExportDBCcmd = New System.Windows.Forms.ToolStripButton()
        Me.CtxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.addParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.editParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.deleteParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.copyParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.folv = New BrightIdeasSoftware.FastObjectListView()
        Me.FilterTxt = New System.Windows.Forms.TextBox()
        Me.ClearFiltCmd = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.chkShowMessageDetails = New System.Windows.Forms.CheckBox()
        Me.toolStrip1.SuspendLayout()
        Me.CtxMenu.SuspendLayout()
        CType(Me.folv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddParameterCmd, Me.TsEditCmd, Me.TsDeleteCmd, Me.TsCopyCmd, Me.tsImpDBC, Me.ExportDBCcmd})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(284, 31)
        Me.toolStrip1.TabIndex = 1
        Me.toolStrip1.Text = "toolStrip1"
        '
        'AddParameterCmd
        '
        Me.AddParameterCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddParameterCmd.Image = Global.DorriRo.My.Resources.Resources.Add
        Me.AddParameterCmd.Name = "AddParameterCmd"
        Me.AddParameterCmd.Size = New System.Drawing.Size(28, 28)
        Me.AddParameterCmd.Text = "Add Parameter"
        '
        'TsEditCmd
        '
        Me.TsEditCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsEditCmd.Image = Global.DorriRo.My.Resources.Resources.Edit
        Me.TsEditCmd.Name = "TsEditCmd"
        Me.TsEditCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsEditCmd.Text = "Edit Parameter"
        '
        'TsDeleteCmd
        '
        Me.TsDeleteCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsDeleteCmd.Image = Global.DorriRo.My.Resources.Resources.Delete
        Me.TsDeleteCmd.Name = "TsDeleteCmd"
        Me.TsDeleteCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsDeleteCmd.Text = "Delete Parameter"
        '
        'TsCopyCmd
        '
        Me.TsCopyCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsCopyCmd.Image = Global.DorriRo.My.Resources.Resources.Copy
        Me.TsCopyCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsCopyCmd.Name = "TsCopyCmd"
        Me.TsCopyCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsCopyCmd.Text = "Copy Parameter"
        Me.TsCopyCmd.ToolTipText = "Copy Parameter"
        '
        'tsImpDBC
        '
        Me.tsImpDBC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsImpDBC.Image = Global.DorriRo.My.Resources.Resources.Imp_DBC
        Me.tsImpDBC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsImpDBC.Name = "tsImpDBC"
        Me.tsImpDBC.Size = New System.Drawing.Size(28, 28)
        Me.tsImpDBC.Text = "Import DBC File"
        '
        'ExportDBCcmd
        '
        Me.ExportDBCcmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportDBCcmd.Image = Global.DorriRo.My.Resources.Resources.saveRight
        Me.ExportDBCcmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportDBCcmd.Name = "ExportDBCcmd"
        Me.ExportDBCcmd.Size = New System.Drawing.Size(28, 28)
        Me.ExportDBCcmd.Text = "ToolStripButton1"
        Me.ExportDBCcmd.ToolTipText = "ExportDBC"
        '
        'CtxMenu
        '
        Me.CtxMenu.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.addParameterToolStripMenuItem, Me.editParameterToolStripMenuItem, Me.deleteParameterToolStripMenuItem, Me.copyParameterToolStripMenuItem})
        Me.CtxMenu.Name = "CtxMenu"
        Me.CtxMenu.Size = New System.Drawing.Size(184, 92)
        '
        'addParameterToolStripMenuItem
        '
        Me.addParameterToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Add
        Me.addParameterToolStripMenuItem.Name = "addParameterToolStripMenuItem"
        Me.addParameterToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.addParameterToolStripMenuItem.Text = "Add Parameter"
        '
        'editParameterToolStripMenuItem
        '
        Me.editParameterToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Edit
        Me.editParameterToolStripMenuItem.Name = "editParameterToolStripMenuItem"
        Me.editParameterToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.editParameterToolStripMenuItem.Text = "Edit Parameter"
        '
        'deleteParameterToolStripMenuItem
        '
        Me.deleteParameterToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Delete
        Me.deleteParameterToolStripMenuItem.Name = "deleteParameterToolStripMenuItem"
        Me.deleteParameterToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.deleteParameterToolStripMenuItem.Text = "Delete Parameter"
        '
        'copyParameterToolStripMenuItem
        '
        Me.copyParameterToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Copy
        Me.copyParameterToolStripMenuItem.Name = "copyParameterToolStripMenuItem"
        Me.copyParameterToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.copyParameterToolStripMenuItem.Text = "Copy Parameter"
        '
        'folv
        '
        Me.folv.AlternateRowBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.folv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.folv.ContextMenuStrip = Me.CtxMenu
        Me.folv.FullRowSelect = True
        Me.folv.GridLines = True
        Me.folv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.folv.Location = New System.Drawing.Point(0, 75)
        Me.folv.Name = "folv"
        Me.folv.ShowGroups = False
        Me.folv.Size = New System.Drawing.Size(284, 360)
        Me.folv.TabIndex = 3
        Me.folv.UseAlternatingBackColors = True
        Me.folv.UseCompatibleStateImageBehavior = False
        Me.folv.View = System.Windows.Forms.View.Details
        Me.folv.VirtualMode = True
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
        'ClearFiltCmd
        '
        Me.ClearFiltCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearFiltCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.ClearFiltCmd.Location = New System.Drawing.Point(253, 0)
        Me.ClearFiltCmd.Name = "ClearFiltCmd"
        Me.ClearFiltCmd.Size = New System.Drawing.Size(29, 29)
        Me.ClearFiltCmd.TabIndex = 5
        Me.ClearFiltCmd.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblFilter)
        Me.Panel1.Controls.Add(Me.chkShowMessageDetails)
        Me.Panel1.Controls.Add(Me.ClearFiltCmd)
        Me.Panel1.Controls.Add(Me.FilterTxt)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 31)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(284, 44)
        Me.Panel1.TabIndex = 6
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
        'chkShowMessageDetails
        '
        Me.chkShowMessageDetails.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkShowMessageDetails.Location = New System.Drawing.Point(70, 26)
        Me.chkShowMessageDetails.Name = "chkShowMessageDetails"
        Me.chkShowMessageDetails.Size = New System.Drawing.Size(136, 17)
        Me.chkShowMessageDetails.TabIndex = 6
        Me.chkShowMessageDetails.Text = "Show Message Details"
        Me.chkShowMessageDetails.UseVisualStyleBackColor = True
        '
        'CANMsgSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 435)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.folv)
        Me.Controls.Add(Me.toolStrip1)
        Me.DockAreas = CType((((WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft _
            Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight) _
            Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockTop) _
            Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockBottom), WeifenLuo.WinFormsUI.Docking.DockAreas)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = Global.DorriRo.My.Resources.Resources.ParamIcon
        Me.Name = "CANMsgSelect"
        Me.Text = "Parameters"
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.CtxMenu.ResumeLayout(False)
        CType(Me.folv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tsImpDBC As System.Windows.Forms.ToolStripButton
    Private WithEvents ClearFiltCmd As System.Windows.Forms.Button
    Private WithEvents FilterTxt As System.Windows.Forms.TextBox
    Private WithEvents folv As BrightIdeasSoftware.FastObjectListView
    Private WithEvents copyParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents deleteParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents addParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private CtxMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents TsCopyCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents TsDeleteCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents TsEditCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents AddParameterCmd As System.Windows.Forms.ToolStripButton
    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ExportDBCcmd As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkShowMessageDetails As System.Windows.Forms.CheckBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
End Class
