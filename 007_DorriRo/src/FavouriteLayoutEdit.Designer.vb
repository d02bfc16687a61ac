<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FavouriteLayoutEdit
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
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.txtLayoutName = New System.Windows.Forms.TextBox()
        Me.lblFavouriteName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CancelCmd
        '
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(134, 57)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(38, 38)
        Me.CancelCmd.TabIndex = 7
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'OKCmd
        '
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(178, 57)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(38, 38)
        Me.OKCmd.TabIndex = 6
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'txtLayoutName
        '
        Me.txtLayoutName.Location = New System.Drawing.Point(56, 21)
        Me.txtLayoutName.MaxLength = 30
        Me.txtLayoutName.Name = "txtLayoutName"
        Me.txtLayoutName.Size = New System.Drawing.Size(160, 20)
        Me.txtLayoutName.TabIndex = 8
        '
        'lblFavouriteName
        '
        Me.lblFavouriteName.AutoSize = True
        Me.lblFavouriteName.Location = New System.Drawing.Point(12, 24)
        Me.lblFavouriteName.Name = "lblFavouriteName"
        Me.lblFavouriteName.Size = New System.Drawing.Size(38, 13)
        Me.lblFavouriteName.TabIndex = 9
        Me.lblFavouriteName.Text = "Name:"
        '
        'FavouriteLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(235, 114)
        Me.Controls.Add(Me.lblFavouriteName)
        Me.Controls.Add(Me.txtLayoutName)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.OKCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FavouriteLayout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Favourite"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents CancelCmd As System.Windows.Forms.Button
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Friend WithEvents txtLayoutName As System.Windows.Forms.TextBox
    Friend WithEvents lblFavouriteName As System.Windows.Forms.Label
End Class
