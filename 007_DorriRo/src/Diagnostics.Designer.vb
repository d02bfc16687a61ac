<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Diagnostics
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

    Private TimeC As System.Windows.Forms.ColumnHeader
    Private TypeC As System.Windows.Forms.ColumnHeader
    Private AppC As System.Windows.Forms.ColumnHeader
    Private LocationC As System.Windows.Forms.ColumnHeader
    Private DescriptionC As System.Windows.Forms.ColumnHeader
    Private WithEvents LogLst As System.Windows.Forms.ListView
    Private WithEvents RefreshTmr As System.Windows.Forms.Timer
    Private StatStr As System.Windows.Forms.StatusStrip
    Private CountLbl As System.Windows.Forms.ToolStripStatusLabel

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LogLst = New System.Windows.Forms.ListView()
        Me.TimeC = New System.Windows.Forms.ColumnHeader()
        Me.TypeC = New System.Windows.Forms.ColumnHeader()
        Me.AppC = New System.Windows.Forms.ColumnHeader()
        Me.LocationC = New System.Windows.Forms.ColumnHeader()
        Me.DescriptionC = New System.Windows.Forms.ColumnHeader()
        Me.RefreshTmr = New System.Windows.Forms.Timer(Me.components)
        Me.StatStr = New System.Windows.Forms.StatusStrip()
        Me.CountLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatStr.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogLst
        '
        Me.LogLst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TimeC, Me.TypeC, Me.AppC, Me.LocationC, Me.DescriptionC})
        Me.LogLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogLst.FullRowSelect = True
        Me.LogLst.HideSelection = False
        Me.LogLst.Location = New System.Drawing.Point(0, 0)
        Me.LogLst.Name = "LogLst"
        Me.LogLst.Size = New System.Drawing.Size(784, 439)
        Me.LogLst.TabIndex = 0
        Me.LogLst.UseCompatibleStateImageBehavior = False
        Me.LogLst.View = System.Windows.Forms.View.Details
        Me.LogLst.VirtualMode = True
        '
        'TimeC
        '
        Me.TimeC.Text = "Time"
        Me.TimeC.Width = 90
        '
        'TypeC
        '
        Me.TypeC.Text = "Type"
        Me.TypeC.Width = 60
        '
        'AppC
        '
        Me.AppC.Text = "Application"
        Me.AppC.Width = 100
        '
        'LocationC
        '
        Me.LocationC.Text = "Location"
        Me.LocationC.Width = 120
        '
        'DescriptionC
        '
        Me.DescriptionC.Text = "Description"
        Me.DescriptionC.Width = 400
        '
        'RefreshTmr
        '
        Me.RefreshTmr.Enabled = True
        Me.RefreshTmr.Interval = 1000
        '
        'StatStr
        '
        Me.StatStr.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CountLbl})
        Me.StatStr.Location = New System.Drawing.Point(0, 439)
        Me.StatStr.Name = "StatStr"
        Me.StatStr.Size = New System.Drawing.Size(784, 22)
        '
        'CountLbl
        '
        Me.CountLbl.Name = "CountLbl"
        Me.CountLbl.Text = "0 events"
        '
        'Diagnostics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.LogLst)
        Me.Controls.Add(Me.StatStr)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "Diagnostics"
        Me.Text = "Diagnostics"
        Me.StatStr.ResumeLayout(False)
        Me.StatStr.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
