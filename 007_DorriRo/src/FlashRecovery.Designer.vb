<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlashRecovery
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private WithEvents button3 As System.Windows.Forms.Button
    Private WithEvents MRAMGrp As System.Windows.Forms.GroupBox
    Private WithEvents button1 As System.Windows.Forms.Button
    Private WithEvents button2 As System.Windows.Forms.Button
    Private WithEvents progressBar1 As System.Windows.Forms.ProgressBar
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.progressBar1 = New System.Windows.Forms.ProgressBar()
        Me.button2 = New System.Windows.Forms.Button()
        Me.button1 = New System.Windows.Forms.Button()
        Me.MRAMGrp = New System.Windows.Forms.GroupBox()
        Me.button3 = New System.Windows.Forms.Button()
        Me.groupBox1.SuspendLayout()
        Me.MRAMGrp.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.progressBar1)
        Me.groupBox1.Controls.Add(Me.button2)
        Me.groupBox1.Controls.Add(Me.button1)
        Me.groupBox1.Location = New System.Drawing.Point(13, 13)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(427, 131)
        Me.groupBox1.TabIndex = 0
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Recover from file"
        '
        'progressBar1
        '
        Me.progressBar1.Location = New System.Drawing.Point(7, 102)
        Me.progressBar1.Name = "progressBar1"
        Me.progressBar1.Size = New System.Drawing.Size(414, 23)
        Me.progressBar1.TabIndex = 2
        '
        'button2
        '
        Me.button2.Location = New System.Drawing.Point(7, 49)
        Me.button2.Name = "button2"
        Me.button2.Size = New System.Drawing.Size(75, 23)
        Me.button2.TabIndex = 1
        Me.button2.Text = "Use Temp"
        Me.button2.UseVisualStyleBackColor = True
        '
        'button1
        '
        Me.button1.Location = New System.Drawing.Point(6, 19)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(75, 23)
        Me.button1.TabIndex = 0
        Me.button1.Text = "Load File"
        Me.button1.UseVisualStyleBackColor = True
        '
        'MRAMGrp
        '
        Me.MRAMGrp.Controls.Add(Me.button3)
        Me.MRAMGrp.Location = New System.Drawing.Point(13, 151)
        Me.MRAMGrp.Name = "MRAMGrp"
        Me.MRAMGrp.Size = New System.Drawing.Size(427, 81)
        Me.MRAMGrp.TabIndex = 1
        Me.MRAMGrp.TabStop = False
        Me.MRAMGrp.Text = "Recover from device backup"
        '
        'button3
        '
        Me.button3.Location = New System.Drawing.Point(7, 20)
        Me.button3.Name = "button3"
        Me.button3.Size = New System.Drawing.Size(75, 23)
        Me.button3.TabIndex = 0
        Me.button3.Text = "Device Recovery"
        Me.button3.UseVisualStyleBackColor = True
        '
        'FlashRecovery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 259)
        Me.Controls.Add(Me.MRAMGrp)
        Me.Controls.Add(Me.groupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = Global.DorriRo.My.Resources.ConIcon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FlashRecovery"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Flash Recovery"
        Me.TopMost = True
        Me.groupBox1.ResumeLayout(False)
        Me.MRAMGrp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
