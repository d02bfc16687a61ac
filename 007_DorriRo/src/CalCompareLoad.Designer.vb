<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalCompareLoad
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
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.Cal1Load = New System.Windows.Forms.Button()
        Me.Cal1Txt = New System.Windows.Forms.TextBox()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.Cal2Load = New System.Windows.Forms.Button()
        Me.Cal2Txt = New System.Windows.Forms.TextBox()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.Cal1Load)
        Me.groupBox1.Controls.Add(Me.Cal1Txt)
        Me.groupBox1.Location = New System.Drawing.Point(13, 13)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(414, 54)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Calibration 1"
        '
        'Cal1Load
        '
        Me.Cal1Load.Image = Global.DorriRo.My.Resources.Resources.Open
        Me.Cal1Load.Location = New System.Drawing.Point(369, 12)
        Me.Cal1Load.Name = "Cal1Load"
        Me.Cal1Load.Size = New System.Drawing.Size(39, 32)
        Me.Cal1Load.TabIndex = 2
        Me.Cal1Load.UseVisualStyleBackColor = True
        AddHandler Me.Cal1Load.Click, AddressOf Me.Cal1LoadClick
        '
        'Cal1Txt
        '
        Me.Cal1Txt.Location = New System.Drawing.Point(6, 19)
        Me.Cal1Txt.Name = "Cal1Txt"
        Me.Cal1Txt.Size = New System.Drawing.Size(357, 20)
        Me.Cal1Txt.TabIndex = 1
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.Cal2Load)
        Me.groupBox2.Controls.Add(Me.Cal2Txt)
        Me.groupBox2.Location = New System.Drawing.Point(13, 73)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(414, 53)
        Me.groupBox2.TabIndex = 2
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Calibration 2"
        '
        'Cal2Load
        '
        Me.Cal2Load.Image = Global.DorriRo.My.Resources.Resources.Open
        Me.Cal2Load.Location = New System.Drawing.Point(369, 12)
        Me.Cal2Load.Name = "Cal2Load"
        Me.Cal2Load.Size = New System.Drawing.Size(39, 32)
        Me.Cal2Load.TabIndex = 3
        Me.Cal2Load.UseVisualStyleBackColor = True
        AddHandler Me.Cal2Load.Click, AddressOf Me.Cal2LoadClick
        '
        'Cal2Txt
        '
        Me.Cal2Txt.Location = New System.Drawing.Point(6, 19)
        Me.Cal2Txt.Name = "Cal2Txt"
        Me.Cal2Txt.Size = New System.Drawing.Size(357, 20)
        Me.Cal2Txt.TabIndex = 0
        '
        'Cancel
        '
        Me.Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.Cancel.Location = New System.Drawing.Point(337, 132)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(42, 39)
        Me.Cancel.TabIndex = 6
        Me.Cancel.UseVisualStyleBackColor = True
        AddHandler Me.Cancel.Click, AddressOf Me.CancelClick
        '
        'OKCmd
        '
        Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(385, 132)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(42, 39)
        Me.OKCmd.TabIndex = 5
        Me.OKCmd.UseVisualStyleBackColor = True
        AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
        '
        'CalCompareLoad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(439, 181)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CalCompareLoad"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Load Calibrations for Compare"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout
        Me.ResumeLayout(False)
    End Sub
    Private Cancel As System.Windows.Forms.Button
    Private Cal2Load As System.Windows.Forms.Button
    Private Cal2Txt As System.Windows.Forms.TextBox
    Private OKCmd As System.Windows.Forms.Button
    Private Cal1Txt As System.Windows.Forms.TextBox
    Private Cal1Load As System.Windows.Forms.Button
    Private groupBox2 As System.Windows.Forms.GroupBox
    Private groupBox1 As System.Windows.Forms.GroupBox
End Class
