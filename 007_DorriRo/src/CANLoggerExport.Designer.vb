<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANLoggerExport
    Inherits System.Windows.Forms.Form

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

    Private Sub InitializeComponent()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.OpenMapCmd = New System.Windows.Forms.Button()
        Me.OpenLogCmd = New System.Windows.Forms.Button()
        Me.MapFileTxt = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.LogFileTxt = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.Export = New System.Windows.Forms.GroupBox()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.CSVProg = New JCS.Components.NeroBar()
        Me.StatLbl = New System.Windows.Forms.Label()
        Me.OutStatLbl = New System.Windows.Forms.Label()
        Me.groupBox1.SuspendLayout()
        Me.Export.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.OpenMapCmd)
        Me.groupBox1.Controls.Add(Me.OpenLogCmd)
        Me.groupBox1.Controls.Add(Me.MapFileTxt)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Controls.Add(Me.LogFileTxt)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Location = New System.Drawing.Point(3, 13)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(392, 100)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Log Setup"
        '
        'OpenMapCmd
        '
        Me.OpenMapCmd.Image = My.Resources.Resources.Open
        Me.OpenMapCmd.Location = New System.Drawing.Point(342, 56)
        Me.OpenMapCmd.Name = "OpenMapCmd"
        Me.OpenMapCmd.Size = New System.Drawing.Size(44, 31)
        Me.OpenMapCmd.TabIndex = 5
        Me.OpenMapCmd.UseVisualStyleBackColor = True
        AddHandler Me.OpenMapCmd.Click, AddressOf Me.OpenMapCmdClick
        '
        'OpenLogCmd
        '
        Me.OpenLogCmd.Image = My.Resources.Resources.Open
        Me.OpenLogCmd.Location = New System.Drawing.Point(342, 19)
        Me.OpenLogCmd.Name = "OpenLogCmd"
        Me.OpenLogCmd.Size = New System.Drawing.Size(44, 31)
        Me.OpenLogCmd.TabIndex = 4
        Me.OpenLogCmd.UseVisualStyleBackColor = True
        AddHandler Me.OpenLogCmd.Click, AddressOf Me.OpenLogCmdClick
        '
        'MapFileTxt
        '
        Me.MapFileTxt.Location = New System.Drawing.Point(80, 62)
        Me.MapFileTxt.Name = "MapFileTxt"
        Me.MapFileTxt.Size = New System.Drawing.Size(256, 20)
        Me.MapFileTxt.TabIndex = 3
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(9, 65)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(65, 23)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Map File"
        '
        'LogFileTxt
        '
        Me.LogFileTxt.Location = New System.Drawing.Point(80, 25)
        Me.LogFileTxt.Name = "LogFileTxt"
        Me.LogFileTxt.Size = New System.Drawing.Size(256, 20)
        Me.LogFileTxt.TabIndex = 1
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(9, 22)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(67, 23)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Log File"
        '
        'Export
        '
        Me.Export.Controls.Add(Me.OutStatLbl)
        Me.Export.Controls.Add(Me.CancelCmd)
        Me.Export.Controls.Add(Me.OKCmd)
        Me.Export.Controls.Add(Me.CSVProg)
        Me.Export.Controls.Add(Me.StatLbl)
        Me.Export.Location = New System.Drawing.Point(3, 120)
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(392, 118)
        Me.Export.TabIndex = 1
        Me.Export.TabStop = False
        Me.Export.Text = "Export Log"
        '
        'CancelCmd
        '
        Me.CancelCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelCmd.Image = My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(296, 68)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(42, 39)
        Me.CancelCmd.TabIndex = 6
        Me.CancelCmd.UseVisualStyleBackColor = True
        AddHandler Me.CancelCmd.Click, AddressOf Me.CancelCmdClick
        '
        'OKCmd
        '
        Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKCmd.Image = My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(344, 68)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(42, 39)
        Me.OKCmd.TabIndex = 5
        Me.OKCmd.UseVisualStyleBackColor = True
        AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
        '
        'CSVProg
        '
        Me.CSVProg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CSVProg.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.CSVProg.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.CSVProg.BackColor = System.Drawing.Color.Transparent
        Me.CSVProg.ColorChangeMode = JCS.Components.NeroBar.NeroBarColorChangeModes.MoveThroughSegments
        Me.CSVProg.DrawThresholds = False
        Me.CSVProg.Location = New System.Drawing.Point(10, 46)
        Me.CSVProg.Name = "CSVProg"
        Me.CSVProg.PercentageBasedOn = JCS.Components.NeroBar.NeroBarPercentageCalculationModes.NbpcmMaxValue
        Me.CSVProg.PercentageShow = True
        Me.CSVProg.Segment1Color = System.Drawing.Color.FromArgb((CInt((CByte(255)))), (CInt((CByte(65)))), (CInt((CByte(196)))), (CInt((CByte(220)))))
        Me.CSVProg.SegmentCount = JCS.Components.NeroBar.NeroBarSegments.One
        Me.CSVProg.Size = New System.Drawing.Size(376, 15)
        Me.CSVProg.TabIndex = 2
        Me.CSVProg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StatLbl
        '
        Me.StatLbl.Location = New System.Drawing.Point(10, 20)
        Me.StatLbl.Name = "StatLbl"
        Me.StatLbl.Size = New System.Drawing.Size(376, 23)
        Me.StatLbl.TabIndex = 0
        Me.StatLbl.Text = "Waiting to create log file"
        '
        'OutStatLbl
        '
        Me.OutStatLbl.Location = New System.Drawing.Point(10, 68)
        Me.OutStatLbl.Name = "OutStatLbl"
        Me.OutStatLbl.Size = New System.Drawing.Size(280, 39)
        Me.OutStatLbl.TabIndex = 7
        Me.OutStatLbl.Text = "Waiting to create log file"
        '
        'CANLoggerExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(407, 245)
        Me.Controls.Add(Me.Export)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = My.Resources.Resources.TabIcon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CANLoggerExport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CAN Logger Export"
        AddHandler Shown, AddressOf Me.CANLoggerExportShown
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.Export.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private OpenMapCmd As System.Windows.Forms.Button
    Private OpenLogCmd As System.Windows.Forms.Button
    Private MapFileTxt As System.Windows.Forms.TextBox
    Private label2 As System.Windows.Forms.Label
    Private LogFileTxt As System.Windows.Forms.TextBox
    Private label1 As System.Windows.Forms.Label
    Private Export As System.Windows.Forms.GroupBox
    Private OutStatLbl As System.Windows.Forms.Label
    Private CancelCmd As System.Windows.Forms.Button
    Private OKCmd As System.Windows.Forms.Button
    Private CSVProg As JCS.Components.NeroBar
    Private StatLbl As System.Windows.Forms.Label
End Class
