<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANTransmit
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbAddMessage = New System.Windows.Forms.ToolStripButton
        Me.tsbEditMessage = New System.Windows.Forms.ToolStripButton
        Me.tsbDeleteMessage = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbEnableAll = New System.Windows.Forms.ToolStripButton
        Me.CANTransmitExlv = New ExListBox.EXControls.EXListView
        Me.tsbDisableAll = New System.Windows.Forms.ToolStripButton
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddMessage, Me.tsbEditMessage, Me.tsbDeleteMessage, Me.ToolStripSeparator1, Me.tsbEnableAll, Me.tsbDisableAll})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(679, 31)
        Me.ToolStrip1.TabIndex = 14
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbAddMessage
        '
        Me.tsbAddMessage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAddMessage.Image = Global.DorriRo.My.Resources.Resources.Add
        Me.tsbAddMessage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddMessage.Name = "tsbAddMessage"
        Me.tsbAddMessage.Size = New System.Drawing.Size(28, 28)
        Me.tsbAddMessage.Text = "Add Message"
        '
        'tsbEditMessage
        '
        Me.tsbEditMessage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEditMessage.Image = Global.DorriRo.My.Resources.Resources.Edit
        Me.tsbEditMessage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEditMessage.Name = "tsbEditMessage"
        Me.tsbEditMessage.Size = New System.Drawing.Size(28, 28)
        Me.tsbEditMessage.Text = "Edit Message"
        '
        'tsbDeleteMessage
        '
        Me.tsbDeleteMessage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDeleteMessage.Image = Global.DorriRo.My.Resources.Resources.Delete
        Me.tsbDeleteMessage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDeleteMessage.Name = "tsbDeleteMessage"
        Me.tsbDeleteMessage.Size = New System.Drawing.Size(28, 28)
        Me.tsbDeleteMessage.Text = "Delete Message"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'tsbEnableAll
        '
        Me.tsbEnableAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbEnableAll.Image = Global.DorriRo.My.Resources.Resources.Go
        Me.tsbEnableAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbEnableAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEnableAll.Name = "tsbEnableAll"
        Me.tsbEnableAll.Size = New System.Drawing.Size(23, 28)
        Me.tsbEnableAll.Text = "Enable All"
        '
        'CANTransmitExlv
        '
        Me.CANTransmitExlv.ControlPadding = 4
        Me.CANTransmitExlv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CANTransmitExlv.FullRowSelect = True
        Me.CANTransmitExlv.GridLines = True
        Me.CANTransmitExlv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.CANTransmitExlv.HideSelection = False
        Me.CANTransmitExlv.Location = New System.Drawing.Point(0, 31)
        Me.CANTransmitExlv.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CANTransmitExlv.Name = "CANTransmitExlv"
        Me.CANTransmitExlv.OwnerDraw = True
        Me.CANTransmitExlv.Size = New System.Drawing.Size(679, 122)
        Me.CANTransmitExlv.TabIndex = 15
        Me.CANTransmitExlv.UseCompatibleStateImageBehavior = False
        Me.CANTransmitExlv.View = System.Windows.Forms.View.Details
        '
        'tsbDisableAll
        '
        Me.tsbDisableAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDisableAll.Image = Global.DorriRo.My.Resources.Resources.noGo
        Me.tsbDisableAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbDisableAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDisableAll.Name = "tsbDisableAll"
        Me.tsbDisableAll.Size = New System.Drawing.Size(23, 28)
        Me.tsbDisableAll.Text = "Disable All"
        '
        'CANTransmit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(679, 153)
        Me.Controls.Add(Me.CANTransmitExlv)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CANTransmit"
        Me.Text = "CAN Transmit"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAddMessage As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDeleteMessage As System.Windows.Forms.ToolStripButton
    Private WithEvents CANTransmitExlv As ExListBox.EXControls.EXListView
    Friend WithEvents tsbEditMessage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbEnableAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDisableAll As System.Windows.Forms.ToolStripButton
End Class
