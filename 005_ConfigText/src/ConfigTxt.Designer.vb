Partial Class ConfigTxt
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.NameLbl = New System.Windows.Forms.Label()
        Me.ParamTxt = New System.Windows.Forms.TextBox()
        Me.OptLbl = New System.Windows.Forms.Label()
        Me.ParamCmb = New System.Windows.Forms.ComboBox()
        Me.ToggleCmd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'NameLbl
        '
        Me.NameLbl.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLbl.Location = New System.Drawing.Point(4, 0)
        Me.NameLbl.Name = "NameLbl"
        Me.NameLbl.Size = New System.Drawing.Size(113, 18)
        Me.NameLbl.TabIndex = 0
        '
        'ParamTxt
        '
        Me.ParamTxt.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParamTxt.Location = New System.Drawing.Point(113, 0)
        Me.ParamTxt.Name = "ParamTxt"
        Me.ParamTxt.Size = New System.Drawing.Size(79, 21)
        Me.ParamTxt.TabIndex = 1
        '
        'OptLbl
        '
        Me.OptLbl.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptLbl.Location = New System.Drawing.Point(198, -1)
        Me.OptLbl.Name = "OptLbl"
        Me.OptLbl.Size = New System.Drawing.Size(112, 18)
        Me.OptLbl.TabIndex = 2
        '
        'ParamCmb
        '
        Me.ParamCmb.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ParamCmb.Font = New System.Drawing.Font("Century Gothic", 8.75!)
        Me.ParamCmb.FormattingEnabled = True
        Me.ParamCmb.Location = New System.Drawing.Point(113, 0)
        Me.ParamCmb.Name = "ParamCmb"
        Me.ParamCmb.Size = New System.Drawing.Size(79, 23)
        Me.ParamCmb.TabIndex = 3
        Me.ParamCmb.Visible = False
        '
        'ToggleCmd
        '
        Me.ToggleCmd.Font = New System.Drawing.Font("Century Gothic", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToggleCmd.Location = New System.Drawing.Point(113, 0)
        Me.ToggleCmd.Margin = New System.Windows.Forms.Padding(0)
        Me.ToggleCmd.Name = "ToggleCmd"
        Me.ToggleCmd.Size = New System.Drawing.Size(79, 18)
        Me.ToggleCmd.TabIndex = 4
        Me.ToggleCmd.UseVisualStyleBackColor = True
        Me.ToggleCmd.Visible = False
        '
        'ConfigTxt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleCmd)
        Me.Controls.Add(Me.ParamCmb)
        Me.Controls.Add(Me.OptLbl)
        Me.Controls.Add(Me.ParamTxt)
        Me.Controls.Add(Me.NameLbl)
        Me.Name = "ConfigTxt"
        Me.Size = New System.Drawing.Size(315, 40)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents ToggleCmd As System.Windows.Forms.Button
    Private WithEvents ParamCmb As System.Windows.Forms.ComboBox
    Private OptLbl As System.Windows.Forms.Label
    Private WithEvents ParamTxt As System.Windows.Forms.TextBox
    Private WithEvents NameLbl As System.Windows.Forms.Label
End Class
