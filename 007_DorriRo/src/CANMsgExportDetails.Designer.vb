<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANMsgExportDetails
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
        Me.ExlvMessageDetails = New ExListBox.EXControls.EXListView()
        Me.SuspendLayout()
        '
        'OKCmd
        '
        Me.OKCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(320, 222)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(75, 33)
        Me.OKCmd.TabIndex = 7
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'CancelCmd
        '
        Me.CancelCmd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(401, 222)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(75, 33)
        Me.CancelCmd.TabIndex = 6
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'ExlvMessageDetails
        '
        Me.ExlvMessageDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExlvMessageDetails.ControlPadding = 4
        Me.ExlvMessageDetails.FullRowSelect = True
        Me.ExlvMessageDetails.GridLines = True
        Me.ExlvMessageDetails.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ExlvMessageDetails.Location = New System.Drawing.Point(12, 11)
        Me.ExlvMessageDetails.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ExlvMessageDetails.Name = "ExlvMessageDetails"
        Me.ExlvMessageDetails.OwnerDraw = True
        Me.ExlvMessageDetails.Size = New System.Drawing.Size(464, 195)
        Me.ExlvMessageDetails.TabIndex = 16
        Me.ExlvMessageDetails.UseCompatibleStateImageBehavior = False
        Me.ExlvMessageDetails.View = System.Windows.Forms.View.Details
        '
        'CANMsgExportDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 267)
        Me.Controls.Add(Me.ExlvMessageDetails)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.CancelCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CANMsgExportDetails"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Message Details"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Private WithEvents CancelCmd As System.Windows.Forms.Button
    Private WithEvents ExlvMessageDetails As ExListBox.EXControls.EXListView
End Class
