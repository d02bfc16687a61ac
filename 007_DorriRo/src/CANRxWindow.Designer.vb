<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANRxWindow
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
        components = New ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CANRxWindow))
        Me.TS = New System.Windows.Forms.ToolStrip
        Me.toolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.tsCANReset = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.TsRecCAN = New System.Windows.Forms.ToolStripButton
        Me.TsStopCAN = New System.Windows.Forms.ToolStripButton
        Me.tsConvertLogToCSV = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.CANConnectCmd = New System.Windows.Forms.ToolStripButton
        Me.tsSnapshot = New System.Windows.Forms.ToolStripButton
        Me.UpdateTmr = New System.Windows.Forms.Timer(Me.components)
        Me.CANlv = New DorriRo.FFListView
        Me.ID = New System.Windows.Forms.ColumnHeader
        Me.Len = New System.Windows.Forms.ColumnHeader
        Me.Dir = New System.Windows.Forms.ColumnHeader
        Me.Type = New System.Windows.Forms.ColumnHeader
        Me.Data = New System.Windows.Forms.ColumnHeader
        Me.Period = New System.Windows.Forms.ColumnHeader
        Me.MaxPeriod = New System.Windows.Forms.ColumnHeader
        Me.Count = New System.Windows.Forms.ColumnHeader
        Me.TS.SuspendLayout()
        Me.SuspendLayout()
        '
        'TS
        '
        Me.TS.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripButton1, Me.tsCANReset, Me.toolStripSeparator1, Me.TsRecCAN, Me.TsStopCAN, Me.tsConvertLogToCSV, Me.tsSnapshot, Me.toolStripSeparator2, Me.CANConnectCmd})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Size = New System.Drawing.Size(779, 31)
        Me.TS.TabIndex = 1
        Me.TS.Text = "toolStrip1"
        '
        'toolStripButton1
        '
        Me.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripButton1.Image = Global.DorriRo.My.Resources.Resources.ClearList
        Me.toolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripButton1.Name = "toolStripButton1"
        Me.toolStripButton1.Size = New System.Drawing.Size(28, 28)
        Me.toolStripButton1.Text = "Clear List"
        '
        'tsCANReset
        '
        Me.tsCANReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCANReset.Image = Global.DorriRo.My.Resources.Resources.CANReset
        Me.tsCANReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCANReset.Name = "tsCANReset"
        Me.tsCANReset.Size = New System.Drawing.Size(28, 28)
        Me.tsCANReset.Text = "Reset"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'TsRecCAN
        '
        Me.TsRecCAN.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsRecCAN.Image = Global.DorriRo.My.Resources.Resources.Record
        Me.TsRecCAN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsRecCAN.Name = "TsRecCAN"
        Me.TsRecCAN.Size = New System.Drawing.Size(28, 28)
        Me.TsRecCAN.Text = "Record"
        '
        'TsStopCAN
        '
        Me.TsStopCAN.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsStopCAN.Enabled = False
        Me.TsStopCAN.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.TsStopCAN.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsStopCAN.Name = "TsStopCAN"
        Me.TsStopCAN.Size = New System.Drawing.Size(28, 28)
        Me.TsStopCAN.Text = "Stop"
        '
        'tsConvertLogToCSV
        '
        Me.tsConvertLogToCSV.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsConvertLogToCSV.Image = Global.DorriRo.My.Resources.Resources.CSVFile
        Me.tsConvertLogToCSV.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsConvertLogToCSV.Name = "tsConvertLogToCSV"
        Me.tsConvertLogToCSV.Size = New System.Drawing.Size(28, 28)
        Me.tsConvertLogToCSV.Text = "Convert Log To CSV"
        Me.tsConvertLogToCSV.ToolTipText = "Convert Log To CSV"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'CANConnectCmd
        '
        Me.CANConnectCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CANConnectCmd.Image = Global.DorriRo.My.Resources.Resources.USBConn
        Me.CANConnectCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CANConnectCmd.Name = "CANConnectCmd"
        Me.CANConnectCmd.Size = New System.Drawing.Size(28, 28)
        Me.CANConnectCmd.Text = "Connect to Analyser"
        '
        'tsSnapshot
        '
        Me.tsSnapshot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSnapshot.Image = CType(resources.GetObject("tsSnapshot.Image"), System.Drawing.Image)
        Me.tsSnapshot.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSnapshot.Name = "tsSnapshot"
        Me.tsSnapshot.Size = New System.Drawing.Size(28, 28)
        Me.tsSnapshot.Text = "Take Snapshot"
        '
        'UpdateTmr
        '
        Me.UpdateTmr.Enabled = True
        Me.UpdateTmr.Interval = 250
        '
        'CANlv
        '
        Me.CANlv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ID, Me.Len, Me.Dir, Me.Type, Me.Data, Me.Period, Me.MaxPeriod, Me.Count})
        Me.CANlv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CANlv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CANlv.ForeColor = System.Drawing.SystemColors.InfoText
        Me.CANlv.Location = New System.Drawing.Point(0, 31)
        Me.CANlv.Name = "CANlv"
        Me.CANlv.Size = New System.Drawing.Size(779, 231)
        Me.CANlv.TabIndex = 0
        Me.CANlv.UseCompatibleStateImageBehavior = False
        Me.CANlv.View = System.Windows.Forms.View.Details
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
        'CANRxWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(779, 262)
        Me.Controls.Add(Me.CANlv)
        Me.Controls.Add(Me.TS)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = Global.DorriRo.My.Resources.Resources.CANBusIcon
        Me.Name = "CANRxWindow"
        Me.Text = "Received CAN Messages"
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents CANConnectCmd As ToolStripButton
    Private toolStripSeparator2 As ToolStripSeparator
    Private WithEvents TsStopCAN As ToolStripButton
    Private WithEvents TsRecCAN As ToolStripButton
    Private toolStripSeparator1 As ToolStripSeparator
    Private WithEvents tsCANReset As ToolStripButton
    Private WithEvents UpdateTmr As Timer
    Private WithEvents toolStripButton1 As ToolStripButton
    Private TS As ToolStrip
    Private Count As ColumnHeader
    Private Type As ColumnHeader
    Private Len As ColumnHeader
    Private Period As ColumnHeader
    Private Data As ColumnHeader
    Private ID As ColumnHeader
    Private WithEvents CANlv As FFListView
    Friend WithEvents MaxPeriod As System.Windows.Forms.ColumnHeader
    Private Dir As System.Windows.Forms.ColumnHeader
    Friend WithEvents tsConvertLogToCSV As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSnapshot As System.Windows.Forms.ToolStripButton
End Class
