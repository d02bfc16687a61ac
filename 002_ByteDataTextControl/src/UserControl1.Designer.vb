<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.txtHexByteValue1 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue2 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue3 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue4 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue5 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue6 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue7 = New System.Windows.Forms.TextBox
        Me.txtHexByteValue8 = New System.Windows.Forms.TextBox
        Me.llEdit = New System.Windows.Forms.LinkLabel
        Me.lblDash1 = New System.Windows.Forms.Label
        Me.lblDash2 = New System.Windows.Forms.Label
        Me.lblDash3 = New System.Windows.Forms.Label
        Me.lblDash4 = New System.Windows.Forms.Label
        Me.lblDash5 = New System.Windows.Forms.Label
        Me.lblDash6 = New System.Windows.Forms.Label
        Me.lblDash7 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtHexByteValue1
        '
        Me.txtHexByteValue1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue1.Location = New System.Drawing.Point(0, 0)
        Me.txtHexByteValue1.Name = "txtHexByteValue1"
        Me.txtHexByteValue1.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue1.TabIndex = 100
        Me.txtHexByteValue1.Text = "00"
        Me.txtHexByteValue1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue2
        '
        Me.txtHexByteValue2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue2.Location = New System.Drawing.Point(23, 0)
        Me.txtHexByteValue2.Name = "txtHexByteValue2"
        Me.txtHexByteValue2.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue2.TabIndex = 101
        Me.txtHexByteValue2.Text = "00"
        Me.txtHexByteValue2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue3
        '
        Me.txtHexByteValue3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue3.Location = New System.Drawing.Point(46, 0)
        Me.txtHexByteValue3.Name = "txtHexByteValue3"
        Me.txtHexByteValue3.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue3.TabIndex = 102
        Me.txtHexByteValue3.Text = "00"
        Me.txtHexByteValue3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue4
        '
        Me.txtHexByteValue4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue4.Location = New System.Drawing.Point(69, 0)
        Me.txtHexByteValue4.Name = "txtHexByteValue4"
        Me.txtHexByteValue4.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue4.TabIndex = 103
        Me.txtHexByteValue4.Text = "00"
        Me.txtHexByteValue4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue5
        '
        Me.txtHexByteValue5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue5.Location = New System.Drawing.Point(92, 0)
        Me.txtHexByteValue5.Name = "txtHexByteValue5"
        Me.txtHexByteValue5.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue5.TabIndex = 104
        Me.txtHexByteValue5.Text = "00"
        Me.txtHexByteValue5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue6
        '
        Me.txtHexByteValue6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue6.Location = New System.Drawing.Point(115, 0)
        Me.txtHexByteValue6.Name = "txtHexByteValue6"
        Me.txtHexByteValue6.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue6.TabIndex = 105
        Me.txtHexByteValue6.Text = "00"
        Me.txtHexByteValue6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue7
        '
        Me.txtHexByteValue7.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue7.Location = New System.Drawing.Point(138, 0)
        Me.txtHexByteValue7.Name = "txtHexByteValue7"
        Me.txtHexByteValue7.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue7.TabIndex = 106
        Me.txtHexByteValue7.Text = "00"
        Me.txtHexByteValue7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtHexByteValue8
        '
        Me.txtHexByteValue8.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtHexByteValue8.Location = New System.Drawing.Point(160, 0)
        Me.txtHexByteValue8.Name = "txtHexByteValue8"
        Me.txtHexByteValue8.Size = New System.Drawing.Size(18, 13)
        Me.txtHexByteValue8.TabIndex = 107
        Me.txtHexByteValue8.Text = "00"
        Me.txtHexByteValue8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'llEdit
        '
        Me.llEdit.AutoSize = True
        Me.llEdit.Location = New System.Drawing.Point(184, 0)
        Me.llEdit.Name = "llEdit"
        Me.llEdit.Size = New System.Drawing.Size(25, 13)
        Me.llEdit.TabIndex = 1
        Me.llEdit.TabStop = True
        Me.llEdit.Text = "Edit"
        '
        'lblDash1
        '
        Me.lblDash1.Location = New System.Drawing.Point(15, 0)
        Me.lblDash1.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash1.Name = "lblDash1"
        Me.lblDash1.Size = New System.Drawing.Size(8, 13)
        Me.lblDash1.TabIndex = 147
        Me.lblDash1.Text = "-"
        '
        'lblDash2
        '
        Me.lblDash2.Location = New System.Drawing.Point(38, 0)
        Me.lblDash2.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash2.Name = "lblDash2"
        Me.lblDash2.Size = New System.Drawing.Size(8, 13)
        Me.lblDash2.TabIndex = 148
        Me.lblDash2.Text = "-"
        '
        'lblDash3
        '
        Me.lblDash3.Location = New System.Drawing.Point(61, 0)
        Me.lblDash3.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash3.Name = "lblDash3"
        Me.lblDash3.Size = New System.Drawing.Size(8, 13)
        Me.lblDash3.TabIndex = 149
        Me.lblDash3.Text = "-"
        '
        'lblDash4
        '
        Me.lblDash4.Location = New System.Drawing.Point(84, 0)
        Me.lblDash4.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash4.Name = "lblDash4"
        Me.lblDash4.Size = New System.Drawing.Size(8, 13)
        Me.lblDash4.TabIndex = 150
        Me.lblDash4.Text = "-"
        '
        'lblDash5
        '
        Me.lblDash5.Location = New System.Drawing.Point(107, 0)
        Me.lblDash5.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash5.Name = "lblDash5"
        Me.lblDash5.Size = New System.Drawing.Size(8, 13)
        Me.lblDash5.TabIndex = 151
        Me.lblDash5.Text = "-"
        '
        'lblDash6
        '
        Me.lblDash6.Location = New System.Drawing.Point(130, 0)
        Me.lblDash6.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash6.Name = "lblDash6"
        Me.lblDash6.Size = New System.Drawing.Size(8, 13)
        Me.lblDash6.TabIndex = 152
        Me.lblDash6.Text = "-"
        '
        'lblDash7
        '
        Me.lblDash7.Location = New System.Drawing.Point(153, 0)
        Me.lblDash7.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDash7.Name = "lblDash7"
        Me.lblDash7.Size = New System.Drawing.Size(8, 13)
        Me.lblDash7.TabIndex = 153
        Me.lblDash7.Text = "-"
        '
        'UserControl1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.llEdit)
        Me.Controls.Add(Me.txtHexByteValue1)
        Me.Controls.Add(Me.txtHexByteValue2)
        Me.Controls.Add(Me.txtHexByteValue3)
        Me.Controls.Add(Me.txtHexByteValue4)
        Me.Controls.Add(Me.txtHexByteValue5)
        Me.Controls.Add(Me.txtHexByteValue6)
        Me.Controls.Add(Me.txtHexByteValue7)
        Me.Controls.Add(Me.txtHexByteValue8)
        Me.Controls.Add(Me.lblDash1)
        Me.Controls.Add(Me.lblDash7)
        Me.Controls.Add(Me.lblDash6)
        Me.Controls.Add(Me.lblDash5)
        Me.Controls.Add(Me.lblDash4)
        Me.Controls.Add(Me.lblDash3)
        Me.Controls.Add(Me.lblDash2)
        Me.Name = "UserControl1"
        Me.Size = New System.Drawing.Size(215, 15)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtHexByteValue1 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue2 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue3 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue4 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue5 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue6 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue7 As System.Windows.Forms.TextBox
    Friend WithEvents txtHexByteValue8 As System.Windows.Forms.TextBox
    Friend WithEvents llEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDash1 As System.Windows.Forms.Label
    Friend WithEvents lblDash2 As System.Windows.Forms.Label
    Friend WithEvents lblDash3 As System.Windows.Forms.Label
    Friend WithEvents lblDash4 As System.Windows.Forms.Label
    Friend WithEvents lblDash5 As System.Windows.Forms.Label
    Friend WithEvents lblDash6 As System.Windows.Forms.Label
    Friend WithEvents lblDash7 As System.Windows.Forms.Label

End Class
