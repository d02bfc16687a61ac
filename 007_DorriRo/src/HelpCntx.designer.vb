<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HelpCntx
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private WithEvents HelpTxtBox As System.Windows.Forms.RichTextBox
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HelpCntx))
        Me.HelpTxtBox = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'HelpTxtBox
        '
        Me.HelpTxtBox.BackColor = System.Drawing.Color.White
        Me.HelpTxtBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpTxtBox.Location = New System.Drawing.Point(0, 0)
        Me.HelpTxtBox.Name = "HelpTxtBox"
        Me.HelpTxtBox.Size = New System.Drawing.Size(284, 262)
        Me.HelpTxtBox.TabIndex = 0
        Me.HelpTxtBox.Text = ""
        '
        'HelpCntx
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.HelpTxtBox)
        Me.DockAreas = CType(((WeifenLuo.WinFormsUI.Docking.DockAreas.Float Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft) _
        Or WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight), WeifenLuo.WinFormsUI.Docking.DockAreas)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HideOnClose = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HelpCntx"
        Me.Text = "Context Help"
        Me.ResumeLayout(False)

    End Sub
End Class
