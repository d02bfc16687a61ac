<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LeakTest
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
        Me.components = New System.ComponentModel.Container()
        Me.mmTimer = New Multimedia.Timer(Me.components)
        Me.SuspendLayout()
        '
        'mmTimer
        '
        Me.mmTimer.Mode = Multimedia.TimerMode.Periodic
        Me.mmTimer.Period = 50
        Me.mmTimer.Resolution = 1
        Me.mmTimer.SynchronizingObject = Me
        '
        'LeakTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.DockAreas = CType(WeifenLuo.WinFormsUI.Docking.DockAreas.Document, WeifenLuo.WinFormsUI.Docking.DockAreas)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "LeakTest"
        Me.Text = "LeakTest"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents mmTimer As Multimedia.Timer
End Class
