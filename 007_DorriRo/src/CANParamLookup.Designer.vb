Partial Class CANParamLookup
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
				components.Dispose
			End if
		End if
		MyBase.Dispose(disposing)
	End Sub
	
	'Note: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
		Me.label1 = New System.Windows.Forms.Label()
		Me.FilterTxt = New System.Windows.Forms.TextBox()
		Me.CANParamLst = New System.Windows.Forms.ListBox()
		Me.OKCmd = New System.Windows.Forms.Button()
		Me.CancelCmd = New System.Windows.Forms.Button()
		Me.AddNewParamCmd = New System.Windows.Forms.Button()
		Me.SuspendLayout
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(13, 13)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(100, 23)
		Me.label1.TabIndex = 0
		Me.label1.Text = "Filter"
		'
		'FilterTxt
		'
		Me.FilterTxt.Anchor = CType(CType(((System.Windows.Forms.AnchorStyles.Top  _
					Or System.Windows.Forms.AnchorStyles.Left)  _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles),System.Windows.Forms.AnchorStyles)
		Me.FilterTxt.Location = New System.Drawing.Point(71, 13)
		Me.FilterTxt.Name = "FilterTxt"
		Me.FilterTxt.Size = New System.Drawing.Size(359, 20)
		Me.FilterTxt.TabIndex = 1
		AddHandler Me.FilterTxt.TextChanged, AddressOf Me.FilterTxtTextChanged
		'
		'CANParamLst
		'
		Me.CANParamLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
					Or System.Windows.Forms.AnchorStyles.Bottom)  _
					Or System.Windows.Forms.AnchorStyles.Left)  _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.CANParamLst.FormattingEnabled = true
		Me.CANParamLst.Location = New System.Drawing.Point(13, 40)
		Me.CANParamLst.Name = "CANParamLst"
		Me.CANParamLst.Size = New System.Drawing.Size(417, 277)
		Me.CANParamLst.TabIndex = 2
		'
		'OKCmd
		'
		Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.OKCmd.Image = My.Resources.Resources.OK
		Me.OKCmd.Location = New System.Drawing.Point(349, 328)
		Me.OKCmd.Name = "OKCmd"
		Me.OKCmd.Size = New System.Drawing.Size(81, 32)
		Me.OKCmd.TabIndex = 3
		Me.OKCmd.UseVisualStyleBackColor = true
		AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
		'
		'CancelCmd
		'
		Me.CancelCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelCmd.Image = My.Resources.Resources.Cancel
		Me.CancelCmd.Location = New System.Drawing.Point(262, 328)
		Me.CancelCmd.Name = "CancelCmd"
		Me.CancelCmd.Size = New System.Drawing.Size(81, 32)
		Me.CancelCmd.TabIndex = 3
		Me.CancelCmd.UseVisualStyleBackColor = true
		AddHandler Me.CancelCmd.Click, AddressOf Me.CancelCmdClick
		'
		'AddNewParamCmd
		'
		Me.AddNewParamCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
					Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.AddNewParamCmd.Image = My.Resources.Resources.Add
		Me.AddNewParamCmd.Location = New System.Drawing.Point(175, 328)
		Me.AddNewParamCmd.Name = "AddNewParamCmd"
		Me.AddNewParamCmd.Size = New System.Drawing.Size(81, 32)
		Me.AddNewParamCmd.TabIndex = 4
		Me.AddNewParamCmd.UseVisualStyleBackColor = true
		AddHandler Me.AddNewParamCmd.Click, AddressOf Me.AddNewParamCmdClick
		'
		'CANParamLookup
		'
		Me.AcceptButton = Me.OKCmd
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ControlDark
		Me.CancelButton = Me.CancelCmd
		Me.ClientSize = New System.Drawing.Size(442, 363)
		Me.Controls.Add(Me.AddNewParamCmd)
		Me.Controls.Add(Me.CancelCmd)
		Me.Controls.Add(Me.OKCmd)
		Me.Controls.Add(Me.CANParamLst)
		Me.Controls.Add(Me.FilterTxt)
		Me.Controls.Add(Me.label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "CANParamLookup"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Find Parameter"
		AddHandler Shown, AddressOf Me.CANParamLookupShown
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
	Private AddNewParamCmd As System.Windows.Forms.Button
	Private OKCmd As System.Windows.Forms.Button
	Private CancelCmd As System.Windows.Forms.Button
	Private CANParamLst As System.Windows.Forms.ListBox
	Private FilterTxt As System.Windows.Forms.TextBox
	Private label1 As System.Windows.Forms.Label
End Class
