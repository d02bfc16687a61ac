<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CSVCreator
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FileLbl = New System.Windows.Forms.Label()
        Me.ParamLst = New System.Windows.Forms.CheckedListBox()
        Me.CSVProg = New System.Windows.Forms.ProgressBar()
        Me.StatLbl = New System.Windows.Forms.Label()
        Me.CreateCmd = New System.Windows.Forms.Button()
        Me.CloseCmd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'FileLbl
        '
        Me.FileLbl.AutoEllipsis = True
        Me.FileLbl.Location = New System.Drawing.Point(12, 9)
        Me.FileLbl.Name = "FileLbl"
        Me.FileLbl.Size = New System.Drawing.Size(360, 20)
        Me.FileLbl.TabIndex = 0
        '
        'ParamLst
        '
        Me.ParamLst.CheckOnClick = True
        Me.ParamLst.Location = New System.Drawing.Point(12, 32)
        Me.ParamLst.Name = "ParamLst"
        Me.ParamLst.Size = New System.Drawing.Size(360, 244)
        Me.ParamLst.TabIndex = 1
        '
        'CSVProg
        '
        Me.CSVProg.Location = New System.Drawing.Point(12, 284)
        Me.CSVProg.Name = "CSVProg"
        Me.CSVProg.Size = New System.Drawing.Size(360, 15)
        Me.CSVProg.TabIndex = 2
        '
        'StatLbl
        '
        Me.StatLbl.AutoEllipsis = True
        Me.StatLbl.Location = New System.Drawing.Point(12, 304)
        Me.StatLbl.Name = "StatLbl"
        Me.StatLbl.Size = New System.Drawing.Size(360, 20)
        Me.StatLbl.TabIndex = 3
        '
        'CreateCmd
        '
        Me.CreateCmd.Location = New System.Drawing.Point(216, 330)
        Me.CreateCmd.Name = "CreateCmd"
        Me.CreateCmd.Size = New System.Drawing.Size(75, 27)
        Me.CreateCmd.TabIndex = 4
        Me.CreateCmd.Text = "Create"
        Me.CreateCmd.UseVisualStyleBackColor = True
        '
        'CloseCmd
        '
        Me.CloseCmd.Location = New System.Drawing.Point(297, 330)
        Me.CloseCmd.Name = "CloseCmd"
        Me.CloseCmd.Size = New System.Drawing.Size(75, 27)
        Me.CloseCmd.TabIndex = 5
        Me.CloseCmd.Text = "Close"
        Me.CloseCmd.UseVisualStyleBackColor = True
        '
        'CSVCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 369)
        Me.Controls.Add(Me.FileLbl)
        Me.Controls.Add(Me.ParamLst)
        Me.Controls.Add(Me.CSVProg)
        Me.Controls.Add(Me.StatLbl)
        Me.Controls.Add(Me.CreateCmd)
        Me.Controls.Add(Me.CloseCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CSVCreator"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Convert Log File To CSV"
        Me.ResumeLayout(False)

    End Sub
    Private FileLbl As System.Windows.Forms.Label
    Private ParamLst As System.Windows.Forms.CheckedListBox
    Private CSVProg As System.Windows.Forms.ProgressBar
    Private StatLbl As System.Windows.Forms.Label
    Private WithEvents CreateCmd As System.Windows.Forms.Button
    Private WithEvents CloseCmd As System.Windows.Forms.Button
End Class
