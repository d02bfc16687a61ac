<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SerialNumber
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
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.NewSNumtxt = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OKCmd
        '
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(100, 61)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(38, 23)
        Me.OKCmd.TabIndex = 6
        Me.OKCmd.UseVisualStyleBackColor = True
        AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
        '
        'NewSNumtxt
        '
        Me.NewSNumtxt.Location = New System.Drawing.Point(12, 35)
        Me.NewSNumtxt.Name = "NewSNumtxt"
        Me.NewSNumtxt.Size = New System.Drawing.Size(126, 20)
        Me.NewSNumtxt.TabIndex = 5
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(12, 9)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(260, 23)
        Me.label1.TabIndex = 4
        Me.label1.Text = "Enter new serial number"
        '
        'CancelCmd
        '
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Delete
        Me.CancelCmd.Location = New System.Drawing.Point(55, 61)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(39, 23)
        Me.CancelCmd.TabIndex = 7
        Me.CancelCmd.UseVisualStyleBackColor = True
        AddHandler Me.CancelCmd.Click, AddressOf Me.CancelCmdClick
        '
        'SerialNumber
        '
        Me.AcceptButton = Me.OKCmd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(150, 99)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.NewSNumtxt)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.CancelCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SerialNumber"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SerialNumber"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private NewSNumtxt As System.Windows.Forms.TextBox
    Private CancelCmd As System.Windows.Forms.Button
    Private label1 As System.Windows.Forms.Label
    Private OKCmd As System.Windows.Forms.Button

End Class
