<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANTransmit_Edit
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

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.OKCmd = New System.Windows.Forms.Button()
    Me.CancelCmd = New System.Windows.Forms.Button()
    Me.txtDecByteValue4 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue3 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue2 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue1 = New System.Windows.Forms.TextBox()
    Me.txtDecInt16Value1 = New System.Windows.Forms.TextBox()
    Me.txtDecInt16Value2 = New System.Windows.Forms.TextBox()
    Me.txtDecInt32Value1 = New System.Windows.Forms.TextBox()
    Me.txtDecInt32Value2 = New System.Windows.Forms.TextBox()
    Me.txtDecInt16Value4 = New System.Windows.Forms.TextBox()
    Me.txtDecInt16Value3 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue8 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue7 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue6 = New System.Windows.Forms.TextBox()
    Me.txtDecByteValue5 = New System.Windows.Forms.TextBox()
    Me.txtDecInt64Value = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue8 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue7 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue6 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue5 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue4 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue3 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue2 = New System.Windows.Forms.TextBox()
    Me.txtHexByteValue1 = New System.Windows.Forms.TextBox()
    Me.cmbDecimalDataType = New System.Windows.Forms.ComboBox()
    Me.gbDataInHex = New System.Windows.Forms.GroupBox()
    Me.chkSigned = New System.Windows.Forms.CheckBox()
    Me.gbDataInDecimal = New System.Windows.Forms.GroupBox()
    Me.gbDataInHex.SuspendLayout()
    Me.gbDataInDecimal.SuspendLayout()
    Me.SuspendLayout()
    '
    'OKCmd
    '
    Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
    Me.OKCmd.Location = New System.Drawing.Point(266, 222)
    Me.OKCmd.Name = "OKCmd"
    Me.OKCmd.Size = New System.Drawing.Size(75, 36)
    Me.OKCmd.TabIndex = 6
    Me.OKCmd.UseVisualStyleBackColor = True
    '
    'CancelCmd
    '
    Me.CancelCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
    Me.CancelCmd.Location = New System.Drawing.Point(185, 222)
    Me.CancelCmd.Name = "CancelCmd"
    Me.CancelCmd.Size = New System.Drawing.Size(75, 36)
    Me.CancelCmd.TabIndex = 5
    Me.CancelCmd.UseVisualStyleBackColor = True
    '
    'txtDecByteValue4
    '
    Me.txtDecByteValue4.Location = New System.Drawing.Point(131, 28)
    Me.txtDecByteValue4.Name = "txtDecByteValue4"
    Me.txtDecByteValue4.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue4.TabIndex = 77
    Me.txtDecByteValue4.Text = "0"
    Me.txtDecByteValue4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue3
    '
    Me.txtDecByteValue3.Location = New System.Drawing.Point(95, 28)
    Me.txtDecByteValue3.Name = "txtDecByteValue3"
    Me.txtDecByteValue3.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue3.TabIndex = 76
    Me.txtDecByteValue3.Text = "0"
    Me.txtDecByteValue3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue2
    '
    Me.txtDecByteValue2.Location = New System.Drawing.Point(59, 28)
    Me.txtDecByteValue2.Name = "txtDecByteValue2"
    Me.txtDecByteValue2.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue2.TabIndex = 75
    Me.txtDecByteValue2.Text = "0"
    Me.txtDecByteValue2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue1
    '
    Me.txtDecByteValue1.Location = New System.Drawing.Point(23, 28)
    Me.txtDecByteValue1.Name = "txtDecByteValue1"
    Me.txtDecByteValue1.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue1.TabIndex = 74
    Me.txtDecByteValue1.Text = "0"
    Me.txtDecByteValue1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt16Value1
    '
    Me.txtDecInt16Value1.Location = New System.Drawing.Point(23, 28)
    Me.txtDecInt16Value1.Name = "txtDecInt16Value1"
    Me.txtDecInt16Value1.Size = New System.Drawing.Size(66, 20)
    Me.txtDecInt16Value1.TabIndex = 87
    Me.txtDecInt16Value1.Text = "0"
    Me.txtDecInt16Value1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt16Value2
    '
    Me.txtDecInt16Value2.Location = New System.Drawing.Point(95, 28)
    Me.txtDecInt16Value2.Name = "txtDecInt16Value2"
    Me.txtDecInt16Value2.Size = New System.Drawing.Size(66, 20)
    Me.txtDecInt16Value2.TabIndex = 88
    Me.txtDecInt16Value2.Text = "0"
    Me.txtDecInt16Value2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt32Value1
    '
    Me.txtDecInt32Value1.Location = New System.Drawing.Point(23, 28)
    Me.txtDecInt32Value1.Name = "txtDecInt32Value1"
    Me.txtDecInt32Value1.Size = New System.Drawing.Size(138, 20)
    Me.txtDecInt32Value1.TabIndex = 89
    Me.txtDecInt32Value1.Text = "0"
    Me.txtDecInt32Value1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt32Value2
    '
    Me.txtDecInt32Value2.Location = New System.Drawing.Point(167, 28)
    Me.txtDecInt32Value2.Name = "txtDecInt32Value2"
    Me.txtDecInt32Value2.Size = New System.Drawing.Size(138, 20)
    Me.txtDecInt32Value2.TabIndex = 112
    Me.txtDecInt32Value2.Text = "0"
    Me.txtDecInt32Value2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt16Value4
    '
    Me.txtDecInt16Value4.Location = New System.Drawing.Point(239, 28)
    Me.txtDecInt16Value4.Name = "txtDecInt16Value4"
    Me.txtDecInt16Value4.Size = New System.Drawing.Size(66, 20)
    Me.txtDecInt16Value4.TabIndex = 111
    Me.txtDecInt16Value4.Text = "0"
    Me.txtDecInt16Value4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt16Value3
    '
    Me.txtDecInt16Value3.Location = New System.Drawing.Point(167, 28)
    Me.txtDecInt16Value3.Name = "txtDecInt16Value3"
    Me.txtDecInt16Value3.Size = New System.Drawing.Size(66, 20)
    Me.txtDecInt16Value3.TabIndex = 110
    Me.txtDecInt16Value3.Text = "0"
    Me.txtDecInt16Value3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue8
    '
    Me.txtDecByteValue8.Location = New System.Drawing.Point(275, 28)
    Me.txtDecByteValue8.Name = "txtDecByteValue8"
    Me.txtDecByteValue8.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue8.TabIndex = 109
    Me.txtDecByteValue8.Text = "0"
    Me.txtDecByteValue8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue7
    '
    Me.txtDecByteValue7.Location = New System.Drawing.Point(239, 28)
    Me.txtDecByteValue7.Name = "txtDecByteValue7"
    Me.txtDecByteValue7.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue7.TabIndex = 108
    Me.txtDecByteValue7.Text = "0"
    Me.txtDecByteValue7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue6
    '
    Me.txtDecByteValue6.Location = New System.Drawing.Point(203, 28)
    Me.txtDecByteValue6.Name = "txtDecByteValue6"
    Me.txtDecByteValue6.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue6.TabIndex = 107
    Me.txtDecByteValue6.Text = "0"
    Me.txtDecByteValue6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecByteValue5
    '
    Me.txtDecByteValue5.Location = New System.Drawing.Point(167, 28)
    Me.txtDecByteValue5.Name = "txtDecByteValue5"
    Me.txtDecByteValue5.Size = New System.Drawing.Size(30, 20)
    Me.txtDecByteValue5.TabIndex = 106
    Me.txtDecByteValue5.Text = "0"
    Me.txtDecByteValue5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtDecInt64Value
    '
    Me.txtDecInt64Value.Location = New System.Drawing.Point(23, 28)
    Me.txtDecInt64Value.Name = "txtDecInt64Value"
    Me.txtDecInt64Value.Size = New System.Drawing.Size(282, 20)
    Me.txtDecInt64Value.TabIndex = 129
    Me.txtDecInt64Value.Text = "0"
    Me.txtDecInt64Value.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtHexByteValue8
    '
    Me.txtHexByteValue8.Location = New System.Drawing.Point(276, 31)
    Me.txtHexByteValue8.Name = "txtHexByteValue8"
    Me.txtHexByteValue8.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue8.TabIndex = 137
    Me.txtHexByteValue8.Text = "00"
    Me.txtHexByteValue8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue7
    '
    Me.txtHexByteValue7.Location = New System.Drawing.Point(240, 31)
    Me.txtHexByteValue7.Name = "txtHexByteValue7"
    Me.txtHexByteValue7.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue7.TabIndex = 136
    Me.txtHexByteValue7.Text = "00"
    Me.txtHexByteValue7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue6
    '
    Me.txtHexByteValue6.Location = New System.Drawing.Point(204, 31)
    Me.txtHexByteValue6.Name = "txtHexByteValue6"
    Me.txtHexByteValue6.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue6.TabIndex = 135
    Me.txtHexByteValue6.Text = "00"
    Me.txtHexByteValue6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue5
    '
    Me.txtHexByteValue5.Location = New System.Drawing.Point(168, 31)
    Me.txtHexByteValue5.Name = "txtHexByteValue5"
    Me.txtHexByteValue5.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue5.TabIndex = 134
    Me.txtHexByteValue5.Text = "00"
    Me.txtHexByteValue5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue4
    '
    Me.txtHexByteValue4.Location = New System.Drawing.Point(132, 31)
    Me.txtHexByteValue4.Name = "txtHexByteValue4"
    Me.txtHexByteValue4.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue4.TabIndex = 133
    Me.txtHexByteValue4.Text = "00"
    Me.txtHexByteValue4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue3
    '
    Me.txtHexByteValue3.Location = New System.Drawing.Point(96, 31)
    Me.txtHexByteValue3.Name = "txtHexByteValue3"
    Me.txtHexByteValue3.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue3.TabIndex = 132
    Me.txtHexByteValue3.Text = "00"
    Me.txtHexByteValue3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue2
    '
    Me.txtHexByteValue2.Location = New System.Drawing.Point(60, 31)
    Me.txtHexByteValue2.Name = "txtHexByteValue2"
    Me.txtHexByteValue2.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue2.TabIndex = 131
    Me.txtHexByteValue2.Text = "00"
    Me.txtHexByteValue2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtHexByteValue1
    '
    Me.txtHexByteValue1.Location = New System.Drawing.Point(24, 31)
    Me.txtHexByteValue1.Name = "txtHexByteValue1"
    Me.txtHexByteValue1.Size = New System.Drawing.Size(30, 20)
    Me.txtHexByteValue1.TabIndex = 130
    Me.txtHexByteValue1.Text = "00"
    Me.txtHexByteValue1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'cmbDecimalDataType
    '
    Me.cmbDecimalDataType.FormattingEnabled = True
    Me.cmbDecimalDataType.Location = New System.Drawing.Point(23, 54)
    Me.cmbDecimalDataType.Name = "cmbDecimalDataType"
    Me.cmbDecimalDataType.Size = New System.Drawing.Size(102, 21)
    Me.cmbDecimalDataType.TabIndex = 138
    '
    'gbDataInHex
    '
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue1)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue2)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue3)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue4)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue5)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue6)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue7)
    Me.gbDataInHex.Controls.Add(Me.txtHexByteValue8)
    Me.gbDataInHex.Location = New System.Drawing.Point(12, 12)
    Me.gbDataInHex.Name = "gbDataInHex"
    Me.gbDataInHex.Size = New System.Drawing.Size(328, 72)
    Me.gbDataInHex.TabIndex = 140
    Me.gbDataInHex.TabStop = False
    Me.gbDataInHex.Text = "Data In Hex"
    '
    'chkSigned
    '
    Me.chkSigned.Location = New System.Drawing.Point(23, 81)
    Me.chkSigned.Name = "chkSigned"
    Me.chkSigned.Size = New System.Drawing.Size(102, 24)
    Me.chkSigned.TabIndex = 8
    Me.chkSigned.Text = "Signed Value"
    Me.chkSigned.UseVisualStyleBackColor = True
    '
    'gbDataInDecimal
    '
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt64Value)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt32Value2)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt32Value1)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt16Value4)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue7)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt16Value2)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue4)
    Me.gbDataInDecimal.Controls.Add(Me.chkSigned)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt16Value1)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue8)
    Me.gbDataInDecimal.Controls.Add(Me.cmbDecimalDataType)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecInt16Value3)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue6)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue1)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue2)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue5)
    Me.gbDataInDecimal.Controls.Add(Me.txtDecByteValue3)
    Me.gbDataInDecimal.Location = New System.Drawing.Point(13, 90)
    Me.gbDataInDecimal.Name = "gbDataInDecimal"
    Me.gbDataInDecimal.Size = New System.Drawing.Size(328, 124)
    Me.gbDataInDecimal.TabIndex = 141
    Me.gbDataInDecimal.TabStop = False
    Me.gbDataInDecimal.Text = "Data In Decimal"
    '
    'CANTransmit_Edit
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.ControlDark
    Me.ClientSize = New System.Drawing.Size(352, 268)
    Me.Controls.Add(Me.gbDataInDecimal)
    Me.Controls.Add(Me.gbDataInHex)
    Me.Controls.Add(Me.OKCmd)
    Me.Controls.Add(Me.CancelCmd)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = Global.DorriRo.My.Resources.Resources.CANBusIcon
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "CANTransmit_Edit"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Edit Transmit Message"
    Me.gbDataInHex.ResumeLayout(False)
    Me.gbDataInHex.PerformLayout()
    Me.gbDataInDecimal.ResumeLayout(False)
    Me.gbDataInDecimal.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents OKCmd As System.Windows.Forms.Button
  Private WithEvents CancelCmd As System.Windows.Forms.Button
  Friend WithEvents txtDecByteValue4 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue3 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue2 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue1 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt16Value1 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt16Value2 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt32Value1 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt32Value2 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt16Value4 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt16Value3 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue8 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue7 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue6 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecByteValue5 As System.Windows.Forms.TextBox
  Friend WithEvents txtDecInt64Value As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue8 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue7 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue6 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue5 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue4 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue3 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue2 As System.Windows.Forms.TextBox
  Friend WithEvents txtHexByteValue1 As System.Windows.Forms.TextBox
  Friend WithEvents cmbDecimalDataType As System.Windows.Forms.ComboBox
  Private WithEvents gbDataInHex As System.Windows.Forms.GroupBox
  Private WithEvents chkSigned As System.Windows.Forms.CheckBox
  Friend WithEvents gbDataInDecimal As System.Windows.Forms.GroupBox
End Class
