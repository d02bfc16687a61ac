Partial Class MRAMProgress
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	
	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
        Me.label1 = New System.Windows.Forms.Label
        Me.CancelCmd = New System.Windows.Forms.Button
        Me.StatLbl = New System.Windows.Forms.Label
        Me.myPB1 = New JCS.Components.NeroBar
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(12, 9)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(340, 23)
        Me.label1.TabIndex = 0
        Me.label1.Text = "Downloading MRAM please wait...."
        '
        'CancelCmd
        '
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(307, 66)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(44, 34)
        Me.CancelCmd.TabIndex = 2
        Me.CancelCmd.UseVisualStyleBackColor = True
        AddHandler Me.CancelCmd.Click, AddressOf Me.CancelCmdClick
        '
        'StatLbl
        '
        Me.StatLbl.Location = New System.Drawing.Point(13, 66)
        Me.StatLbl.Name = "StatLbl"
        Me.StatLbl.Size = New System.Drawing.Size(288, 23)
        Me.StatLbl.TabIndex = 3
        '
        'myPB1
        '
        Me.myPB1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.myPB1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.myPB1.BackColor = System.Drawing.Color.Transparent
        Me.myPB1.ColorChangeMode = JCS.Components.NeroBar.NeroBarColorChangeModes.AllSegments
        Me.myPB1.Location = New System.Drawing.Point(13, 35)
        Me.myPB1.Name = "myPB1"
        Me.myPB1.PercentageBasedOn = JCS.Components.NeroBar.NeroBarPercentageCalculationModes.NbpcmMaxValue
        Me.myPB1.Segment1Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.myPB1.SegmentCount = JCS.Components.NeroBar.NeroBarSegments.One
        Me.myPB1.Size = New System.Drawing.Size(338, 23)
        Me.myPB1.TabIndex = 4
        Me.myPB1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MRAMProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 112)
        Me.ControlBox = False
        Me.Controls.Add(Me.myPB1)
        Me.Controls.Add(Me.StatLbl)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "MRAMProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Progress"
        Me.ResumeLayout(False)

    End Sub
	Private StatLbl As System.Windows.Forms.Label
	Private CancelCmd As System.Windows.Forms.Button
	Private myPB1 As JCS.Components.NeroBar
	Private label1 As System.Windows.Forms.Label
End Class
