<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabName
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label1 = New System.Windows.Forms.Label()
        Me.NewTabNameTxt = New System.Windows.Forms.TextBox()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(14, 11)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(341, 28)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Enter new name for tab page"
        '
        'NewTabNameTxt
        '
        Me.NewTabNameTxt.Location = New System.Drawing.Point(14, 44)
        Me.NewTabNameTxt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NewTabNameTxt.Name = "NewTabNameTxt"
        Me.NewTabNameTxt.Size = New System.Drawing.Size(166, 21)
        Me.NewTabNameTxt.TabIndex = 1
        '
        'OKCmd
        '
        Me.OKCmd.Image = My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(135, 78)
        Me.OKCmd.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(44, 38)
        Me.OKCmd.TabIndex = 2
        Me.OKCmd.UseVisualStyleBackColor = True
        AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
        '
        'CancelCmd
        '
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = My.Resources.Resources.Delete
        Me.CancelCmd.Location = New System.Drawing.Point(85, 78)
        Me.CancelCmd.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(45, 28)
        Me.CancelCmd.TabIndex = 3
        Me.CancelCmd.UseVisualStyleBackColor = True
        AddHandler Me.CancelCmd.Click, AddressOf Me.CancelCmdClick
        '
        'TabName
        '
        Me.AcceptButton = Me.OKCmd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(195, 123)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.NewTabNameTxt)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.CancelCmd)
        Me.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TabName"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TabName"
        AddHandler Me.Shown, AddressOf Me.TabNameShown
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private CancelCmd As System.Windows.Forms.Button
    Private NewTabNameTxt As System.Windows.Forms.TextBox
    Private OKCmd As System.Windows.Forms.Button
    Private label1 As System.Windows.Forms.Label
End Class
