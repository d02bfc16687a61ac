<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SignoffSetup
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

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SignOffTs = New System.Windows.Forms.ToolStrip()
        Me.NewSetupCmd = New System.Windows.Forms.ToolStripButton()
        Me.OpenSetupCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsSaveCmd = New System.Windows.Forms.ToolStripButton()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.SetupExList = New ExListBox.EXControls.EXListView()
        Me.RemRowCmd = New System.Windows.Forms.Button()
        Me.AddRowCmd = New System.Windows.Forms.Button()
        Me.SignOffTs.SuspendLayout()
        Me.SuspendLayout()
        '
        'SignOffTs
        '
        Me.SignOffTs.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.SignOffTs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSetupCmd, Me.OpenSetupCmd, Me.TsSaveCmd})
        Me.SignOffTs.Location = New System.Drawing.Point(0, 0)
        Me.SignOffTs.Name = "SignOffTs"
        Me.SignOffTs.Size = New System.Drawing.Size(830, 31)
        Me.SignOffTs.TabIndex = 0
        Me.SignOffTs.Text = "SignOffTS"
        '
        'NewSetupCmd
        '
        Me.NewSetupCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewSetupCmd.Image = Global.DorriRo.My.Resources.Resources._New
        Me.NewSetupCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewSetupCmd.Name = "NewSetupCmd"
        Me.NewSetupCmd.Size = New System.Drawing.Size(28, 28)
        Me.NewSetupCmd.Text = "New Setup"
        '
        'OpenSetupCmd
        '
        Me.OpenSetupCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenSetupCmd.Image = Global.DorriRo.My.Resources.Resources._Goto
        Me.OpenSetupCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenSetupCmd.Name = "OpenSetupCmd"
        Me.OpenSetupCmd.Size = New System.Drawing.Size(28, 28)
        Me.OpenSetupCmd.Text = "Open Setup"
        '
        'TsSaveCmd
        '
        Me.TsSaveCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsSaveCmd.Image = Global.DorriRo.My.Resources.Resources.Save
        Me.TsSaveCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsSaveCmd.Name = "TsSaveCmd"
        Me.TsSaveCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsSaveCmd.Text = "Save Setup"
        '
        'OKCmd
        '
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(743, 382)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(75, 36)
        Me.OKCmd.TabIndex = 7
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'CancelCmd
        '
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(662, 382)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(75, 36)
        Me.CancelCmd.TabIndex = 8
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'SetupExList
        '
        Me.SetupExList.ControlPadding = 4
        Me.SetupExList.FullRowSelect = True
        Me.SetupExList.GridLines = True
        Me.SetupExList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.SetupExList.LabelEdit = True
        Me.SetupExList.Location = New System.Drawing.Point(48, 34)
        Me.SetupExList.Name = "SetupExList"
        Me.SetupExList.OwnerDraw = True
        Me.SetupExList.Size = New System.Drawing.Size(770, 342)
        Me.SetupExList.TabIndex = 9
        Me.SetupExList.UseCompatibleStateImageBehavior = False
        Me.SetupExList.View = System.Windows.Forms.View.Details
        '
        'RemRowCmd
        '
        Me.RemRowCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.RemRowCmd.Location = New System.Drawing.Point(12, 79)
        Me.RemRowCmd.Name = "RemRowCmd"
        Me.RemRowCmd.Size = New System.Drawing.Size(30, 30)
        Me.RemRowCmd.TabIndex = 11
        Me.RemRowCmd.UseVisualStyleBackColor = True
        '
        'AddRowCmd
        '
        Me.AddRowCmd.Image = Global.DorriRo.My.Resources.Resources.Add
        Me.AddRowCmd.Location = New System.Drawing.Point(12, 43)
        Me.AddRowCmd.Name = "AddRowCmd"
        Me.AddRowCmd.Size = New System.Drawing.Size(30, 30)
        Me.AddRowCmd.TabIndex = 10
        Me.AddRowCmd.UseVisualStyleBackColor = True
        '
        'SignoffSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 430)
        Me.Controls.Add(Me.RemRowCmd)
        Me.Controls.Add(Me.AddRowCmd)
        Me.Controls.Add(Me.SetupExList)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.SignOffTs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SignoffSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SignoffSetup"
        Me.SignOffTs.ResumeLayout(False)
        Me.SignOffTs.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SignOffTs As System.Windows.Forms.ToolStrip
    Friend WithEvents NewSetupCmd As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenSetupCmd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TsSaveCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Private WithEvents CancelCmd As System.Windows.Forms.Button
    Friend WithEvents SetupExList As ExListBox.EXControls.EXListView
    Private WithEvents RemRowCmd As System.Windows.Forms.Button
    Private WithEvents AddRowCmd As System.Windows.Forms.Button
End Class
