<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrationHistory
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrationHistory))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbSaveCalibrationToFile = New System.Windows.Forms.ToolStripButton()
        Me.tsbCompare = New System.Windows.Forms.ToolStripButton()
        Me.tsbRollBack = New System.Windows.Forms.ToolStripButton()
        Me.tsbImportHistory = New System.Windows.Forms.ToolStripButton()
        Me.exlvCalibrationHistory = New ExListBox.EXControls.EXListView()
        Me.CtxMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveCalibrationToFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompareHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RollBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ID = New System.Windows.Forms.ColumnHeader()
        Me.Len = New System.Windows.Forms.ColumnHeader()
        Me.Dir = New System.Windows.Forms.ColumnHeader()
        Me.Type = New System.Windows.Forms.ColumnHeader()
        Me.Data = New System.Windows.Forms.ColumnHeader()
        Me.Period = New System.Windows.Forms.ColumnHeader()
        Me.MaxPeriod = New System.Windows.Forms.ColumnHeader()
        Me.Count = New System.Windows.Forms.ColumnHeader()
        Me.ToolStrip1.SuspendLayout()
        Me.CtxMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSaveCalibrationToFile, Me.tsbCompare, Me.tsbRollBack, Me.tsbImportHistory})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(684, 31)
        Me.ToolStrip1.TabIndex = 16
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbSaveCalibrationToFile
        '
        Me.tsbSaveCalibrationToFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveCalibrationToFile.Image = Global.DorriRo.My.Resources.Resources.Save
        Me.tsbSaveCalibrationToFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveCalibrationToFile.Name = "tsbSaveCalibrationToFile"
        Me.tsbSaveCalibrationToFile.Size = New System.Drawing.Size(28, 28)
        Me.tsbSaveCalibrationToFile.Text = "Save Calibration To File"
        '
        'tsbCompare
        '
        Me.tsbCompare.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCompare.Image = CType(resources.GetObject("tsbCompare.Image"), System.Drawing.Image)
        Me.tsbCompare.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCompare.Name = "tsbCompare"
        Me.tsbCompare.Size = New System.Drawing.Size(28, 28)
        Me.tsbCompare.Text = "Compare Calibrations"
        '
        'tsbRollBack
        '
        Me.tsbRollBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRollBack.Image = CType(resources.GetObject("tsbRollBack.Image"), System.Drawing.Image)
        Me.tsbRollBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRollBack.Name = "tsbRollBack"
        Me.tsbRollBack.Size = New System.Drawing.Size(28, 28)
        Me.tsbRollBack.Text = "Roll Back"
        '
        'tsbImportHistory
        '
        Me.tsbImportHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbImportHistory.Image = CType(resources.GetObject("tsbImportHistory.Image"), System.Drawing.Image)
        Me.tsbImportHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbImportHistory.Name = "tsbImportHistory"
        Me.tsbImportHistory.Size = New System.Drawing.Size(28, 28)
        Me.tsbImportHistory.Text = "Import History"
        '
        'exlvCalibrationHistory
        '
        Me.exlvCalibrationHistory.ContextMenuStrip = Me.CtxMenu
        Me.exlvCalibrationHistory.ControlPadding = 4
        Me.exlvCalibrationHistory.FullRowSelect = True
        Me.exlvCalibrationHistory.GridLines = True
        Me.exlvCalibrationHistory.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.exlvCalibrationHistory.HideSelection = False
        Me.exlvCalibrationHistory.Location = New System.Drawing.Point(0, 33)
        Me.exlvCalibrationHistory.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.exlvCalibrationHistory.Name = "exlvCalibrationHistory"
        Me.exlvCalibrationHistory.OwnerDraw = True
        Me.exlvCalibrationHistory.Size = New System.Drawing.Size(684, 403)
        Me.exlvCalibrationHistory.TabIndex = 17
        Me.exlvCalibrationHistory.UseCompatibleStateImageBehavior = False
        Me.exlvCalibrationHistory.View = System.Windows.Forms.View.Details
        '
        'CtxMenu
        '
        Me.CtxMenu.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtxMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveCalibrationToFileToolStripMenuItem, Me.CompareHistoryToolStripMenuItem, Me.RollBackToolStripMenuItem, Me.ImportHistoryToolStripMenuItem})
        Me.CtxMenu.Name = "CtxMenu"
        Me.CtxMenu.Size = New System.Drawing.Size(216, 114)
        '
        'SaveCalibrationToFileToolStripMenuItem
        '
        Me.SaveCalibrationToFileToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.Save
        Me.SaveCalibrationToFileToolStripMenuItem.Name = "SaveCalibrationToFileToolStripMenuItem"
        Me.SaveCalibrationToFileToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.SaveCalibrationToFileToolStripMenuItem.Text = "Save Calibration To File"
        '
        'CompareHistoryToolStripMenuItem
        '
        Me.CompareHistoryToolStripMenuItem.Image = CType(resources.GetObject("CompareHistoryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CompareHistoryToolStripMenuItem.Name = "CompareHistoryToolStripMenuItem"
        Me.CompareHistoryToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.CompareHistoryToolStripMenuItem.Text = "Compare History"
        '
        'RollBackToolStripMenuItem
        '
        Me.RollBackToolStripMenuItem.Image = CType(resources.GetObject("RollBackToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RollBackToolStripMenuItem.Name = "RollBackToolStripMenuItem"
        Me.RollBackToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.RollBackToolStripMenuItem.Text = "Roll Back"
        '
        'ImportHistoryToolStripMenuItem
        '
        Me.ImportHistoryToolStripMenuItem.Image = CType(resources.GetObject("ImportHistoryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImportHistoryToolStripMenuItem.Name = "ImportHistoryToolStripMenuItem"
        Me.ImportHistoryToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.ImportHistoryToolStripMenuItem.Text = "Import History"
        '
        'ID
        '
        Me.ID.Text = "Msg ID"
        '
        'Len
        '
        Me.Len.Text = "Len"
        Me.Len.Width = 35
        '
        'Dir
        '
        Me.Dir.Text = "Dir"
        Me.Dir.Width = 35
        '
        'Type
        '
        Me.Type.Text = "Msg Type"
        Me.Type.Width = 65
        '
        'Data
        '
        Me.Data.Text = "Msg Data"
        Me.Data.Width = 190
        '
        'Period
        '
        Me.Period.Text = "Period"
        Me.Period.Width = 56
        '
        'MaxPeriod
        '
        Me.MaxPeriod.Text = "Max Period"
        Me.MaxPeriod.Width = 80
        '
        'Count
        '
        Me.Count.Text = "Count"
        Me.Count.Width = 88
        '
        'CalibrationHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 436)
        Me.Controls.Add(Me.exlvCalibrationHistory)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = Global.DorriRo.My.Resources.Resources.TabIcon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalibrationHistory"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calibration History"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.CtxMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents exlvCalibrationHistory As ExListBox.EXControls.EXListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbRollBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCompare As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbImportHistory As System.Windows.Forms.ToolStripButton
    Private WithEvents ID As System.Windows.Forms.ColumnHeader
    Private WithEvents Len As System.Windows.Forms.ColumnHeader
    Private WithEvents Dir As System.Windows.Forms.ColumnHeader
    Private WithEvents Type As System.Windows.Forms.ColumnHeader
    Private WithEvents Data As System.Windows.Forms.ColumnHeader
    Private WithEvents Period As System.Windows.Forms.ColumnHeader
    Friend WithEvents MaxPeriod As System.Windows.Forms.ColumnHeader
    Private WithEvents Count As System.Windows.Forms.ColumnHeader
    Private WithEvents CtxMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents CompareHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents RollBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbSaveCalibrationToFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveCalibrationToFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
