<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANAddrChange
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
        Me.lblCurrentID = New System.Windows.Forms.Label()
        Me.OldExtIdChk = New System.Windows.Forms.CheckBox()
        Me.lblNewID = New System.Windows.Forms.Label()
        Me.NewExtIDChk = New System.Windows.Forms.CheckBox()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.NewIDTxt = New System.Windows.Forms.TextBox()
        Me.OldIdTxt = New System.Windows.Forms.TextBox()
        Me.txtMessageName = New System.Windows.Forms.TextBox()
        Me.lblMessageName = New System.Windows.Forms.Label()
        Me.txtMessageNodeName = New System.Windows.Forms.TextBox()
        Me.lblNodeName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblCurrentID
        '
        Me.lblCurrentID.AutoSize = True
        Me.lblCurrentID.Location = New System.Drawing.Point(32, 77)
        Me.lblCurrentID.Name = "lblCurrentID"
        Me.lblCurrentID.Size = New System.Drawing.Size(58, 13)
        Me.lblCurrentID.TabIndex = 0
        Me.lblCurrentID.Text = "Current ID:"
        '
        'OldExtIdChk
        '
        Me.OldExtIdChk.AutoSize = True
        Me.OldExtIdChk.Enabled = False
        Me.OldExtIdChk.Location = New System.Drawing.Point(202, 76)
        Me.OldExtIdChk.Name = "OldExtIdChk"
        Me.OldExtIdChk.Size = New System.Drawing.Size(85, 17)
        Me.OldExtIdChk.TabIndex = 1
        Me.OldExtIdChk.Text = "Extended ID"
        Me.OldExtIdChk.UseVisualStyleBackColor = True
        '
        'lblNewID
        '
        Me.lblNewID.AutoSize = True
        Me.lblNewID.Location = New System.Drawing.Point(44, 103)
        Me.lblNewID.Name = "lblNewID"
        Me.lblNewID.Size = New System.Drawing.Size(46, 13)
        Me.lblNewID.TabIndex = 2
        Me.lblNewID.Text = "New ID:"
        '
        'NewExtIDChk
        '
        Me.NewExtIDChk.AutoSize = True
        Me.NewExtIDChk.Location = New System.Drawing.Point(202, 102)
        Me.NewExtIDChk.Name = "NewExtIDChk"
        Me.NewExtIDChk.Size = New System.Drawing.Size(85, 17)
        Me.NewExtIDChk.TabIndex = 3
        Me.NewExtIDChk.Text = "Extended ID"
        Me.NewExtIDChk.UseVisualStyleBackColor = True
        '
        'CancelCmd
        '
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(212, 145)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(75, 33)
        Me.CancelCmd.TabIndex = 4
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'OKCmd
        '
        Me.OKCmd.Image = My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(131, 145)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(75, 33)
        Me.OKCmd.TabIndex = 5
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'NewIDTxt
        '
        Me.NewIDTxt.Location = New System.Drawing.Point(96, 100)
        Me.NewIDTxt.Name = "NewIDTxt"
        Me.NewIDTxt.Size = New System.Drawing.Size(100, 20)
        Me.NewIDTxt.TabIndex = 6
        '
        'OldIdTxt
        '
        Me.OldIdTxt.Enabled = False
        Me.OldIdTxt.Location = New System.Drawing.Point(96, 74)
        Me.OldIdTxt.Name = "OldIdTxt"
        Me.OldIdTxt.Size = New System.Drawing.Size(100, 20)
        Me.OldIdTxt.TabIndex = 7
        '
        'txtMessageName
        '
        Me.txtMessageName.Location = New System.Drawing.Point(96, 38)
        Me.txtMessageName.Name = "txtMessageName"
        Me.txtMessageName.Size = New System.Drawing.Size(191, 20)
        Me.txtMessageName.TabIndex = 8
        '
        'lblMessageName
        '
        Me.lblMessageName.AutoSize = True
        Me.lblMessageName.Location = New System.Drawing.Point(6, 41)
        Me.lblMessageName.Name = "lblMessageName"
        Me.lblMessageName.Size = New System.Drawing.Size(84, 13)
        Me.lblMessageName.TabIndex = 9
        Me.lblMessageName.Text = "Message Name:"
        '
        'txtMessageNodeName
        '
        Me.txtMessageNodeName.Location = New System.Drawing.Point(96, 12)
        Me.txtMessageNodeName.Name = "txtMessageNodeName"
        Me.txtMessageNodeName.Size = New System.Drawing.Size(191, 20)
        Me.txtMessageNodeName.TabIndex = 10
        '
        'lblNodeName
        '
        Me.lblNodeName.AutoSize = True
        Me.lblNodeName.Location = New System.Drawing.Point(20, 15)
        Me.lblNodeName.Name = "lblNodeName"
        Me.lblNodeName.Size = New System.Drawing.Size(67, 13)
        Me.lblNodeName.TabIndex = 11
        Me.lblNodeName.Text = "Node Name:"
        '
        'CANAddrChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 194)
        Me.Controls.Add(Me.lblNodeName)
        Me.Controls.Add(Me.txtMessageNodeName)
        Me.Controls.Add(Me.lblMessageName)
        Me.Controls.Add(Me.txtMessageName)
        Me.Controls.Add(Me.OldIdTxt)
        Me.Controls.Add(Me.NewIDTxt)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.NewExtIDChk)
        Me.Controls.Add(Me.lblNewID)
        Me.Controls.Add(Me.OldExtIdChk)
        Me.Controls.Add(Me.lblCurrentID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CANAddrChange"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change CAN ID"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents NewIDTxt As System.Windows.Forms.TextBox
    Private OldIdTxt As System.Windows.Forms.TextBox
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Private WithEvents CancelCmd As System.Windows.Forms.Button
    Private WithEvents NewExtIDChk As System.Windows.Forms.CheckBox
    Private lblNewID As System.Windows.Forms.Label
    Private OldExtIdChk As System.Windows.Forms.CheckBox
    Private lblCurrentID As System.Windows.Forms.Label
    Private WithEvents txtMessageName As System.Windows.Forms.TextBox
    Private WithEvents lblMessageName As System.Windows.Forms.Label
    Private WithEvents txtMessageNodeName As System.Windows.Forms.TextBox
    Private WithEvents lblNodeName As System.Windows.Forms.Label
End Class
