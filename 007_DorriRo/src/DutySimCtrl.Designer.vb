Partial Class DutySim
	Inherits WeifenLuo.WinFormsUI.Docking.DockContent

	'Form reemplaza a Dispose para limpiar la lista de componentes.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Requerido por el Diseñador de Windows Forms
	Private components As System.ComponentModel.IContainer

	'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
	'Se puede modificar usando el Diseñador de Windows Forms.  
	'No lo modifique con el editor de código.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SimOptGrp = New System.Windows.Forms.GroupBox
        Me.StateLbl = New System.Windows.Forms.Label
        Me.ChargeCmd = New System.Windows.Forms.Button
        Me.DutyPrctTxt = New System.Windows.Forms.TextBox
        Me.label1 = New System.Windows.Forms.Label
        Me.SysPresLbl = New System.Windows.Forms.Label
        Me.SimGrp = New System.Windows.Forms.GroupBox
        Me.SimChk = New System.Windows.Forms.CheckBox
        Me.ReadTmr = New System.Windows.Forms.Timer(Me.components)
        Me.SimOptGrp.SuspendLayout()
        Me.SimGrp.SuspendLayout()
        Me.SuspendLayout()
        '
        'SimOptGrp
        '
        Me.SimOptGrp.Controls.Add(Me.StateLbl)
        Me.SimOptGrp.Controls.Add(Me.ChargeCmd)
        Me.SimOptGrp.Controls.Add(Me.DutyPrctTxt)
        Me.SimOptGrp.Controls.Add(Me.label1)
        Me.SimOptGrp.Controls.Add(Me.SysPresLbl)
        Me.SimOptGrp.Location = New System.Drawing.Point(13, 13)
        Me.SimOptGrp.Name = "SimOptGrp"
        Me.SimOptGrp.Size = New System.Drawing.Size(207, 120)
        Me.SimOptGrp.TabIndex = 0
        Me.SimOptGrp.TabStop = False
        Me.SimOptGrp.Text = "Simulation Info"
        '
        'StateLbl
        '
        Me.StateLbl.Location = New System.Drawing.Point(8, 91)
        Me.StateLbl.Name = "StateLbl"
        Me.StateLbl.Size = New System.Drawing.Size(193, 23)
        Me.StateLbl.TabIndex = 8
        Me.StateLbl.Text = "State:  Idle"
        '
        'ChargeCmd
        '
        Me.ChargeCmd.Location = New System.Drawing.Point(6, 65)
        Me.ChargeCmd.Name = "ChargeCmd"
        Me.ChargeCmd.Size = New System.Drawing.Size(195, 23)
        Me.ChargeCmd.TabIndex = 7
        Me.ChargeCmd.Text = "Charge"
        Me.ChargeCmd.UseVisualStyleBackColor = True
        AddHandler Me.ChargeCmd.Click, AddressOf Me.ChargeCmdClick
        '
        'DutyPrctTxt
        '
        Me.DutyPrctTxt.Location = New System.Drawing.Point(58, 39)
        Me.DutyPrctTxt.Name = "DutyPrctTxt"
        Me.DutyPrctTxt.Size = New System.Drawing.Size(143, 20)
        Me.DutyPrctTxt.TabIndex = 6
        Me.DutyPrctTxt.Text = "40"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 39)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(43, 23)
        Me.label1.TabIndex = 5
        Me.label1.Text = "Duty:"
        '
        'SysPresLbl
        '
        Me.SysPresLbl.Location = New System.Drawing.Point(6, 16)
        Me.SysPresLbl.Name = "SysPresLbl"
        Me.SysPresLbl.Size = New System.Drawing.Size(195, 23)
        Me.SysPresLbl.TabIndex = 1
        Me.SysPresLbl.Text = "Sys Pressure"
        '
        'SimGrp
        '
        Me.SimGrp.Controls.Add(Me.SimChk)
        Me.SimGrp.Location = New System.Drawing.Point(12, 139)
        Me.SimGrp.Name = "SimGrp"
        Me.SimGrp.Size = New System.Drawing.Size(208, 56)
        Me.SimGrp.TabIndex = 5
        Me.SimGrp.TabStop = False
        Me.SimGrp.Text = "Simulate"
        '
        'SimChk
        '
        Me.SimChk.Appearance = System.Windows.Forms.Appearance.Button
        Me.SimChk.Location = New System.Drawing.Point(7, 20)
        Me.SimChk.Name = "SimChk"
        Me.SimChk.Size = New System.Drawing.Size(185, 24)
        Me.SimChk.TabIndex = 0
        Me.SimChk.Text = "Simulate"
        Me.SimChk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SimChk.UseVisualStyleBackColor = True
        AddHandler Me.SimChk.CheckedChanged, AddressOf Me.SimChkCheckedChanged
        '
        'ReadTmr
        '
        Me.ReadTmr.Enabled = True
        Me.ReadTmr.Interval = 50
        AddHandler Me.ReadTmr.Tick, AddressOf Me.ReadTmrTick
        '
        'DutySim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(226, 202)
        Me.Controls.Add(Me.SimGrp)
        Me.Controls.Add(Me.SimOptGrp)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.HideOnClose = True
        Me.MaximizeBox = False
        Me.Name = "DutySim"
        Me.Text = "Duty Simulation"
        AddHandler Me.FormClosing, AddressOf Me.DutySimFormClosing
        Me.SimOptGrp.ResumeLayout(False)
        Me.SimOptGrp.PerformLayout()
        Me.SimGrp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Private SimGrp As System.Windows.Forms.GroupBox
	Private SimChk As System.Windows.Forms.CheckBox
	Private SysPresLbl As System.Windows.Forms.Label
	Private label1 As System.Windows.Forms.Label
	Private DutyPrctTxt As System.Windows.Forms.TextBox
	Private ChargeCmd As System.Windows.Forms.Button
	Private StateLbl As System.Windows.Forms.Label
	Private ReadTmr As System.Windows.Forms.Timer
	Private SimOptGrp As System.Windows.Forms.GroupBox

End Class
