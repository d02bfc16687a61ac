Partial Class UnmatchedItems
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
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.tabPage1 = New System.Windows.Forms.TabPage()
        Me.tabPage2 = New System.Windows.Forms.TabPage()
        Me.LostLst = New System.Windows.Forms.ListBox()
        Me.tabControl1.SuspendLayout()
        Me.tabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabControl1
        '
        Me.tabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabControl1.Controls.Add(Me.tabPage1)
        Me.tabControl1.Controls.Add(Me.tabPage2)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl1.Location = New System.Drawing.Point(0, 0)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 0
        Me.tabControl1.Size = New System.Drawing.Size(388, 507)
        Me.tabControl1.TabIndex = 0
        '
        'tabPage1
        '
        Me.tabPage1.Controls.Add(Me.LostLst)
        Me.tabPage1.Location = New System.Drawing.Point(4, 4)
        Me.tabPage1.Name = "tabPage1"
        Me.tabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage1.Size = New System.Drawing.Size(380, 481)
        Me.tabPage1.TabIndex = 0
        Me.tabPage1.Text = "Non matching list"
        Me.tabPage1.UseVisualStyleBackColor = True
        '
        'tabPage2
        '
        Me.tabPage2.Location = New System.Drawing.Point(4, 4)
        Me.tabPage2.Name = "tabPage2"
        Me.tabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPage2.Size = New System.Drawing.Size(380, 481)
        Me.tabPage2.TabIndex = 1
        Me.tabPage2.Text = "Non matching controls"
        Me.tabPage2.UseVisualStyleBackColor = True
        '
        'LostLst
        '
        Me.LostLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LostLst.FormattingEnabled = True
        Me.LostLst.Location = New System.Drawing.Point(3, 3)
        Me.LostLst.Name = "LostLst"
        Me.LostLst.Size = New System.Drawing.Size(374, 475)
        Me.LostLst.TabIndex = 0
        '
        'UnmatchedItems
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(388, 507)
        Me.Controls.Add(Me.tabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "UnmatchedItems"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Calibration issues"
        Me.TopMost = True
        AddHandler Me.FormClosing, AddressOf Me.UnmatchedItemsFormClosing
        Me.tabControl1.ResumeLayout(False)
        Me.tabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private tabPage2 As System.Windows.Forms.TabPage
    Private LostLst As System.Windows.Forms.ListBox
    Private tabPage1 As System.Windows.Forms.TabPage
    Private tabControl1 As System.Windows.Forms.TabControl
End Class
