<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class APSProdSettings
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

    ' The rows of SettingsTbl are added in New, one caption and one of these controls each.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SettingsTbl = New System.Windows.Forms.TableLayoutPanel()
        Me.PrimaryTxTxt = New System.Windows.Forms.TextBox()
        Me.SecondaryTxTxt = New System.Windows.Forms.TextBox()
        Me.PrimaryRxTxt = New System.Windows.Forms.TextBox()
        Me.AmpsTxTxt = New System.Windows.Forms.TextBox()
        Me.LogDirTxt = New System.Windows.Forms.TextBox()
        Me.MaxFillNum = New System.Windows.Forms.NumericUpDown()
        Me.DutyPctNum = New System.Windows.Forms.NumericUpDown()
        Me.DutyLenNum = New System.Windows.Forms.NumericUpDown()
        Me.DutyOnNum = New System.Windows.Forms.NumericUpDown()
        Me.DutyOffNum = New System.Windows.Forms.NumericUpDown()
        Me.TempMinNum = New System.Windows.Forms.NumericUpDown()
        Me.TempMaxNum = New System.Windows.Forms.NumericUpDown()
        Me.SerNumLbl = New System.Windows.Forms.Label()
        Me.BrowseCmd = New System.Windows.Forms.Button()
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.CancelCmd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'SettingsTbl
        '
        Me.SettingsTbl.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SettingsTbl.AutoSize = True
        Me.SettingsTbl.ColumnCount = 3
        Me.SettingsTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.SettingsTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SettingsTbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.SettingsTbl.Location = New System.Drawing.Point(12, 12)
        Me.SettingsTbl.Name = "SettingsTbl"
        Me.SettingsTbl.RowCount = 0
        Me.SettingsTbl.Size = New System.Drawing.Size(400, 360)
        Me.SettingsTbl.TabIndex = 0
        '
        'MaxFillNum
        '
        Me.MaxFillNum.Minimum = New Decimal(0)
        Me.MaxFillNum.Maximum = New Decimal(3600)
        Me.MaxFillNum.Name = "MaxFillNum"
        '
        'DutyPctNum
        '
        Me.DutyPctNum.Minimum = New Decimal(1)
        Me.DutyPctNum.Maximum = New Decimal(100)
        Me.DutyPctNum.Name = "DutyPctNum"
        '
        'DutyLenNum
        '
        Me.DutyLenNum.Minimum = New Decimal(1)
        Me.DutyLenNum.Maximum = New Decimal(10000)
        Me.DutyLenNum.Name = "DutyLenNum"
        '
        'DutyOnNum
        '
        Me.DutyOnNum.Minimum = New Decimal(0)
        Me.DutyOnNum.Maximum = New Decimal(100)
        Me.DutyOnNum.DecimalPlaces = 1
        Me.DutyOnNum.Increment = 0.1D
        Me.DutyOnNum.Name = "DutyOnNum"
        '
        'DutyOffNum
        '
        Me.DutyOffNum.Minimum = New Decimal(0)
        Me.DutyOffNum.Maximum = New Decimal(100)
        Me.DutyOffNum.DecimalPlaces = 1
        Me.DutyOffNum.Increment = 0.1D
        Me.DutyOffNum.Name = "DutyOffNum"
        '
        'TempMinNum
        '
        Me.TempMinNum.Minimum = New Decimal(-100)
        Me.TempMinNum.Maximum = New Decimal(300)
        Me.TempMinNum.Name = "TempMinNum"
        '
        'TempMaxNum
        '
        Me.TempMaxNum.Minimum = New Decimal(-100)
        Me.TempMaxNum.Maximum = New Decimal(300)
        Me.TempMaxNum.Name = "TempMaxNum"
        '
        'SerNumLbl
        '
        Me.SerNumLbl.AutoSize = True
        Me.SerNumLbl.Name = "SerNumLbl"
        Me.SerNumLbl.Text = "0000"
        '
        'BrowseCmd
        '
        Me.BrowseCmd.Name = "BrowseCmd"
        Me.BrowseCmd.Size = New System.Drawing.Size(30, 20)
        Me.BrowseCmd.Text = "..."
        Me.BrowseCmd.UseVisualStyleBackColor = True
        '
        'CancelCmd
        '
        Me.CancelCmd.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CancelCmd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelCmd.Image = Global.DorriRo.My.Resources.Resources.Cancel
        Me.CancelCmd.Location = New System.Drawing.Point(330, 392)
        Me.CancelCmd.Name = "CancelCmd"
        Me.CancelCmd.Size = New System.Drawing.Size(38, 38)
        Me.CancelCmd.TabIndex = 2
        Me.CancelCmd.UseVisualStyleBackColor = True
        '
        'OKCmd
        '
        Me.OKCmd.Anchor = CType(System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(374, 392)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(38, 38)
        Me.OKCmd.TabIndex = 1
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'APSProdSettings
        '
        Me.AcceptButton = Me.OKCmd
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelCmd
        Me.ClientSize = New System.Drawing.Size(424, 442)
        Me.Controls.Add(Me.SettingsTbl)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.CancelCmd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "APSProdSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private SettingsTbl As System.Windows.Forms.TableLayoutPanel
    Private PrimaryTxTxt As System.Windows.Forms.TextBox
    Private SecondaryTxTxt As System.Windows.Forms.TextBox
    Private PrimaryRxTxt As System.Windows.Forms.TextBox
    Private AmpsTxTxt As System.Windows.Forms.TextBox
    Private LogDirTxt As System.Windows.Forms.TextBox
    Private MaxFillNum As System.Windows.Forms.NumericUpDown
    Private DutyPctNum As System.Windows.Forms.NumericUpDown
    Private DutyLenNum As System.Windows.Forms.NumericUpDown
    Private DutyOnNum As System.Windows.Forms.NumericUpDown
    Private DutyOffNum As System.Windows.Forms.NumericUpDown
    Private TempMinNum As System.Windows.Forms.NumericUpDown
    Private TempMaxNum As System.Windows.Forms.NumericUpDown
    Private SerNumLbl As System.Windows.Forms.Label
    Private WithEvents BrowseCmd As System.Windows.Forms.Button
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Private WithEvents CancelCmd As System.Windows.Forms.Button
End Class
