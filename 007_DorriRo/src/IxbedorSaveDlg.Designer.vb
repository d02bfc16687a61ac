<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IxbedorSaveDlg
    Inherits FileDialogExtenders.FileDialogControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.CalNotesLbl = New System.Windows.Forms.Label()
        Me.CalNotesTxt = New System.Windows.Forms.TextBox()
        Me.LogoBox = New System.Windows.Forms.PictureBox()
        Me.SWBuildLbl = New System.Windows.Forms.Label()
        Me.SWVerLbl = New System.Windows.Forms.Label()
        Me.ProdNameLbl = New System.Windows.Forms.Label()
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CalNotesLbl
        '
        Me.CalNotesLbl.AutoSize = True
        Me.CalNotesLbl.Location = New System.Drawing.Point(4, 102)
        Me.CalNotesLbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CalNotesLbl.Name = "CalNotesLbl"
        Me.CalNotesLbl.Size = New System.Drawing.Size(130, 20)
        Me.CalNotesLbl.TabIndex = 1
        Me.CalNotesLbl.Text = "Calibration Notes"
        '
        'CalNotesTxt
        '
        Me.CalNotesTxt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CalNotesTxt.BackColor = System.Drawing.Color.White
        Me.CalNotesTxt.Location = New System.Drawing.Point(4, 126)
        Me.CalNotesTxt.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CalNotesTxt.Multiline = True
        Me.CalNotesTxt.Name = "CalNotesTxt"
        Me.CalNotesTxt.ReadOnly = True
        Me.CalNotesTxt.Size = New System.Drawing.Size(822, 253)
        Me.CalNotesTxt.TabIndex = 2
        '
        'LogoBox
        '
        Me.LogoBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogoBox.Location = New System.Drawing.Point(9, 391)
        Me.LogoBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LogoBox.Name = "LogoBox"
        Me.LogoBox.Size = New System.Drawing.Size(819, 120)
        Me.LogoBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoBox.TabIndex = 0
        Me.LogoBox.TabStop = False
        '
        'SWBuildLbl
        '
        Me.SWBuildLbl.Location = New System.Drawing.Point(4, 57)
        Me.SWBuildLbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SWBuildLbl.Name = "SWBuildLbl"
        Me.SWBuildLbl.Size = New System.Drawing.Size(375, 35)
        Me.SWBuildLbl.TabIndex = 5
        Me.SWBuildLbl.Text = "SW Build:"
        '
        'SWVerLbl
        '
        Me.SWVerLbl.Location = New System.Drawing.Point(453, 22)
        Me.SWVerLbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SWVerLbl.Name = "SWVerLbl"
        Me.SWVerLbl.Size = New System.Drawing.Size(375, 35)
        Me.SWVerLbl.TabIndex = 4
        Me.SWVerLbl.Text = "SW Version:"
        '
        'ProdNameLbl
        '
        Me.ProdNameLbl.Location = New System.Drawing.Point(4, 22)
        Me.ProdNameLbl.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ProdNameLbl.Name = "ProdNameLbl"
        Me.ProdNameLbl.Size = New System.Drawing.Size(375, 35)
        Me.ProdNameLbl.TabIndex = 3
        Me.ProdNameLbl.Text = "Product Name:"
        '
        'IxbedorSaveDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SWBuildLbl)
        Me.Controls.Add(Me.SWVerLbl)
        Me.Controls.Add(Me.ProdNameLbl)
        Me.Controls.Add(Me.CalNotesTxt)
        Me.Controls.Add(Me.CalNotesLbl)
        Me.Controls.Add(Me.LogoBox)
        Me.FileDlgDefaultExt = "sic"
        Me.FileDlgOkCaption = "&Save"
        Me.FileDlgStartLocation = FileDialogExtenders.AddonWindowLocation.Right
        Me.FileDlgType = Win32Types.FileDialogType.SaveFileDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "IxbedorSaveDlg"
        Me.Size = New System.Drawing.Size(832, 515)
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LogoBox As System.Windows.Forms.PictureBox
    Friend WithEvents CalNotesLbl As System.Windows.Forms.Label
    Friend WithEvents CalNotesTxt As System.Windows.Forms.TextBox
    Private WithEvents SWBuildLbl As System.Windows.Forms.Label
    Private WithEvents SWVerLbl As System.Windows.Forms.Label
    Private WithEvents ProdNameLbl As System.Windows.Forms.Label

End Class
