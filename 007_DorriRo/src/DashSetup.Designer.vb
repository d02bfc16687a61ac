<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DashSetup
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolsBar = New System.Windows.Forms.ToolStrip()
        Me.ConfigureCmd = New System.Windows.Forms.ToolStripButton()
        Me.DashLst = New System.Windows.Forms.ListBox()
        Me.StatStr = New System.Windows.Forms.StatusStrip()
        Me.StatusLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolsBar.SuspendLayout()
        Me.StatStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolsBar
        '
        Me.ToolsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfigureCmd})
        Me.ToolsBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolsBar.Name = "ToolsBar"
        Me.ToolsBar.Size = New System.Drawing.Size(384, 25)
        Me.ToolsBar.TabIndex = 0
        '
        'ConfigureCmd
        '
        Me.ConfigureCmd.Enabled = False
        Me.ConfigureCmd.Image = Global.DorriRo.My.Resources.Resources.Opts
        Me.ConfigureCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ConfigureCmd.Name = "ConfigureCmd"
        Me.ConfigureCmd.Size = New System.Drawing.Size(80, 22)
        Me.ConfigureCmd.Text = "Configure"
        '
        'DashLst
        '
        Me.DashLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DashLst.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DashLst.IntegralHeight = False
        Me.DashLst.ItemHeight = 16
        Me.DashLst.Location = New System.Drawing.Point(0, 25)
        Me.DashLst.Name = "DashLst"
        Me.DashLst.Size = New System.Drawing.Size(384, 214)
        Me.DashLst.TabIndex = 1
        '
        'StatStr
        '
        Me.StatStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLbl})
        Me.StatStr.Location = New System.Drawing.Point(0, 239)
        Me.StatStr.Name = "StatStr"
        Me.StatStr.Size = New System.Drawing.Size(384, 22)
        Me.StatStr.TabIndex = 2
        '
        'StatusLbl
        '
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Size = New System.Drawing.Size(150, 17)
        Me.StatusLbl.Text = "Looking for dash units"
        '
        'DashSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 261)
        Me.Controls.Add(Me.DashLst)
        Me.Controls.Add(Me.StatStr)
        Me.Controls.Add(Me.ToolsBar)
        Me.Name = "DashSetup"
        Me.TabText = "Dash Configuration"
        Me.Text = "Dash Configuration"
        Me.ToolsBar.ResumeLayout(False)
        Me.ToolsBar.PerformLayout()
        Me.StatStr.ResumeLayout(False)
        Me.StatStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private ToolsBar As System.Windows.Forms.ToolStrip
    Private WithEvents ConfigureCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents DashLst As System.Windows.Forms.ListBox
    Private StatStr As System.Windows.Forms.StatusStrip
    Private StatusLbl As System.Windows.Forms.ToolStripStatusLabel
End Class
