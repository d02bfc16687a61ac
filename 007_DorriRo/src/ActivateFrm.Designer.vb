Partial Class ActivateFrm
    Inherits System.Windows.Forms.Form
	
	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
    Private CodeTxt As System.Windows.Forms.TextBox

    Private OKCmd As System.Windows.Forms.Button
    Private CancelCmd As System.Windows.Forms.Button

    Private label1 As System.Windows.Forms.Label
    Private pictureBox1 As System.Windows.Forms.PictureBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.CodeTxt = New System.Windows.Forms.TextBox()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pictureBox1
        '
        Me.pictureBox1.Image = Global.DorriRo.My.Resources.Resources.IxbedorLogo
        Me.pictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(270, 51)
        Me.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pictureBox1.TabIndex = 0
        Me.pictureBox1.TabStop = False
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(12, 70)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(270, 23)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Enter Activation Code"
        '
        'CodeTxt
        '
        Me.CodeTxt.Location = New System.Drawing.Point(13, 97)
        Me.CodeTxt.Name = "CodeTxt"
        Me.CodeTxt.Size = New System.Drawing.Size(269, 20)
        Me.CodeTxt.TabIndex = 2
        '
        'CancelCmd
        '
        Me.CancelCmd.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(114, 123)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(81, 29)
        Me.CancelCmd.TabIndex = 5
        Me.CancelCmd.UseVisualStyleBackColor = True
        AddHandler Me.CancelCmd.Click, AddressOf Me.CancelCmdClick
        '
        'OKCmd
        '
        Me.OKCmd.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(201, 123)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(81, 29)
        Me.OKCmd.TabIndex = 4
        Me.OKCmd.UseVisualStyleBackColor = True
        AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
        '
        'ActivateFrm
        '
        Me.AcceptButton = Me.OKCmd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(298, 164)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.CodeTxt)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.pictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ActivateFrm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activate iFace Options"
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
