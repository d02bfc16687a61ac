<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OBD2Viewer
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
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.RunStopTs = New System.Windows.Forms.ToolStripButton()
        Me.IntervalTxt = New System.Windows.Forms.ToolStripTextBox()
        Me.tsRecLogCmd = New System.Windows.Forms.ToolStripButton()
        Me.OBDList = New ExListBox.EXControls.EXListView()
        Me.AddRowCmd = New System.Windows.Forms.Button()
        Me.RemRowCmd = New System.Windows.Forms.Button()
        Me.toolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.AutoSize = false
        Me.toolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RunStopTs, Me.IntervalTxt, Me.tsRecLogCmd})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(770, 44)
        Me.toolStrip1.Stretch = true
        Me.toolStrip1.TabIndex = 0
        Me.toolStrip1.Text = "toolStrip1"
        '
        'RunStopTs
        '
        Me.RunStopTs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RunStopTs.Image = Global.DorriRo.My.Resources.Resources.Play
        Me.RunStopTs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunStopTs.Name = "RunStopTs"
        Me.RunStopTs.Size = New System.Drawing.Size(28, 41)
        Me.RunStopTs.Text = "Run/Stop"
        '
        'IntervalTxt
        '
        Me.IntervalTxt.Name = "IntervalTxt"
        Me.IntervalTxt.Size = New System.Drawing.Size(100, 44)
        Me.IntervalTxt.Text = "100"
        '
        'tsRecLogCmd
        '
        Me.tsRecLogCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsRecLogCmd.Image = Global.DorriRo.My.Resources.Resources.Record
        Me.tsRecLogCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsRecLogCmd.Name = "tsRecLogCmd"
        Me.tsRecLogCmd.Size = New System.Drawing.Size(28, 41)
        Me.tsRecLogCmd.Text = "Record/Stop"
        AddHandler Me.tsRecLogCmd.Click, AddressOf Me.TsRecLogCmdClick
        '
        'OBDList
        '
        Me.OBDList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.OBDList.ControlPadding = 4
        Me.OBDList.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.OBDList.FullRowSelect = true
        Me.OBDList.GridLines = true
        Me.OBDList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.OBDList.Location = New System.Drawing.Point(36, 47)
        Me.OBDList.Name = "OBDList"
        Me.OBDList.OwnerDraw = true
        Me.OBDList.Size = New System.Drawing.Size(722, 327)
        Me.OBDList.TabIndex = 1
        Me.OBDList.UseCompatibleStateImageBehavior = false
        Me.OBDList.View = System.Windows.Forms.View.Details
        '
        'AddRowCmd
        '
        Me.AddRowCmd.Image = Global.DorriRo.My.Resources.Resources.Add
        Me.AddRowCmd.Location = New System.Drawing.Point(0, 42)
        Me.AddRowCmd.Name = "AddRowCmd"
        Me.AddRowCmd.Size = New System.Drawing.Size(30, 30)
        Me.AddRowCmd.TabIndex = 2
        Me.AddRowCmd.UseVisualStyleBackColor = true
        '
        'RemRowCmd
        '
        Me.RemRowCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.RemRowCmd.Location = New System.Drawing.Point(0, 78)
        Me.RemRowCmd.Name = "RemRowCmd"
        Me.RemRowCmd.Size = New System.Drawing.Size(30, 30)
        Me.RemRowCmd.TabIndex = 3
        Me.RemRowCmd.UseVisualStyleBackColor = true
        '
        'OBD2Viewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 386)
        Me.Controls.Add(Me.RemRowCmd)
        Me.Controls.Add(Me.AddRowCmd)
        Me.Controls.Add(Me.OBDList)
        Me.Controls.Add(Me.toolStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Name = "OBD2Viewer"
        Me.Text = "ODB2Viewer"
        AddHandler Me.FormClosing, AddressOf Me.OBD2ViewerFormClosing
        Me.toolStrip1.ResumeLayout(false)
        Me.toolStrip1.PerformLayout
        Me.ResumeLayout(false)
    End Sub
    Private tsRecLogCmd As System.Windows.Forms.ToolStripButton
    Private IntervalTxt As System.Windows.Forms.ToolStripTextBox
    Private WithEvents RunStopTs As System.Windows.Forms.ToolStripButton
    Private OBDList As ExListBox.EXControls.EXListView
    Private WithEvents RemRowCmd As System.Windows.Forms.Button
    Private WithEvents AddRowCmd As System.Windows.Forms.Button
    Private toolStrip1 As System.Windows.Forms.ToolStrip
End Class
