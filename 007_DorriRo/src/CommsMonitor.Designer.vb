<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommsMonitor
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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

    Private Data As System.Windows.Forms.ColumnHeader
    Private TimeC As System.Windows.Forms.ColumnHeader
    Private ComsLst As DorriRo.FFListView

    Private Sub InitializeComponent()
        Me.ComsLst = New DorriRo.FFListView()
        Me.TimeC = New System.Windows.Forms.ColumnHeader()
        Me.Data = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'ComsLst
        '
        Me.ComsLst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TimeC, Me.Data})
        Me.ComsLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComsLst.HideSelection = False
        Me.ComsLst.Location = New System.Drawing.Point(0, 0)
        Me.ComsLst.Name = "ComsLst"
        Me.ComsLst.Size = New System.Drawing.Size(284, 261)
        Me.ComsLst.TabIndex = 0
        Me.ComsLst.UseCompatibleStateImageBehavior = False
        Me.ComsLst.View = System.Windows.Forms.View.Details
        '
        'TimeC
        '
        Me.TimeC.Text = "Time mS"
        '
        'Data
        '
        Me.Data.Text = "Data"
        Me.Data.Width = 200
        '
        'CommsMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.ComsLst)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "CommsMonitor"
        Me.Text = "CommsMonitor"
        Me.ResumeLayout(False)

    End Sub
End Class
