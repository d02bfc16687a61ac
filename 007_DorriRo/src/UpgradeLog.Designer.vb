<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpgradeLog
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
    Private Sub InitializeComponent()
        Me.LogTxt = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'LogTxt
        '
        Me.LogTxt.BackColor = System.Drawing.SystemColors.MenuText
        Me.LogTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogTxt.ForeColor = System.Drawing.SystemColors.Window
        Me.LogTxt.Location = New System.Drawing.Point(0, 0)
        Me.LogTxt.Multiline = True
        Me.LogTxt.Name = "LogTxt"
        Me.LogTxt.Size = New System.Drawing.Size(482, 243)
        Me.LogTxt.TabIndex = 0
        '
        'UpgradeLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 243)
        Me.ControlBox = False
        Me.Controls.Add(Me.LogTxt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "UpgradeLog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upgrade Info"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private LogTxt As System.Windows.Forms.TextBox
End Class
