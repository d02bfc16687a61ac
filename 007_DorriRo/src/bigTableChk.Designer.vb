<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class bigTableChk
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
        Me.components = New System.ComponentModel.Container()
        Me.interpTable1 = New ConfigText.InterpTable()
        Me.SuspendLayout()
        '
        'interpTable1
        '
        Me.interpTable1.AllowMenu = False
        Me.interpTable1.BoxHeight = 18
        Me.interpTable1.BoxWidth = 35
        Me.interpTable1.CtlName = "Up Torque Map"
        Me.interpTable1.FixedTopAxis = False
        Me.interpTable1.FullSize = False
        Me.interpTable1.Location = New System.Drawing.Point(12, 12)
        Me.interpTable1.Name = "interpTable1"
        Me.interpTable1.ProtectFirst2 = False
        Me.interpTable1.ProtectTop = False
        Me.interpTable1.Size = New System.Drawing.Size(386, 76)
        Me.interpTable1.TabIndex = 0
        Me.interpTable1.xDimension = 7
        Me.interpTable1.xFormat = "F0"
        Me.interpTable1.XLabel = ""
        Me.interpTable1.yDimension = 4
        Me.interpTable1.yFormat = "F3"
        Me.interpTable1.YLabel = ""
        Me.interpTable1.zFormat = "F0"
        '
        'bigTableChk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 406)
        Me.Controls.Add(Me.interpTable1)
        Me.Name = "bigTableChk"
        Me.Text = "bigTableChk"
        Me.ResumeLayout(False)

    End Sub
    Private interpTable1 As ConfigText.InterpTable
End Class
