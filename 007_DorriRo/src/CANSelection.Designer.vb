Partial Class CANSelection
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private Sub InitializeComponent()
		Me.groupBox1 = New System.Windows.Forms.GroupBox
		Me.CANAnalyserTV = New System.Windows.Forms.TreeView
		Me.OKCmd = New System.Windows.Forms.Button
		Me.CancelCmd = New System.Windows.Forms.Button
		Me.RefreshCmd = New System.Windows.Forms.Button
		Me.BaudCmb = New System.Windows.Forms.ComboBox
		Me.label1 = New System.Windows.Forms.Label
		Me.button1 = New System.Windows.Forms.Button
		Me.chkEnableRemoteDevices = New System.Windows.Forms.CheckBox
		Me.lblEnableRemoteDevices = New System.Windows.Forms.Label
		Me.groupBox1.SuspendLayout
		Me.SuspendLayout
		'
		'groupBox1
		'
		Me.groupBox1.Controls.Add(Me.CANAnalyserTV)
		Me.groupBox1.Location = New System.Drawing.Point(13, 13)
		Me.groupBox1.Name = "groupBox1"
		Me.groupBox1.Size = New System.Drawing.Size(490, 162)
		Me.groupBox1.TabIndex = 0
		Me.groupBox1.TabStop = false
		Me.groupBox1.Text = "Analysers"
		'
		'CANAnalyserTV
		'
		Me.CANAnalyserTV.Dock = System.Windows.Forms.DockStyle.Fill
		Me.CANAnalyserTV.Location = New System.Drawing.Point(3, 16)
		Me.CANAnalyserTV.Name = "CANAnalyserTV"
		Me.CANAnalyserTV.Size = New System.Drawing.Size(484, 143)
		Me.CANAnalyserTV.TabIndex = 0
		'
		'OKCmd
		'
		Me.OKCmd.Image = My.Resources.OK
		Me.OKCmd.Location = New System.Drawing.Point(462, 179)
		Me.OKCmd.Name = "OKCmd"
		Me.OKCmd.Size = New System.Drawing.Size(38, 38)
		Me.OKCmd.TabIndex = 1
		Me.OKCmd.UseVisualStyleBackColor = true
		'
		'CancelCmd
		'
		Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelCmd.Image = My.Resources.Cancel
		Me.CancelCmd.Location = New System.Drawing.Point(418, 179)
		Me.CancelCmd.Name = "CancelCmd"
		Me.CancelCmd.Size = New System.Drawing.Size(38, 38)
		Me.CancelCmd.TabIndex = 1
		Me.CancelCmd.UseVisualStyleBackColor = true
		'
		'RefreshCmd
		'
		Me.RefreshCmd.Image = My.Resources.Refresh
		Me.RefreshCmd.Location = New System.Drawing.Point(16, 179)
		Me.RefreshCmd.Name = "RefreshCmd"
		Me.RefreshCmd.Size = New System.Drawing.Size(38, 38)
		Me.RefreshCmd.TabIndex = 1
		Me.RefreshCmd.UseVisualStyleBackColor = true
		'
		'BaudCmb
		'
		Me.BaudCmb.FormattingEnabled = true
		Me.BaudCmb.Items.AddRange(New Object() {"2MBit/s", "1MBit/s", "500kBit/s", "250kBit/s", "125kBit/s"})
		Me.BaudCmb.Location = New System.Drawing.Point(261, 179)
		Me.BaudCmb.Name = "BaudCmb"
		Me.BaudCmb.Size = New System.Drawing.Size(93, 21)
		Me.BaudCmb.TabIndex = 2
		Me.BaudCmb.Text = "1MBit/s"
		'
		'label1
		'
		Me.label1.AutoSize = true
		Me.label1.Location = New System.Drawing.Point(172, 182)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(86, 13)
		Me.label1.TabIndex = 3
		Me.label1.Text = "CAN Baud Rate:"
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'button1
		'
		Me.button1.Image = My.Resources.Flash
		Me.button1.Location = New System.Drawing.Point(60, 179)
		Me.button1.Name = "button1"
		Me.button1.Size = New System.Drawing.Size(38, 38)
		Me.button1.TabIndex = 4
		Me.button1.UseVisualStyleBackColor = true
		'
		'chkEnableRemoteDevices
		'
		Me.chkEnableRemoteDevices.AutoSize = true
		Me.chkEnableRemoteDevices.Location = New System.Drawing.Point(303, 206)
		Me.chkEnableRemoteDevices.Name = "chkEnableRemoteDevices"
		Me.chkEnableRemoteDevices.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.chkEnableRemoteDevices.Size = New System.Drawing.Size(15, 14)
		Me.chkEnableRemoteDevices.TabIndex = 5
		Me.chkEnableRemoteDevices.UseVisualStyleBackColor = true
		'
		'lblEnableRemoteDevices
		'
		Me.lblEnableRemoteDevices.AutoSize = true
		Me.lblEnableRemoteDevices.Location = New System.Drawing.Point(172, 206)
		Me.lblEnableRemoteDevices.Name = "lblEnableRemoteDevices"
		Me.lblEnableRemoteDevices.Size = New System.Drawing.Size(125, 13)
		Me.lblEnableRemoteDevices.TabIndex = 6
		Me.lblEnableRemoteDevices.Text = "Enable Remote Devices:"
		'
		'CANSelection
		'
		Me.AcceptButton = Me.OKCmd
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ControlDark
		Me.CancelButton = Me.CancelCmd
		Me.ClientSize = New System.Drawing.Size(515, 227)
		Me.Controls.Add(Me.lblEnableRemoteDevices)
		Me.Controls.Add(Me.chkEnableRemoteDevices)
		Me.Controls.Add(Me.button1)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.BaudCmb)
		Me.Controls.Add(Me.RefreshCmd)
		Me.Controls.Add(Me.CancelCmd)
		Me.Controls.Add(Me.OKCmd)
		Me.Controls.Add(Me.groupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "CANSelection"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select comms device"
		Me.groupBox1.ResumeLayout(false)
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub

	Private WithEvents button1 As System.Windows.Forms.Button
	Private label1 As System.Windows.Forms.Label
	Private BaudCmb As System.Windows.Forms.ComboBox
	Private WithEvents RefreshCmd As System.Windows.Forms.Button
	Private WithEvents CancelCmd As System.Windows.Forms.Button
	Private WithEvents OKCmd As System.Windows.Forms.Button
	Private WithEvents CANAnalyserTV As System.Windows.Forms.TreeView
	Private groupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents chkEnableRemoteDevices As System.Windows.Forms.CheckBox
	Friend WithEvents lblEnableRemoteDevices As System.Windows.Forms.Label
End Class
