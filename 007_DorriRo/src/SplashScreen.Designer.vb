<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen))
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.picIxbedorLogo = New System.Windows.Forms.PictureBox()
        Me.picIxbedorText = New System.Windows.Forms.PictureBox()
        CType(Me.picIxbedorLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIxbedorText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Poppins", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblVersion.Location = New System.Drawing.Point(150, 300)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(400, 50)
        Me.lblVersion.TabIndex = 3
        Me.lblVersion.Text = "iFace Version: 0.0.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picIxbedorLogo
        '
        Me.picIxbedorLogo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picIxbedorLogo.BackColor = System.Drawing.Color.Transparent
        Me.picIxbedorLogo.ErrorImage = Nothing
        Me.picIxbedorLogo.Image = Global.DorriRo.My.Resources.Resources.SplashLogo
        Me.picIxbedorLogo.Location = New System.Drawing.Point(250, 50)
        Me.picIxbedorLogo.Name = "picIxbedorLogo"
        Me.picIxbedorLogo.Size = New System.Drawing.Size(200, 150)
        Me.picIxbedorLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIxbedorLogo.TabIndex = 4
        Me.picIxbedorLogo.TabStop = False
        '
        'picIxbedorText
        '
        Me.picIxbedorText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picIxbedorText.BackColor = System.Drawing.Color.Transparent
        Me.picIxbedorText.ErrorImage = Nothing
        Me.picIxbedorText.Image = Global.DorriRo.My.Resources.Resources.SplashText
        Me.picIxbedorText.Location = New System.Drawing.Point(150, 230)
        Me.picIxbedorText.Name = "picIxbedorText"
        Me.picIxbedorText.Size = New System.Drawing.Size(400, 56)
        Me.picIxbedorText.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIxbedorText.TabIndex = 5
        Me.picIxbedorText.TabStop = False
        '
        'SplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(55, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(700, 400)
        Me.Controls.Add(Me.picIxbedorText)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.picIxbedorLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.Text = "SplashScreen"
        CType(Me.picIxbedorLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIxbedorText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents picIxbedorLogo As System.Windows.Forms.PictureBox
    Friend WithEvents picIxbedorText As System.Windows.Forms.PictureBox

End Class
