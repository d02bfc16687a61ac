Partial Class CANBootLoader
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Private USBConnChk As System.Windows.Forms.CheckBox
    Private timer1 As System.Windows.Forms.Timer
    Private neroBar1 As JCS.Components.NeroBar
    Private RecoverChk As System.Windows.Forms.CheckBox
    Private PathTxt As System.Windows.Forms.TextBox
    Private button3 As System.Windows.Forms.Button
    Private button2 As System.Windows.Forms.Button
    Private button1 As System.Windows.Forms.Button
    Private label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Dispose
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Initialize Component
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.label1 = New System.Windows.Forms.Label()
        Me.button1 = New System.Windows.Forms.Button()
        Me.PathTxt = New System.Windows.Forms.TextBox()
        Me.button2 = New System.Windows.Forms.Button()
        Me.button3 = New System.Windows.Forms.Button()
        Me.RecoverChk = New System.Windows.Forms.CheckBox()
        Me.neroBar1 = New JCS.Components.NeroBar()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.USBConnChk = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(6, 14)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(72, 18)
        Me.label1.TabIndex = 1
        Me.label1.Text = "Filename"
        '
        'button1
        '
        Me.button1.Image = Resources.Open
        Me.button1.Location = New System.Drawing.Point(330, 6)
        Me.button1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(32, 32)
        Me.button1.TabIndex = 2
        Me.button1.UseVisualStyleBackColor = True
        AddHandler Me.button1.Click, AddressOf Me.BrowseCmdClick
        '
        'PathTxt
        '
        Me.PathTxt.Location = New System.Drawing.Point(84, 11)
        Me.PathTxt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PathTxt.Name = "PathTxt"
        Me.PathTxt.Size = New System.Drawing.Size(240, 21)
        Me.PathTxt.TabIndex = 3
        '
        'button2
        '
        Me.button2.Image = Resources.Burn
        Me.button2.Location = New System.Drawing.Point(276, 67)
        Me.button2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.button2.Name = "button2"
        Me.button2.Size = New System.Drawing.Size(40, 40)
        Me.button2.TabIndex = 7
        Me.button2.UseVisualStyleBackColor = True
        AddHandler Me.button2.Click, AddressOf Me.FlashCmdClick
        '
        'button3
        '
        Me.button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.button3.Image = Resources.Cancel
        Me.button3.Location = New System.Drawing.Point(322, 66)
        Me.button3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.button3.Name = "button3"
        Me.button3.Size = New System.Drawing.Size(40, 40)
        Me.button3.TabIndex = 8
        Me.button3.UseVisualStyleBackColor = True
        AddHandler Me.button3.Click, AddressOf Me.CancelCmdClick
        '
        'RecoverChk
        '
        Me.RecoverChk.Location = New System.Drawing.Point(13, 85)
        Me.RecoverChk.Name = "RecoverChk"
        Me.RecoverChk.Size = New System.Drawing.Size(168, 24)
        Me.RecoverChk.TabIndex = 9
        Me.RecoverChk.Text = "Attempt Recovery Flash"
        Me.RecoverChk.UseVisualStyleBackColor = True
        '
        'neroBar1
        '
        Me.neroBar1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.neroBar1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.neroBar1.BackColor = System.Drawing.Color.Transparent
        Me.neroBar1.DrawThresholds = False
        Me.neroBar1.Location = New System.Drawing.Point(13, 43)
        Me.neroBar1.Name = "neroBar1"
        Me.neroBar1.PercentageBasedOn = JCS.Components.NeroBar.NeroBarPercentageCalculationModes.NbpcmMaxValue
        Me.neroBar1.PercentageShow = True
        Me.neroBar1.Segment1Color = System.Drawing.Color.FromArgb(255, 65, 196, 220)
        Me.neroBar1.SegmentCount = JCS.Components.NeroBar.NeroBarSegments.One
        Me.neroBar1.Size = New System.Drawing.Size(349, 18)
        Me.neroBar1.TabIndex = 12
        Me.neroBar1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'timer1
        '
        AddHandler Me.timer1.Tick, AddressOf Me.Timer1Tick
        '
        'USBConnChk
        '
        Me.USBConnChk.Location = New System.Drawing.Point(13, 66)
        Me.USBConnChk.Name = "USBConnChk"
        Me.USBConnChk.Size = New System.Drawing.Size(168, 24)
        Me.USBConnChk.TabIndex = 13
        Me.USBConnChk.Text = "USB Connection"
        Me.USBConnChk.UseVisualStyleBackColor = True
        AddHandler Me.USBConnChk.CheckedChanged, AddressOf Me.USBConnChkCheckedChanged
        '
        'CANBootLoader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CancelButton = Me.button3
        Me.ClientSize = New System.Drawing.Size(369, 114)
        Me.Controls.Add(Me.USBConnChk)
        Me.Controls.Add(Me.neroBar1)
        Me.Controls.Add(Me.RecoverChk)
        Me.Controls.Add(Me.button3)
        Me.Controls.Add(Me.button2)
        Me.Controls.Add(Me.PathTxt)
        Me.Controls.Add(Me.button1)
        Me.Controls.Add(Me.label1)
        Me.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CANBootLoader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Firmware Upgrade"
        AddHandler Me.FormClosing, AddressOf Me.CANBootLoaderFormClosing
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
