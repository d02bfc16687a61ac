Partial Class Simple_CAN_Send
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TsSendMsg = New System.Windows.Forms.ToolStripButton()
        Me.TsGoStop = New System.Windows.Forms.ToolStripButton()
        Me.WarnTsLabel = New System.Windows.Forms.ToolStripLabel()
        Me.RunTmr = New System.Windows.Forms.Timer(Me.components)
        Me.CANIDTxt = New System.Windows.Forms.TextBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.CANDLCTxt = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.Data1Txt = New System.Windows.Forms.TextBox()
        Me.Data2Txt = New System.Windows.Forms.TextBox()
        Me.Data3Txt = New System.Windows.Forms.TextBox()
        Me.Data4Txt = New System.Windows.Forms.TextBox()
        Me.Data5Txt = New System.Windows.Forms.TextBox()
        Me.Data6Txt = New System.Windows.Forms.TextBox()
        Me.Data7Txt = New System.Windows.Forms.TextBox()
        Me.Data8Txt = New System.Windows.Forms.TextBox()
        Me.ExtIDChk = New System.Windows.Forms.CheckBox()
        Me.toolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsSendMsg, Me.TsGoStop, Me.WarnTsLabel})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(474, 25)
        Me.toolStrip1.TabIndex = 0
        Me.toolStrip1.Text = "toolStrip1"
        '
        'TsSendMsg
        '
        Me.TsSendMsg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsSendMsg.Image = Global.DorriRo.My.Resources.Resources.Send
        Me.TsSendMsg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsSendMsg.Name = "TsSendMsg"
        Me.TsSendMsg.Size = New System.Drawing.Size(23, 22)
        Me.TsSendMsg.Text = "Send Message"
        AddHandler Me.TsSendMsg.Click, AddressOf Me.TsSendMsgClick
        '
        'TsGoStop
        '
        Me.TsGoStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsGoStop.Image = Global.DorriRo.My.Resources.Resources.Play
        Me.TsGoStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsGoStop.Name = "TsGoStop"
        Me.TsGoStop.Size = New System.Drawing.Size(23, 22)
        Me.TsGoStop.Text = "Start Stop Repeat"
        AddHandler Me.TsGoStop.Click, AddressOf Me.TsGoStopClick
        '
        'WarnTsLabel
        '
        Me.WarnTsLabel.Image = Global.DorriRo.My.Resources.Resources.Warning
        Me.WarnTsLabel.Name = "WarnTsLabel"
        Me.WarnTsLabel.Size = New System.Drawing.Size(16, 22)
        Me.WarnTsLabel.Visible = False
        '
        'RunTmr
        '
        AddHandler Me.RunTmr.Tick, AddressOf Me.RunTmrTick
        '
        'CANIDTxt
        '
        Me.CANIDTxt.Location = New System.Drawing.Point(15, 68)
        Me.CANIDTxt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CANIDTxt.Name = "CANIDTxt"
        Me.CANIDTxt.Size = New System.Drawing.Size(116, 21)
        Me.CANIDTxt.TabIndex = 0
        Me.CANIDTxt.Text = "0x100"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(15, 36)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(117, 28)
        Me.label1.TabIndex = 2
        Me.label1.Text = "CAN ID"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(139, 36)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(117, 28)
        Me.label2.TabIndex = 2
        Me.label2.Text = "DLC"
        '
        'CANDLCTxt
        '
        Me.CANDLCTxt.Location = New System.Drawing.Point(139, 68)
        Me.CANDLCTxt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CANDLCTxt.Name = "CANDLCTxt"
        Me.CANDLCTxt.Size = New System.Drawing.Size(116, 21)
        Me.CANDLCTxt.TabIndex = 1
        Me.CANDLCTxt.Text = "8"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(15, 96)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(117, 28)
        Me.label3.TabIndex = 2
        Me.label3.Text = "Data"
        '
        'Data1Txt
        '
        Me.Data1Txt.Location = New System.Drawing.Point(14, 128)
        Me.Data1Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data1Txt.Name = "Data1Txt"
        Me.Data1Txt.Size = New System.Drawing.Size(32, 21)
        Me.Data1Txt.TabIndex = 2
        Me.Data1Txt.Text = "00"
        '
        'Data2Txt
        '
        Me.Data2Txt.Location = New System.Drawing.Point(54, 128)
        Me.Data2Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data2Txt.Name = "Data2Txt"
        Me.Data2Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data2Txt.TabIndex = 3
        Me.Data2Txt.Text = "00"
        '
        'Data3Txt
        '
        Me.Data3Txt.Location = New System.Drawing.Point(92, 128)
        Me.Data3Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data3Txt.Name = "Data3Txt"
        Me.Data3Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data3Txt.TabIndex = 4
        Me.Data3Txt.Text = "00"
        '
        'Data4Txt
        '
        Me.Data4Txt.Location = New System.Drawing.Point(131, 128)
        Me.Data4Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data4Txt.Name = "Data4Txt"
        Me.Data4Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data4Txt.TabIndex = 5
        Me.Data4Txt.Text = "00"
        '
        'Data5Txt
        '
        Me.Data5Txt.Location = New System.Drawing.Point(169, 128)
        Me.Data5Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data5Txt.Name = "Data5Txt"
        Me.Data5Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data5Txt.TabIndex = 6
        Me.Data5Txt.Text = "00"
        '
        'Data6Txt
        '
        Me.Data6Txt.Location = New System.Drawing.Point(208, 128)
        Me.Data6Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data6Txt.Name = "Data6Txt"
        Me.Data6Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data6Txt.TabIndex = 7
        Me.Data6Txt.Text = "00"
        '
        'Data7Txt
        '
        Me.Data7Txt.Location = New System.Drawing.Point(246, 128)
        Me.Data7Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data7Txt.Name = "Data7Txt"
        Me.Data7Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data7Txt.TabIndex = 8
        Me.Data7Txt.Text = "00"
        '
        'Data8Txt
        '
        Me.Data8Txt.Location = New System.Drawing.Point(285, 128)
        Me.Data8Txt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Data8Txt.Name = "Data8Txt"
        Me.Data8Txt.Size = New System.Drawing.Size(31, 21)
        Me.Data8Txt.TabIndex = 9
        Me.Data8Txt.Text = "00"
        '
        'ExtIDChk
        '
        Me.ExtIDChk.Location = New System.Drawing.Point(14, 161)
        Me.ExtIDChk.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ExtIDChk.Name = "ExtIDChk"
        Me.ExtIDChk.Size = New System.Drawing.Size(121, 30)
        Me.ExtIDChk.TabIndex = 10
        Me.ExtIDChk.Text = "Extended ID"
        Me.ExtIDChk.UseVisualStyleBackColor = True
        '
        'Simple_CAN_Send
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(474, 218)
        Me.Controls.Add(Me.ExtIDChk)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.CANDLCTxt)
        Me.Controls.Add(Me.Data8Txt)
        Me.Controls.Add(Me.Data7Txt)
        Me.Controls.Add(Me.Data6Txt)
        Me.Controls.Add(Me.Data5Txt)
        Me.Controls.Add(Me.Data4Txt)
        Me.Controls.Add(Me.Data3Txt)
        Me.Controls.Add(Me.Data2Txt)
        Me.Controls.Add(Me.Data1Txt)
        Me.Controls.Add(Me.CANIDTxt)
        Me.Controls.Add(Me.toolStrip1)
        Me.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = Global.DorriRo.My.Resources.Resources.CANTXIcon
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Simple_CAN_Send"
        Me.Text = "CAN Transmit"
        Me.toolStrip1.ResumeLayout(false)
        Me.toolStrip1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Private WarnTsLabel As System.Windows.Forms.ToolStripLabel
    Private ExtIDChk As System.Windows.Forms.CheckBox
    Private CANIDTxt As System.Windows.Forms.TextBox
    Private CANDLCTxt As System.Windows.Forms.TextBox
    Private Data8Txt As System.Windows.Forms.TextBox
    Private Data7Txt As System.Windows.Forms.TextBox
    Private Data6Txt As System.Windows.Forms.TextBox
    Private Data5Txt As System.Windows.Forms.TextBox
    Private Data4Txt As System.Windows.Forms.TextBox
    Private Data3Txt As System.Windows.Forms.TextBox
    Private Data2Txt As System.Windows.Forms.TextBox
    Private Data1Txt As System.Windows.Forms.TextBox
    Private label3 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label1 As System.Windows.Forms.Label
    Private RunTmr As System.Windows.Forms.Timer
    Private TsGoStop As System.Windows.Forms.ToolStripButton
    Private TsSendMsg As System.Windows.Forms.ToolStripButton
    Private toolStrip1 As System.Windows.Forms.ToolStrip
End Class
