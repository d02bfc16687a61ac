<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabForm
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
        Me.UpdateTmr = New System.Windows.Forms.Timer(Me.components)
        Me.TabContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.addTabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.renameTabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.closeTabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.addParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.addNumberGuageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addBarGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addDialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddTimeGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.notesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'UpdateTmr
        '
        Me.UpdateTmr.Enabled = True
        Me.UpdateTmr.Interval = 250
        '
        'TabContextMenu
        '
        Me.TabContextMenu.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabContextMenu.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.TabContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.addTabToolStripMenuItem, Me.renameTabToolStripMenuItem, Me.closeTabToolStripMenuItem, Me.toolStripSeparator2, Me.addParameterToolStripMenuItem, Me.toolStripSeparator1, Me.addNumberGuageToolStripMenuItem, Me.addBarGraphToolStripMenuItem, Me.addDialToolStripMenuItem, Me.AddTimeGraphToolStripMenuItem, Me.notesToolStripMenuItem})
        Me.TabContextMenu.Name = "contextMenuStrip1"
        Me.TabContextMenu.Size = New System.Drawing.Size(204, 286)
        '
        'addTabToolStripMenuItem
        '
        Me.addTabToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.TabAdd
        Me.addTabToolStripMenuItem.Name = "addTabToolStripMenuItem"
        Me.addTabToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.addTabToolStripMenuItem.Text = "Add Tab"
        '
        'renameTabToolStripMenuItem
        '
        Me.renameTabToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Edit
        Me.renameTabToolStripMenuItem.Name = "renameTabToolStripMenuItem"
        Me.renameTabToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.renameTabToolStripMenuItem.Text = "Rename Tab"
        '
        'closeTabToolStripMenuItem
        '
        Me.closeTabToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Delete
        Me.closeTabToolStripMenuItem.Name = "closeTabToolStripMenuItem"
        Me.closeTabToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.closeTabToolStripMenuItem.Text = "Close Tab"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(200, 6)
        Me.toolStripSeparator2.Visible = False
        '
        'addParameterToolStripMenuItem
        '
        Me.addParameterToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Add
        Me.addParameterToolStripMenuItem.Name = "addParameterToolStripMenuItem"
        Me.addParameterToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.addParameterToolStripMenuItem.Text = "Add Parameter"
        Me.addParameterToolStripMenuItem.Visible = False
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(200, 6)
        '
        'addNumberGuageToolStripMenuItem
        '
        Me.addNumberGuageToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.NumberG
        Me.addNumberGuageToolStripMenuItem.Name = "addNumberGuageToolStripMenuItem"
        Me.addNumberGuageToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.addNumberGuageToolStripMenuItem.Text = "Add Number Gauge"
        '
        'addBarGraphToolStripMenuItem
        '
        Me.addBarGraphToolStripMenuItem.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.addBarGraphToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Barg
        Me.addBarGraphToolStripMenuItem.Name = "addBarGraphToolStripMenuItem"
        Me.addBarGraphToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.addBarGraphToolStripMenuItem.Text = "Add Bar Graph"
        '
        'addDialToolStripMenuItem
        '
        Me.addDialToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Dialg
        Me.addDialToolStripMenuItem.Name = "addDialToolStripMenuItem"
        Me.addDialToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.addDialToolStripMenuItem.Text = "Add Dial"
        '
        'AddTimeGraphToolStripMenuItem
        '
        Me.AddTimeGraphToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.TimeGraph
        Me.AddTimeGraphToolStripMenuItem.Name = "AddTimeGraphToolStripMenuItem"
        Me.AddTimeGraphToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.AddTimeGraphToolStripMenuItem.Text = "Add Time Graph"
        '
        'notesToolStripMenuItem
        '
        Me.notesToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Notes
        Me.notesToolStripMenuItem.Name = "notesToolStripMenuItem"
        Me.notesToolStripMenuItem.Size = New System.Drawing.Size(203, 30)
        Me.notesToolStripMenuItem.Text = "Notes"
        '
        'TabForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(170, 170)
        Me.ContextMenuStrip = Me.TabContextMenu
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = Global.DorriRo.My.Resources.Resources.TabIcon
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "TabForm"
        Me.Text = "Tab"
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        Me.TabContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents addParameterToolStripMenuItem As ToolStripMenuItem
    Private toolStripSeparator2 As ToolStripSeparator
    Private WithEvents addDialToolStripMenuItem As ToolStripMenuItem
    Private WithEvents addBarGraphToolStripMenuItem As ToolStripMenuItem
    Private WithEvents addTabToolStripMenuItem As ToolStripMenuItem
    Private WithEvents notesToolStripMenuItem As ToolStripMenuItem
    Private toolStripSeparator1 As ToolStripSeparator
    Private TabContextMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents addNumberGuageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents closeTabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents renameTabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents UpdateTmr As System.Windows.Forms.Timer
    Friend WithEvents AddTimeGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
