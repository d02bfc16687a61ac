<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IxbedorOpenDlg
    Inherits FileDialogExtenders.FileDialogControlBase
#Region "Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'Control overrides dispose to clean up component list
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Control Designer
    'UPGRADE_NOTE: The following procedure is required by the component designer and can be modified using the component designer.  Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.ProdNameLbl = New System.Windows.Forms.Label()
        Me.SWVerLbl = New System.Windows.Forms.Label()
        Me.SWBuildLbl = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.ConnProdNameLbl = New System.Windows.Forms.Label()
        Me.CalNotesTxt = New System.Windows.Forms.TextBox()
        Me.IcoBox = New System.Windows.Forms.PictureBox()
        CType(Me.IcoBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProdNameLbl
        '
        Me.ProdNameLbl.Location = New System.Drawing.Point(4, 46)
        Me.ProdNameLbl.Name = "ProdNameLbl"
        Me.ProdNameLbl.Size = New System.Drawing.Size(250, 23)
        Me.ProdNameLbl.TabIndex = 0
        Me.ProdNameLbl.Text = "Product Name:"
        '
        'SWVerLbl
        '
        Me.SWVerLbl.Location = New System.Drawing.Point(4, 69)
        Me.SWVerLbl.Name = "SWVerLbl"
        Me.SWVerLbl.Size = New System.Drawing.Size(250, 23)
        Me.SWVerLbl.TabIndex = 1
        Me.SWVerLbl.Text = "SW Version:"
        '
        'SWBuildLbl
        '
        Me.SWBuildLbl.Location = New System.Drawing.Point(4, 92)
        Me.SWBuildLbl.Name = "SWBuildLbl"
        Me.SWBuildLbl.Size = New System.Drawing.Size(250, 23)
        Me.SWBuildLbl.TabIndex = 2
        Me.SWBuildLbl.Text = "SW Build:"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(4, 115)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(250, 23)
        Me.label4.TabIndex = 3
        Me.label4.Text = "Calibration Notes"
        '
        'ConnProdNameLbl
        '
        Me.ConnProdNameLbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnProdNameLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnProdNameLbl.Location = New System.Drawing.Point(3, 0)
        Me.ConnProdNameLbl.Name = "ConnProdNameLbl"
        Me.ConnProdNameLbl.Size = New System.Drawing.Size(250, 35)
        Me.ConnProdNameLbl.TabIndex = 5
        Me.ConnProdNameLbl.Text = "Target Calibrations: "
        Me.ConnProdNameLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CalNotesTxt
        '
        Me.CalNotesTxt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CalNotesTxt.Location = New System.Drawing.Point(4, 142)
        Me.CalNotesTxt.Multiline = True
        Me.CalNotesTxt.Name = "CalNotesTxt"
        Me.CalNotesTxt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.CalNotesTxt.Size = New System.Drawing.Size(249, 190)
        Me.CalNotesTxt.TabIndex = 6
        '
        'IcoBox
        '
        Me.IcoBox.Image = Global.DorriRo.My.Resources.Resources.IxbedorLogo
        Me.IcoBox.Location = New System.Drawing.Point(4, 332)
        Me.IcoBox.Name = "IcoBox"
        Me.IcoBox.Size = New System.Drawing.Size(249, 50)
        Me.IcoBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.IcoBox.TabIndex = 7
        Me.IcoBox.TabStop = False
        '
        'IxbedorOpenDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.IcoBox)
        Me.Controls.Add(Me.CalNotesTxt)
        Me.Controls.Add(Me.ConnProdNameLbl)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.SWBuildLbl)
        Me.Controls.Add(Me.SWVerLbl)
        Me.Controls.Add(Me.ProdNameLbl)
        Me.FileDlgCaption = "Open Ixbedor Calibration"
        Me.FileDlgDefaultViewMode = Win32Types.FolderViewMode.Details
        Me.FileDlgFilter = "Ixbedor Calibration Files (*.sic)|*.sic"
        Me.Name = "IxbedorOpenDlg"
        Me.Size = New System.Drawing.Size(257, 385)
        CType(Me.IcoBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    Private ProdNameLbl As System.Windows.Forms.Label
    Private SWVerLbl As System.Windows.Forms.Label
    Private SWBuildLbl As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private ConnProdNameLbl As System.Windows.Forms.Label
    Private CalNotesTxt As System.Windows.Forms.TextBox
    Private IcoBox As System.Windows.Forms.PictureBox

End Class
