<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabForm_TimeGraphEdit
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
      Me.gbAvailableParameters = New System.Windows.Forms.GroupBox()
      Me.lstParamsChk = New System.Windows.Forms.CheckedListBox()
      Me.SelectMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
      Me.deselectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.selectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.txtGraphName = New System.Windows.Forms.TextBox()
      Me.lblGraphName = New System.Windows.Forms.Label()
      Me.lblType = New System.Windows.Forms.Label()
      Me.cmbGraphType = New System.Windows.Forms.ComboBox()
      Me.cmbTimespan = New System.Windows.Forms.ComboBox()
      Me.lblTimespan = New System.Windows.Forms.Label()
      Me.OKCmd = New System.Windows.Forms.Button()
      Me.CancelCmd = New System.Windows.Forms.Button()
      Me.gbAvailableParameters.SuspendLayout()
      Me.SelectMenu.SuspendLayout()
      Me.SuspendLayout()
      '
      'gbAvailableParameters
      '
      Me.gbAvailableParameters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
      Me.gbAvailableParameters.Controls.Add(Me.lstParamsChk)
      Me.gbAvailableParameters.Location = New System.Drawing.Point(15, 92)
      Me.gbAvailableParameters.Name = "gbAvailableParameters"
      Me.gbAvailableParameters.Size = New System.Drawing.Size(302, 234)
      Me.gbAvailableParameters.TabIndex = 1
      Me.gbAvailableParameters.TabStop = False
      Me.gbAvailableParameters.Text = "Available Parameters"
      '
      'lstParamsChk
      '
      Me.lstParamsChk.CheckOnClick = True
      Me.lstParamsChk.ContextMenuStrip = Me.SelectMenu
      Me.lstParamsChk.Dock = System.Windows.Forms.DockStyle.Fill
      Me.lstParamsChk.FormattingEnabled = True
      Me.lstParamsChk.Location = New System.Drawing.Point(3, 16)
      Me.lstParamsChk.Name = "lstParamsChk"
      Me.lstParamsChk.Size = New System.Drawing.Size(296, 215)
      Me.lstParamsChk.TabIndex = 0
      '
      'SelectMenu
      '
      Me.SelectMenu.ImageScalingSize = New System.Drawing.Size(24, 24)
      Me.SelectMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.deselectAllToolStripMenuItem, Me.selectAllToolStripMenuItem})
      Me.SelectMenu.Name = "SelectMenu"
      Me.SelectMenu.Size = New System.Drawing.Size(142, 64)
      '
      'deselectAllToolStripMenuItem
      '
      Me.deselectAllToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.SelectNone
      Me.deselectAllToolStripMenuItem.Name = "deselectAllToolStripMenuItem"
      Me.deselectAllToolStripMenuItem.Size = New System.Drawing.Size(141, 30)
      Me.deselectAllToolStripMenuItem.Text = "Deselect all"
      '
      'selectAllToolStripMenuItem
      '
      Me.selectAllToolStripMenuItem.Image = Global.DorriRo.My.Resources.Resources.SelectAll
      Me.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem"
      Me.selectAllToolStripMenuItem.Size = New System.Drawing.Size(141, 30)
      Me.selectAllToolStripMenuItem.Text = "Select all"
      '
      'txtGraphName
      '
      Me.txtGraphName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtGraphName.Location = New System.Drawing.Point(88, 12)
      Me.txtGraphName.Name = "txtGraphName"
      Me.txtGraphName.Size = New System.Drawing.Size(155, 20)
      Me.txtGraphName.TabIndex = 7
      Me.txtGraphName.Text = "New Time Graph 1"
      '
      'lblGraphName
      '
      Me.lblGraphName.AutoSize = True
      Me.lblGraphName.Location = New System.Drawing.Point(12, 15)
      Me.lblGraphName.Name = "lblGraphName"
      Me.lblGraphName.Size = New System.Drawing.Size(70, 13)
      Me.lblGraphName.TabIndex = 8
      Me.lblGraphName.Text = "Graph Name:"
      '
      'lblType
      '
      Me.lblType.AutoSize = True
      Me.lblType.Location = New System.Drawing.Point(48, 41)
      Me.lblType.Name = "lblType"
      Me.lblType.Size = New System.Drawing.Size(34, 13)
      Me.lblType.TabIndex = 9
      Me.lblType.Text = "Type:"
      '
      'cmbGraphType
      '
      Me.cmbGraphType.FormattingEnabled = True
      Me.cmbGraphType.Location = New System.Drawing.Point(88, 38)
      Me.cmbGraphType.Name = "cmbGraphType"
      Me.cmbGraphType.Size = New System.Drawing.Size(155, 21)
      Me.cmbGraphType.TabIndex = 10
      '
      'cmbTimespan
      '
      Me.cmbTimespan.FormattingEnabled = True
      Me.cmbTimespan.Location = New System.Drawing.Point(88, 65)
      Me.cmbTimespan.Name = "cmbTimespan"
      Me.cmbTimespan.Size = New System.Drawing.Size(155, 21)
      Me.cmbTimespan.TabIndex = 11
      '
      'lblTimespan
      '
      Me.lblTimespan.AutoSize = True
      Me.lblTimespan.Location = New System.Drawing.Point(26, 68)
      Me.lblTimespan.Name = "lblTimespan"
      Me.lblTimespan.Size = New System.Drawing.Size(56, 13)
      Me.lblTimespan.TabIndex = 12
      Me.lblTimespan.Text = "Timespan:"
      '
      'OKCmd
      '
      Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
      Me.OKCmd.Location = New System.Drawing.Point(239, 332)
      Me.OKCmd.Name = "OKCmd"
      Me.OKCmd.Size = New System.Drawing.Size(75, 36)
      Me.OKCmd.TabIndex = 14
      Me.OKCmd.UseVisualStyleBackColor = True
      '
      'CancelCmd
      '
      Me.CancelCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
      Me.CancelCmd.Location = New System.Drawing.Point(158, 332)
      Me.CancelCmd.Name = "CancelCmd"
      Me.CancelCmd.Size = New System.Drawing.Size(75, 36)
      Me.CancelCmd.TabIndex = 13
      Me.CancelCmd.UseVisualStyleBackColor = True
      '
      'TabForm_TimeGraphEdit
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(326, 378)
      Me.Controls.Add(Me.OKCmd)
      Me.Controls.Add(Me.CancelCmd)
      Me.Controls.Add(Me.lblTimespan)
      Me.Controls.Add(Me.cmbTimespan)
      Me.Controls.Add(Me.cmbGraphType)
      Me.Controls.Add(Me.lblType)
      Me.Controls.Add(Me.lblGraphName)
      Me.Controls.Add(Me.txtGraphName)
      Me.Controls.Add(Me.gbAvailableParameters)
      Me.Name = "TabForm_TimeGraphEdit"
      Me.Text = "TabForm_TimeGraphEdit"
      Me.gbAvailableParameters.ResumeLayout(False)
      Me.SelectMenu.ResumeLayout(False)
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
    Private WithEvents gbAvailableParameters As System.Windows.Forms.GroupBox
    Private WithEvents lstParamsChk As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtGraphName As System.Windows.Forms.TextBox
    Friend WithEvents lblGraphName As System.Windows.Forms.Label
    Private WithEvents SelectMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents deselectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents selectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cmbGraphType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTimespan As System.Windows.Forms.ComboBox
    Friend WithEvents lblTimespan As System.Windows.Forms.Label
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Private WithEvents CancelCmd As System.Windows.Forms.Button
End Class
