<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Progress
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
        Me.neroBar1 = New JCS.Components.NeroBar()
        Me.StatusLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'neroBar1
        '
        Me.neroBar1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.neroBar1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.neroBar1.BackColor = System.Drawing.Color.Transparent
        Me.neroBar1.ColorChangeMode = JCS.Components.NeroBar.NeroBarColorChangeModes.AllSegments
        Me.neroBar1.DrawThresholds = False
        Me.neroBar1.Location = New System.Drawing.Point(12, 39)
        Me.neroBar1.Name = "neroBar1"
        Me.neroBar1.PercentageBasedOn = JCS.Components.NeroBar.NeroBarPercentageCalculationModes.NbpcmMaxValue
        Me.neroBar1.Segment1Color = System.Drawing.Color.FromArgb(CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.neroBar1.SegmentCount = JCS.Components.NeroBar.NeroBarSegments.One
        Me.neroBar1.Size = New System.Drawing.Size(437, 16)
        Me.neroBar1.TabIndex = 0
        Me.neroBar1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.neroBar1.Value = 50R
        '
        'StatusLbl
        '
        Me.StatusLbl.Location = New System.Drawing.Point(13, 13)
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Size = New System.Drawing.Size(436, 23)
        Me.StatusLbl.TabIndex = 1
        '
        'Progress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 68)
        Me.ControlBox = False
        Me.Controls.Add(Me.StatusLbl)
        Me.Controls.Add(Me.neroBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Progress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Current Progress"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Private StatusLbl As System.Windows.Forms.Label
    Private neroBar1 As JCS.Components.NeroBar

End Class
