<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class APSConfig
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolsBar = New System.Windows.Forms.ToolStrip()
        Me.FlashCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CommsLbl = New System.Windows.Forms.ToolStripLabel()
        Me.ReadingsLst = New System.Windows.Forms.ListView()
        Me.ReadingC = New System.Windows.Forms.ColumnHeader()
        Me.ValueC = New System.Windows.Forms.ColumnHeader()
        Me.StatStr = New System.Windows.Forms.StatusStrip()
        Me.IDsLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.UpdateTmr = New System.Windows.Forms.Timer(Me.components)
        Me.ToolsBar.SuspendLayout()
        Me.StatStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolsBar
        '
        Me.ToolsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FlashCmd, Me.toolStripSeparator1, Me.CommsLbl})
        Me.ToolsBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolsBar.Name = "ToolsBar"
        Me.ToolsBar.Size = New System.Drawing.Size(424, 25)
        Me.ToolsBar.TabIndex = 0
        '
        'FlashCmd
        '
        Me.FlashCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FlashCmd.Image = Global.DorriRo.My.Resources.Resources.Flash
        Me.FlashCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FlashCmd.Name = "FlashCmd"
        Me.FlashCmd.Size = New System.Drawing.Size(23, 22)
        Me.FlashCmd.Text = "Flash APS firmware"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'CommsLbl
        '
        Me.CommsLbl.Name = "CommsLbl"
        Me.CommsLbl.Size = New System.Drawing.Size(60, 22)
        Me.CommsLbl.Text = "No Comms"
        '
        'ReadingsLst
        '
        Me.ReadingsLst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ReadingC, Me.ValueC})
        Me.ReadingsLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReadingsLst.FullRowSelect = True
        Me.ReadingsLst.Location = New System.Drawing.Point(0, 25)
        Me.ReadingsLst.Name = "ReadingsLst"
        Me.ReadingsLst.Size = New System.Drawing.Size(424, 314)
        Me.ReadingsLst.TabIndex = 1
        Me.ReadingsLst.UseCompatibleStateImageBehavior = False
        Me.ReadingsLst.View = System.Windows.Forms.View.Details
        '
        'ReadingC
        '
        Me.ReadingC.Text = "Reading"
        Me.ReadingC.Width = 140
        '
        'ValueC
        '
        Me.ValueC.Text = "Value"
        Me.ValueC.Width = 260
        '
        'StatStr
        '
        Me.StatStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IDsLbl})
        Me.StatStr.Location = New System.Drawing.Point(0, 339)
        Me.StatStr.Name = "StatStr"
        Me.StatStr.Size = New System.Drawing.Size(424, 22)
        Me.StatStr.TabIndex = 2
        '
        'IDsLbl
        '
        Me.IDsLbl.Name = "IDsLbl"
        Me.IDsLbl.Size = New System.Drawing.Size(0, 17)
        '
        'UpdateTmr
        '
        Me.UpdateTmr.Enabled = True
        Me.UpdateTmr.Interval = 500
        '
        'APSConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 361)
        Me.Controls.Add(Me.ReadingsLst)
        Me.Controls.Add(Me.StatStr)
        Me.Controls.Add(Me.ToolsBar)
        Me.Name = "APSConfig"
        Me.TabText = "APS Configuration"
        Me.Text = "APS Configuration"
        Me.ToolsBar.ResumeLayout(False)
        Me.ToolsBar.PerformLayout()
        Me.StatStr.ResumeLayout(False)
        Me.StatStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private ToolsBar As System.Windows.Forms.ToolStrip
    Private WithEvents FlashCmd As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private CommsLbl As System.Windows.Forms.ToolStripLabel
    Private ReadingsLst As System.Windows.Forms.ListView
    Private ReadingC As System.Windows.Forms.ColumnHeader
    Private ValueC As System.Windows.Forms.ColumnHeader
    Private StatStr As System.Windows.Forms.StatusStrip
    Private IDsLbl As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents UpdateTmr As System.Windows.Forms.Timer
End Class
