<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataView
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TsOpenFile = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsOpenTemplatecmd = New System.Windows.Forms.ToolStripButton()
        Me.tsSaveTemplateCmd = New System.Windows.Forms.ToolStripButton()
        Me.TSFileNameLbl = New System.Windows.Forms.ToolStripLabel()
        Me.SplitCon1 = New System.Windows.Forms.SplitContainer()
        Me.SplitCon2 = New System.Windows.Forms.SplitContainer()
        Me.OLV = New BrightIdeasSoftware.ObjectListView()
        Me.PropGrid = New System.Windows.Forms.PropertyGrid()
        Me.ZG1 = New ZedGraph.ZedGraphControl()
        Me.PosInf = New PositionInfo.PositionInfo()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsTimeLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DiffLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ValueTmr = New System.Windows.Forms.Timer(Me.components)
        Me.toolStrip1.SuspendLayout()
        CType(Me.SplitCon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitCon1.Panel1.SuspendLayout()
        Me.SplitCon1.Panel2.SuspendLayout()
        Me.SplitCon1.SuspendLayout()
        CType(Me.SplitCon2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitCon2.Panel1.SuspendLayout()
        Me.SplitCon2.Panel2.SuspendLayout()
        Me.SplitCon2.SuspendLayout()
        CType(Me.OLV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsOpenFile, Me.toolStripSeparator1, Me.tsOpenTemplatecmd, Me.tsSaveTemplateCmd, Me.TSFileNameLbl})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(993, 25)
        Me.toolStrip1.TabIndex = 0
        Me.toolStrip1.Text = "toolStrip1"
        '
        'TsOpenFile
        '
        Me.TsOpenFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsOpenFile.Image = Global.DorriRo.My.Resources.Resources.Open
        Me.TsOpenFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsOpenFile.Name = "TsOpenFile"
        Me.TsOpenFile.Size = New System.Drawing.Size(23, 22)
        Me.TsOpenFile.Text = "Open File"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsOpenTemplatecmd
        '
        Me.tsOpenTemplatecmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsOpenTemplatecmd.Image = Global.DorriRo.My.Resources.Resources.Analysis
        Me.tsOpenTemplatecmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsOpenTemplatecmd.Name = "tsOpenTemplatecmd"
        Me.tsOpenTemplatecmd.Size = New System.Drawing.Size(23, 22)
        Me.tsOpenTemplatecmd.Text = "Load Template"
        '
        'tsSaveTemplateCmd
        '
        Me.tsSaveTemplateCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSaveTemplateCmd.Image = Global.DorriRo.My.Resources.Resources.Save
        Me.tsSaveTemplateCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSaveTemplateCmd.Name = "tsSaveTemplateCmd"
        Me.tsSaveTemplateCmd.Size = New System.Drawing.Size(23, 22)
        Me.tsSaveTemplateCmd.Text = "Save template"
        '
        'TSFileNameLbl
        '
        Me.TSFileNameLbl.AutoSize = False
        Me.TSFileNameLbl.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TSFileNameLbl.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.TSFileNameLbl.Name = "TSFileNameLbl"
        Me.TSFileNameLbl.Size = New System.Drawing.Size(200, 22)
        '
        'SplitCon1
        '
        Me.SplitCon1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitCon1.Location = New System.Drawing.Point(0, 25)
        Me.SplitCon1.Name = "SplitCon1"
        '
        'SplitCon1.Panel1
        '
        Me.SplitCon1.Panel1.Controls.Add(Me.SplitCon2)
        '
        'SplitCon1.Panel2
        '
        Me.SplitCon1.Panel2.Controls.Add(Me.ZG1)
        Me.SplitCon1.Panel2.Controls.Add(Me.PosInf)
        Me.SplitCon1.Size = New System.Drawing.Size(993, 491)
        Me.SplitCon1.SplitterDistance = 173
        Me.SplitCon1.TabIndex = 1
        '
        'SplitCon2
        '
        Me.SplitCon2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitCon2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.SplitCon2.Location = New System.Drawing.Point(0, 0)
        Me.SplitCon2.Name = "SplitCon2"
        Me.SplitCon2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitCon2.Panel1
        '
        Me.SplitCon2.Panel1.Controls.Add(Me.OLV)
        '
        'SplitCon2.Panel2
        '
        Me.SplitCon2.Panel2.Controls.Add(Me.PropGrid)
        Me.SplitCon2.Size = New System.Drawing.Size(173, 491)
        Me.SplitCon2.SplitterDistance = 239
        Me.SplitCon2.TabIndex = 0
        '
        'OLV
        '
        Me.OLV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OLV.GridLines = True
        Me.OLV.Location = New System.Drawing.Point(0, 0)
        Me.OLV.Name = "OLV"
        Me.OLV.ShowGroups = False
        Me.OLV.Size = New System.Drawing.Size(173, 239)
        Me.OLV.TabIndex = 0
        Me.OLV.UseCompatibleStateImageBehavior = False
        Me.OLV.View = System.Windows.Forms.View.Details
        '
        'PropGrid
        '
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.LineColor = System.Drawing.SystemColors.ControlDark
        Me.PropGrid.Location = New System.Drawing.Point(0, 0)
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Size = New System.Drawing.Size(173, 248)
        Me.PropGrid.TabIndex = 0
        '
        'ZG1
        '
        Me.ZG1.AllowDrop = True
        Me.ZG1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZG1.IsAntiAlias = True
        Me.ZG1.IsEnableVPan = False
        Me.ZG1.IsEnableVZoom = False
        Me.ZG1.IsEnableWheelZoom = False
        Me.ZG1.IsZoomOnMouseCenter = True
        Me.ZG1.Location = New System.Drawing.Point(0, 20)
        Me.ZG1.Name = "ZG1"
        Me.ZG1.ScrollGrace = 0.0R
        Me.ZG1.ScrollMaxX = 0.0R
        Me.ZG1.ScrollMaxY = 0.0R
        Me.ZG1.ScrollMaxY2 = 0.0R
        Me.ZG1.ScrollMinX = 0.0R
        Me.ZG1.ScrollMinY = 0.0R
        Me.ZG1.ScrollMinY2 = 0.0R
        Me.ZG1.Size = New System.Drawing.Size(816, 471)
        Me.ZG1.TabIndex = 1
        Me.ZG1.ZoomButtons = System.Windows.Forms.MouseButtons.None
        '
        'PosInf
        '
        Me.PosInf.BandColour = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.PosInf.BandMax = 1000.0R
        Me.PosInf.BandMin = 0.0R
        Me.PosInf.BarColour = System.Drawing.Color.DarkGray
        Me.PosInf.Dock = System.Windows.Forms.DockStyle.Top
        Me.PosInf.Location = New System.Drawing.Point(0, 0)
        Me.PosInf.Maximum = 1000.0R
        Me.PosInf.Minimum = 0.0R
        Me.PosInf.Name = "PosInf"
        Me.PosInf.Size = New System.Drawing.Size(816, 20)
        Me.PosInf.TabIndex = 2
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsTimeLbl, Me.DiffLbl})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 516)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(993, 22)
        Me.statusStrip1.TabIndex = 2
        Me.statusStrip1.Text = "statusStrip1"
        '
        'tsTimeLbl
        '
        Me.tsTimeLbl.Name = "tsTimeLbl"
        Me.tsTimeLbl.Size = New System.Drawing.Size(46, 17)
        Me.tsTimeLbl.Text = "Time: 0"
        '
        'DiffLbl
        '
        Me.DiffLbl.Name = "DiffLbl"
        Me.DiffLbl.Size = New System.Drawing.Size(0, 17)
        '
        'ValueTmr
        '
        Me.ValueTmr.Enabled = True
        '
        'DataView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(993, 538)
        Me.Controls.Add(Me.SplitCon1)
        Me.Controls.Add(Me.toolStrip1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DataView"
        Me.Text = "DataView"
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.SplitCon1.Panel1.ResumeLayout(False)
        Me.SplitCon1.Panel2.ResumeLayout(False)
        CType(Me.SplitCon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitCon1.ResumeLayout(False)
        Me.SplitCon2.Panel1.ResumeLayout(False)
        Me.SplitCon2.Panel2.ResumeLayout(False)
        CType(Me.SplitCon2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitCon2.ResumeLayout(False)
        CType(Me.OLV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private TSFileNameLbl As System.Windows.Forms.ToolStripLabel
    Private PosInf As PositionInfo.PositionInfo
    Private DiffLbl As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents ValueTmr As System.Windows.Forms.Timer
    Private WithEvents OLV As BrightIdeasSoftware.ObjectListView
    Private tsTimeLbl As System.Windows.Forms.ToolStripStatusLabel
    Private statusStrip1 As System.Windows.Forms.StatusStrip
    Private WithEvents PropGrid As System.Windows.Forms.PropertyGrid
    Private SplitCon2 As System.Windows.Forms.SplitContainer
    Private SplitCon1 As System.Windows.Forms.SplitContainer
    Private WithEvents ZG1 As ZedGraph.ZedGraphControl
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents tsSaveTemplateCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents TsOpenFile As System.Windows.Forms.ToolStripButton
    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsOpenTemplatecmd As System.Windows.Forms.ToolStripButton
End Class
