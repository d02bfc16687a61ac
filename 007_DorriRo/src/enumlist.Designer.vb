Partial Class EnumList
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
        Me.AddEnumCmd = New System.Windows.Forms.Button
        Me.RemoveEnumCmd = New System.Windows.Forms.Button
        Me.OKCmd = New System.Windows.Forms.Button
        Me.exListView1 = New ExListBox.EXControls.EXListView
        Me.CancelCmd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'AddEnumCmd
        '
        Me.AddEnumCmd.Image = My.Resources.Resources.Add
        Me.AddEnumCmd.Location = New System.Drawing.Point(12, 13)
        Me.AddEnumCmd.Name = "AddEnumCmd"
        Me.AddEnumCmd.Size = New System.Drawing.Size(38, 38)
        Me.AddEnumCmd.TabIndex = 0
        Me.AddEnumCmd.UseVisualStyleBackColor = True
        AddHandler Me.AddEnumCmd.Click, AddressOf Me.AddEnumCmdClick
        '
        'RemoveEnumCmd
        '
        Me.RemoveEnumCmd.Image = My.Resources.Resources.Delete
        Me.RemoveEnumCmd.Location = New System.Drawing.Point(10, 57)
        Me.RemoveEnumCmd.Name = "RemoveEnumCmd"
        Me.RemoveEnumCmd.Size = New System.Drawing.Size(38, 38)
        Me.RemoveEnumCmd.TabIndex = 1
        Me.RemoveEnumCmd.UseVisualStyleBackColor = True
        AddHandler Me.RemoveEnumCmd.Click, AddressOf Me.RemoveEnumCmdClick
        '
        'OKCmd
        '
        Me.OKCmd.Image = My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(367, 301)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(38, 38)
        Me.OKCmd.TabIndex = 3
        Me.OKCmd.UseVisualStyleBackColor = True
        AddHandler Me.OKCmd.Click, AddressOf Me.OKCmdClick
        '
        'exListView1
        '
        Me.exListView1.ControlPadding = 4
        Me.exListView1.FullRowSelect = True
        Me.exListView1.Location = New System.Drawing.Point(57, 13)
        Me.exListView1.Name = "exListView1"
        Me.exListView1.OwnerDraw = True
        Me.exListView1.Size = New System.Drawing.Size(348, 282)
        Me.exListView1.TabIndex = 4
        Me.exListView1.UseCompatibleStateImageBehavior = False
        Me.exListView1.View = System.Windows.Forms.View.Details
        '
        'CancelCmd
        '
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(323, 301)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(38, 38)
        Me.CancelCmd.TabIndex = 5
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'EnumList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(413, 345)
        Me.Controls.Add(Me.CancelCmd)
        Me.Controls.Add(Me.exListView1)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.RemoveEnumCmd)
        Me.Controls.Add(Me.AddEnumCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "EnumList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Enumeration List"
        AddHandler Me.Shown, AddressOf Me.EnumListShown
        Me.ResumeLayout(False)

    End Sub
    Private AddEnumCmd As System.Windows.Forms.Button
    Private RemoveEnumCmd As System.Windows.Forms.Button
    Private OKCmd As System.Windows.Forms.Button
    Private exListView1 As ExListBox.EXControls.EXListView
    Private CancelCmd As System.Windows.Forms.Button
End Class
