<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LogoPic = New System.Windows.Forms.PictureBox()
        Me.NameLbl = New System.Windows.Forms.Label()
        Me.VersionLbl = New System.Windows.Forms.Label()
        Me.OKCmd = New System.Windows.Forms.Button()
        CType(Me.LogoPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LogoPic
        '
        Me.LogoPic.Image = Global.DorriRo.My.Resources.Resources.IxbedorLogo
        Me.LogoPic.Location = New System.Drawing.Point(12, 12)
        Me.LogoPic.Name = "LogoPic"
        Me.LogoPic.Size = New System.Drawing.Size(280, 80)
        Me.LogoPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoPic.TabStop = False
        '
        'NameLbl
        '
        Me.NameLbl.AutoSize = True
        Me.NameLbl.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NameLbl.Location = New System.Drawing.Point(12, 104)
        Me.NameLbl.Name = "NameLbl"
        Me.NameLbl.Text = "Ixbedor iFace"
        '
        'VersionLbl
        '
        Me.VersionLbl.AutoSize = True
        Me.VersionLbl.Font = New System.Drawing.Font("Century Gothic", 9.0!)
        Me.VersionLbl.Location = New System.Drawing.Point(14, 132)
        Me.VersionLbl.Name = "VersionLbl"
        Me.VersionLbl.Text = "Version"
        '
        'OKCmd
        '
        Me.OKCmd.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(254, 122)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(38, 38)
        Me.OKCmd.TabIndex = 0
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'About
        '
        Me.AcceptButton = Me.OKCmd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKCmd
        Me.ClientSize = New System.Drawing.Size(304, 172)
        Me.Controls.Add(Me.LogoPic)
        Me.Controls.Add(Me.NameLbl)
        Me.Controls.Add(Me.VersionLbl)
        Me.Controls.Add(Me.OKCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        CType(Me.LogoPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private LogoPic As System.Windows.Forms.PictureBox
    Private NameLbl As System.Windows.Forms.Label
    Private VersionLbl As System.Windows.Forms.Label
    Private OKCmd As System.Windows.Forms.Button
End Class
