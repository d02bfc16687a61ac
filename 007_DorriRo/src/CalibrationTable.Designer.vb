<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrationTable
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

        Me.components = New System.ComponentModel.Container()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint1 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(4.0R, 50.0R)
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint2 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(4.0R, 50.0R)
        Me.MainTable = New ConfigText.InterpTable()
        Me.MainChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OKCmd = New System.Windows.Forms.Button()
        Me.CalTableLbl = New System.Windows.Forms.Label()
        Me.ValueYLbl = New System.Windows.Forms.Label()
        Me.ValueXLbl = New System.Windows.Forms.Label()
        Me.CompExpand = New System.Windows.Forms.Button()
        Me.CompTable = New ConfigText.InterpTable()
        Me.CompChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CompCombo = New System.Windows.Forms.ComboBox()
        CType(Me.MainChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CompChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainTable
        '
        Me.MainTable.AllowMenu = True
        Me.MainTable.BoxHeight = 25
        Me.MainTable.BoxWidth = 35
        Me.MainTable.CtlName = Nothing
        Me.MainTable.Enabled = False
        Me.MainTable.FixedTopAxis = False
        Me.MainTable.FullSize = True
        Me.MainTable.Location = New System.Drawing.Point(11, 38)
        Me.MainTable.Name = "MainTable"
        Me.MainTable.NoHighlightTop = True
        Me.MainTable.ProtectFirst2 = False
        Me.MainTable.ProtectTop = False
        Me.MainTable.Size = New System.Drawing.Size(426, 71)
        Me.MainTable.TabIndex = 0
        Me.MainTable.xDimension = 11
        Me.MainTable.xFormat = "F0"
        Me.MainTable.XLabel = Nothing
        Me.MainTable.yDimension = 2
        Me.MainTable.yFormat = "F0"
        Me.MainTable.YLabel = Nothing
        Me.MainTable.zFormat = Nothing
        '
        'MainChart
        '
        ChartArea1.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.TopBottom
        ChartArea1.BackImageAlignment = System.Windows.Forms.DataVisualization.Charting.ChartImageAlignmentStyle.Top
        ChartArea1.BackSecondaryColor = System.Drawing.Color.Silver
        ChartArea1.InnerPlotPosition.Auto = False
        ChartArea1.InnerPlotPosition.Height = 80.08644!
        ChartArea1.InnerPlotPosition.Width = 88.2525!
        ChartArea1.InnerPlotPosition.X = 10.07196!
        ChartArea1.InnerPlotPosition.Y = 5.0266!
        ChartArea1.Name = "ChartArea1"
        Me.MainChart.ChartAreas.Add(ChartArea1)
        Me.MainChart.Location = New System.Drawing.Point(13, 137)
        Me.MainChart.Name = "MainChart"
        Series1.BorderWidth = 3
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series1.Legend = "Legend1"
        Series1.Name = "Calibration"
        Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Int32
        Series1.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Series2.BorderColor = System.Drawing.Color.Black
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series2.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series2.Name = "Live"
        Series2.Points.Add(DataPoint1)
        Me.MainChart.Series.Add(Series1)
        Me.MainChart.Series.Add(Series2)
        Me.MainChart.Size = New System.Drawing.Size(426, 204)
        Me.MainChart.TabIndex = 1
        Me.MainChart.Text = "chart1"
        '
        'timer1
        '
        Me.timer1.Enabled = True
        '
        'OKCmd
        '
        Me.OKCmd.Image = Global.DorriRo.My.Resources.Resources.OK
        Me.OKCmd.Location = New System.Drawing.Point(396, 347)
        Me.OKCmd.Name = "OKCmd"
        Me.OKCmd.Size = New System.Drawing.Size(42, 39)
        Me.OKCmd.TabIndex = 2
        Me.OKCmd.UseVisualStyleBackColor = True
        '
        'CalTableLbl
        '
        Me.CalTableLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalTableLbl.Location = New System.Drawing.Point(118, 13)
        Me.CalTableLbl.Name = "CalTableLbl"
        Me.CalTableLbl.Size = New System.Drawing.Size(211, 37)
        Me.CalTableLbl.TabIndex = 4
        Me.CalTableLbl.Text = "label1"
        Me.CalTableLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValueYLbl
        '
        Me.ValueYLbl.BackColor = System.Drawing.Color.Transparent
        Me.ValueYLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueYLbl.Location = New System.Drawing.Point(11, 116)
        Me.ValueYLbl.Name = "ValueYLbl"
        Me.ValueYLbl.Size = New System.Drawing.Size(101, 24)
        Me.ValueYLbl.TabIndex = 5
        Me.ValueYLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValueXLbl
        '
        Me.ValueXLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueXLbl.Location = New System.Drawing.Point(12, 347)
        Me.ValueXLbl.Name = "ValueXLbl"
        Me.ValueXLbl.Size = New System.Drawing.Size(425, 38)
        Me.ValueXLbl.TabIndex = 6
        Me.ValueXLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CompExpand
        '
        Me.CompExpand.Location = New System.Drawing.Point(406, 0)
        Me.CompExpand.Name = "CompExpand"
        Me.CompExpand.Size = New System.Drawing.Size(33, 32)
        Me.CompExpand.TabIndex = 7
        Me.CompExpand.Text = ">>"
        Me.CompExpand.UseVisualStyleBackColor = True
        '
        'CompTable
        '
        Me.CompTable.AllowMenu = True
        Me.CompTable.BoxHeight = 25
        Me.CompTable.BoxWidth = 35
        Me.CompTable.CtlName = Nothing
        Me.CompTable.Enabled = False
        Me.CompTable.FixedTopAxis = False
        Me.CompTable.FullSize = True
        Me.CompTable.Location = New System.Drawing.Point(460, 38)
        Me.CompTable.Name = "CompTable"
        Me.CompTable.NoHighlightTop = True
        Me.CompTable.ProtectFirst2 = False
        Me.CompTable.ProtectTop = False
        Me.CompTable.Size = New System.Drawing.Size(426, 71)
        Me.CompTable.TabIndex = 0
        Me.CompTable.xDimension = 11
        Me.CompTable.xFormat = "F0"
        Me.CompTable.XLabel = Nothing
        Me.CompTable.yDimension = 2
        Me.CompTable.yFormat = "F0"
        Me.CompTable.YLabel = Nothing
        Me.CompTable.zFormat = Nothing
        '
        'CompChart
        '
        ChartArea2.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.TopBottom
        ChartArea2.BackImageAlignment = System.Windows.Forms.DataVisualization.Charting.ChartImageAlignmentStyle.Top
        ChartArea2.BackSecondaryColor = System.Drawing.Color.Silver
        ChartArea2.InnerPlotPosition.Auto = False
        ChartArea2.InnerPlotPosition.Height = 78.18086!
        ChartArea2.InnerPlotPosition.Width = 88.2525!
        ChartArea2.InnerPlotPosition.X = 10.07196!
        ChartArea2.InnerPlotPosition.Y = 10.0!
        ChartArea2.Name = "ChartArea1"
        Me.CompChart.ChartAreas.Add(ChartArea2)
        Me.CompChart.Location = New System.Drawing.Point(462, 137)
        Me.CompChart.Name = "CompChart"
        Series3.BorderWidth = 3
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series3.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series3.Legend = "Legend1"
        Series3.Name = "Calibration"
        Series3.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Int32
        Series3.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Series4.BorderColor = System.Drawing.Color.Black
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series4.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series4.Name = "Live"
        Series4.Points.Add(DataPoint2)
        Me.CompChart.Series.Add(Series3)
        Me.CompChart.Series.Add(Series4)
        Me.CompChart.Size = New System.Drawing.Size(426, 204)
        Me.CompChart.TabIndex = 1
        Me.CompChart.Text = "chart1"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(567, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(211, 37)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "label1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CompCombo
        '
        Me.CompCombo.FormattingEnabled = True
        Me.CompCombo.Location = New System.Drawing.Point(571, 24)
        Me.CompCombo.Name = "CompCombo"
        Me.CompCombo.Size = New System.Drawing.Size(207, 21)
        Me.CompCombo.TabIndex = 8
        '
        'CalibrationTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(445, 398)
        Me.Controls.Add(Me.CompCombo)
        Me.Controls.Add(Me.CompExpand)
        Me.Controls.Add(Me.ValueYLbl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CalTableLbl)
        Me.Controls.Add(Me.OKCmd)
        Me.Controls.Add(Me.CompChart)
        Me.Controls.Add(Me.MainChart)
        Me.Controls.Add(Me.CompTable)
        Me.Controls.Add(Me.MainTable)
        Me.Controls.Add(Me.ValueXLbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "CalibrationTable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CalibrationTable"
        CType(Me.MainChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CompChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private ValueYLbl As System.Windows.Forms.Label
    Private ValueXLbl As System.Windows.Forms.Label
    Private CalTableLbl As System.Windows.Forms.Label
    Private WithEvents OKCmd As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Private MainChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Private WithEvents MainTable As ConfigText.InterpTable
    Friend WithEvents CompExpand As System.Windows.Forms.Button
    Private WithEvents CompTable As ConfigText.InterpTable
    Private WithEvents CompChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CompCombo As System.Windows.Forms.ComboBox
End Class
