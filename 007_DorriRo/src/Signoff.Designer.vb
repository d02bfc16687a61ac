<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Signoff
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
        Me.components = New System.ComponentModel.Container()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.mmTimer = New Multimedia.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ShowStatusLbl = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Test04Chk = New System.Windows.Forms.CheckBox()
        Me.Test03Chk = New System.Windows.Forms.CheckBox()
        Me.Test02Chk = New System.Windows.Forms.CheckBox()
        Me.Test01Chk = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CurrentLbl = New System.Windows.Forms.Label()
        Me.FeedbackLbl = New System.Windows.Forms.Label()
        Me.DemandLbl = New System.Windows.Forms.Label()
        Me.TempLbl = New System.Windows.Forms.Label()
        Me.VoltLbl = New System.Windows.Forms.Label()
        Me.PresLbl = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LeakTestTxt = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LeakWaitTxt = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TestLoopsTxt = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.AutoIdleTxt = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PaddleIdleTxt = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ControlLenTxt = New System.Windows.Forms.TextBox()
        Me.ControlStartBitTxt = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ControlIDTxt = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NotesTxt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SNumTxt = New System.Windows.Forms.TextBox()
        Me.BrowseFoldCmd = New System.Windows.Forms.Button()
        Me.FolderTxt = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.OpenCfgCmd = New System.Windows.Forms.ToolStripButton()
        Me.RunCmd = New System.Windows.Forms.ToolStripButton()
        Me.StopCmd = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanel1.SuspendLayout()
        If Type.GetType("Mono.Runtime") Is Nothing Then CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit() ' Mono's Chart throws NotImplementedException here
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mmTimer
        '
        Me.mmTimer.Mode = Multimedia.TimerMode.Periodic
        Me.mmTimer.Period = 50
        Me.mmTimer.Resolution = 1
        Me.mmTimer.SynchronizingObject = Me
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.Chart1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 350.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(855, 651)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Chart1
        '
        ' Mono's Chart is a skeleton that refuses areas, legends and series, so it stays empty there.
        If Type.GetType("Mono.Runtime") Is Nothing Then
        ChartArea2.AxisX.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea2.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea2.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea2)
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Legend2.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend2)
        Me.Chart1.Location = New System.Drawing.Point(3, 353)
        Me.Chart1.Name = "Chart1"
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.Color = System.Drawing.Color.Blue
        Series3.IsXValueIndexed = True
        Series3.Legend = "Legend1"
        Series3.Name = "Demand"
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series4.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series4.IsXValueIndexed = True
        Series4.Legend = "Legend1"
        Series4.Name = "Feedback"
        Series4.XAxisType = System.Windows.Forms.DataVisualization.Charting.AxisType.Secondary
        Me.Chart1.Series.Add(Series3)
        Me.Chart1.Series.Add(Series4)
        End If
        Me.Chart1.Size = New System.Drawing.Size(849, 295)
        Me.Chart1.TabIndex = 0
        Me.Chart1.Text = "Chart1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(849, 344)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(841, 318)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Test"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ShowStatusLbl)
        Me.GroupBox5.Location = New System.Drawing.Point(10, 208)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(825, 79)
        Me.GroupBox5.TabIndex = 12
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Status"
        '
        'ShowStatusLbl
        '
        Me.ShowStatusLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowStatusLbl.Location = New System.Drawing.Point(6, 16)
        Me.ShowStatusLbl.Name = "ShowStatusLbl"
        Me.ShowStatusLbl.Size = New System.Drawing.Size(813, 33)
        Me.ShowStatusLbl.TabIndex = 9
        Me.ShowStatusLbl.Text = "Waiting"
        Me.ShowStatusLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Test04Chk)
        Me.GroupBox4.Controls.Add(Me.Test03Chk)
        Me.GroupBox4.Controls.Add(Me.Test02Chk)
        Me.GroupBox4.Controls.Add(Me.Test01Chk)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 112)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(825, 90)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Test"
        '
        'Test04Chk
        '
        Me.Test04Chk.Checked = True
        Me.Test04Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test04Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test04Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test04Chk.Location = New System.Drawing.Point(246, 49)
        Me.Test04Chk.Name = "Test04Chk"
        Me.Test04Chk.Size = New System.Drawing.Size(179, 24)
        Me.Test04Chk.TabIndex = 12
        Me.Test04Chk.Text = "Leak test"
        Me.Test04Chk.UseVisualStyleBackColor = True
        '
        'Test03Chk
        '
        Me.Test03Chk.Checked = True
        Me.Test03Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test03Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test03Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test03Chk.Location = New System.Drawing.Point(246, 19)
        Me.Test03Chk.Name = "Test03Chk"
        Me.Test03Chk.Size = New System.Drawing.Size(177, 24)
        Me.Test03Chk.TabIndex = 9
        Me.Test03Chk.Text = "Step test"
        Me.Test03Chk.UseVisualStyleBackColor = True
        '
        'Test02Chk
        '
        Me.Test02Chk.Checked = True
        Me.Test02Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test02Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test02Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test02Chk.Location = New System.Drawing.Point(9, 49)
        Me.Test02Chk.Name = "Test02Chk"
        Me.Test02Chk.Size = New System.Drawing.Size(177, 24)
        Me.Test02Chk.TabIndex = 10
        Me.Test02Chk.Text = "Ramp test"
        Me.Test02Chk.UseVisualStyleBackColor = True
        '
        'Test01Chk
        '
        Me.Test01Chk.Checked = True
        Me.Test01Chk.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Test01Chk.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.Test01Chk.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Test01Chk.Location = New System.Drawing.Point(10, 19)
        Me.Test01Chk.Name = "Test01Chk"
        Me.Test01Chk.Size = New System.Drawing.Size(175, 24)
        Me.Test01Chk.TabIndex = 11
        Me.Test01Chk.Text = "Paddle test"
        Me.Test01Chk.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CurrentLbl)
        Me.GroupBox3.Controls.Add(Me.FeedbackLbl)
        Me.GroupBox3.Controls.Add(Me.DemandLbl)
        Me.GroupBox3.Controls.Add(Me.TempLbl)
        Me.GroupBox3.Controls.Add(Me.VoltLbl)
        Me.GroupBox3.Controls.Add(Me.PresLbl)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(825, 100)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Live Status"
        '
        'CurrentLbl
        '
        Me.CurrentLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentLbl.Location = New System.Drawing.Point(247, 62)
        Me.CurrentLbl.Name = "CurrentLbl"
        Me.CurrentLbl.Size = New System.Drawing.Size(235, 23)
        Me.CurrentLbl.TabIndex = 9
        Me.CurrentLbl.Text = "Current:"
        '
        'FeedbackLbl
        '
        Me.FeedbackLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FeedbackLbl.Location = New System.Drawing.Point(247, 39)
        Me.FeedbackLbl.Name = "FeedbackLbl"
        Me.FeedbackLbl.Size = New System.Drawing.Size(235, 23)
        Me.FeedbackLbl.TabIndex = 8
        Me.FeedbackLbl.Text = "Feedback:"
        '
        'DemandLbl
        '
        Me.DemandLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DemandLbl.Location = New System.Drawing.Point(247, 16)
        Me.DemandLbl.Name = "DemandLbl"
        Me.DemandLbl.Size = New System.Drawing.Size(235, 23)
        Me.DemandLbl.TabIndex = 7
        Me.DemandLbl.Text = "Demand: "
        '
        'TempLbl
        '
        Me.TempLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TempLbl.Location = New System.Drawing.Point(6, 62)
        Me.TempLbl.Name = "TempLbl"
        Me.TempLbl.Size = New System.Drawing.Size(235, 23)
        Me.TempLbl.TabIndex = 4
        Me.TempLbl.Text = "Temp: "
        '
        'VoltLbl
        '
        Me.VoltLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VoltLbl.Location = New System.Drawing.Point(6, 39)
        Me.VoltLbl.Name = "VoltLbl"
        Me.VoltLbl.Size = New System.Drawing.Size(235, 23)
        Me.VoltLbl.TabIndex = 5
        Me.VoltLbl.Text = "Voltage:"
        '
        'PresLbl
        '
        Me.PresLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PresLbl.Location = New System.Drawing.Point(6, 16)
        Me.PresLbl.Name = "PresLbl"
        Me.PresLbl.Size = New System.Drawing.Size(235, 23)
        Me.PresLbl.TabIndex = 6
        Me.PresLbl.Text = "Pressure: "
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(841, 318)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Control"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LeakTestTxt)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.LeakWaitTxt)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.TestLoopsTxt)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.AutoIdleTxt)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.PaddleIdleTxt)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.ControlLenTxt)
        Me.GroupBox2.Controls.Add(Me.ControlStartBitTxt)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ControlIDTxt)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(828, 87)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Test Control"
        '
        'LeakTestTxt
        '
        Me.LeakTestTxt.Location = New System.Drawing.Point(448, 39)
        Me.LeakTestTxt.Name = "LeakTestTxt"
        Me.LeakTestTxt.Size = New System.Drawing.Size(86, 20)
        Me.LeakTestTxt.TabIndex = 20
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(362, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(55, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Leak Test"
        '
        'LeakWaitTxt
        '
        Me.LeakWaitTxt.Location = New System.Drawing.Point(448, 13)
        Me.LeakWaitTxt.Name = "LeakWaitTxt"
        Me.LeakWaitTxt.Size = New System.Drawing.Size(86, 20)
        Me.LeakWaitTxt.TabIndex = 18
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(362, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Leak Valve Lock"
        '
        'TestLoopsTxt
        '
        Me.TestLoopsTxt.Location = New System.Drawing.Point(270, 65)
        Me.TestLoopsTxt.Name = "TestLoopsTxt"
        Me.TestLoopsTxt.Size = New System.Drawing.Size(86, 20)
        Me.TestLoopsTxt.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(184, 68)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Test Loops"
        '
        'AutoIdleTxt
        '
        Me.AutoIdleTxt.Location = New System.Drawing.Point(270, 39)
        Me.AutoIdleTxt.Name = "AutoIdleTxt"
        Me.AutoIdleTxt.Size = New System.Drawing.Size(86, 20)
        Me.AutoIdleTxt.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(184, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Auto Idle"
        '
        'PaddleIdleTxt
        '
        Me.PaddleIdleTxt.Location = New System.Drawing.Point(270, 13)
        Me.PaddleIdleTxt.Name = "PaddleIdleTxt"
        Me.PaddleIdleTxt.Size = New System.Drawing.Size(86, 20)
        Me.PaddleIdleTxt.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(184, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Paddle Idle"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Control Length"
        '
        'ControlLenTxt
        '
        Me.ControlLenTxt.Location = New System.Drawing.Point(92, 65)
        Me.ControlLenTxt.Name = "ControlLenTxt"
        Me.ControlLenTxt.Size = New System.Drawing.Size(86, 20)
        Me.ControlLenTxt.TabIndex = 10
        '
        'ControlStartBitTxt
        '
        Me.ControlStartBitTxt.Location = New System.Drawing.Point(92, 39)
        Me.ControlStartBitTxt.Name = "ControlStartBitTxt"
        Me.ControlStartBitTxt.Size = New System.Drawing.Size(86, 20)
        Me.ControlStartBitTxt.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Control Start Bit"
        '
        'ControlIDTxt
        '
        Me.ControlIDTxt.Location = New System.Drawing.Point(92, 13)
        Me.ControlIDTxt.Name = "ControlIDTxt"
        Me.ControlIDTxt.Size = New System.Drawing.Size(86, 20)
        Me.ControlIDTxt.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Control ID"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.NotesTxt)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.SNumTxt)
        Me.GroupBox1.Controls.Add(Me.BrowseFoldCmd)
        Me.GroupBox1.Controls.Add(Me.FolderTxt)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(828, 187)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Log File"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Notes"
        '
        'NotesTxt
        '
        Me.NotesTxt.Location = New System.Drawing.Point(82, 69)
        Me.NotesTxt.Multiline = True
        Me.NotesTxt.Name = "NotesTxt"
        Me.NotesTxt.Size = New System.Drawing.Size(740, 111)
        Me.NotesTxt.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Serial Number"
        '
        'SNumTxt
        '
        Me.SNumTxt.Location = New System.Drawing.Point(82, 43)
        Me.SNumTxt.Name = "SNumTxt"
        Me.SNumTxt.Size = New System.Drawing.Size(221, 20)
        Me.SNumTxt.TabIndex = 3
        '
        'BrowseFoldCmd
        '
        Me.BrowseFoldCmd.Image = Global.DorriRo.My.Resources.Resources._Goto
        Me.BrowseFoldCmd.Location = New System.Drawing.Point(309, 10)
        Me.BrowseFoldCmd.Name = "BrowseFoldCmd"
        Me.BrowseFoldCmd.Size = New System.Drawing.Size(32, 32)
        Me.BrowseFoldCmd.TabIndex = 2
        Me.BrowseFoldCmd.UseVisualStyleBackColor = True
        '
        'FolderTxt
        '
        Me.FolderTxt.Location = New System.Drawing.Point(82, 17)
        Me.FolderTxt.Name = "FolderTxt"
        Me.FolderTxt.Size = New System.Drawing.Size(221, 20)
        Me.FolderTxt.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Log to Folder"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 676)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(855, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenCfgCmd, Me.RunCmd, Me.StopCmd})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(855, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'OpenCfgCmd
        '
        Me.OpenCfgCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenCfgCmd.Image = Global.DorriRo.My.Resources.Resources.Opts
        Me.OpenCfgCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenCfgCmd.Name = "OpenCfgCmd"
        Me.OpenCfgCmd.Size = New System.Drawing.Size(23, 22)
        Me.OpenCfgCmd.Text = "ToolStripButton1"
        '
        'RunCmd
        '
        Me.RunCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RunCmd.Image = Global.DorriRo.My.Resources.Resources.Send
        Me.RunCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RunCmd.Name = "RunCmd"
        Me.RunCmd.Size = New System.Drawing.Size(23, 22)
        Me.RunCmd.Text = "Run Tests"
        '
        'StopCmd
        '
        Me.StopCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StopCmd.Enabled = False
        Me.StopCmd.Image = Global.DorriRo.My.Resources.Resources._Stop
        Me.StopCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StopCmd.Name = "StopCmd"
        Me.StopCmd.Size = New System.Drawing.Size(23, 22)
        Me.StopCmd.Text = "Stop Tests"
        '
        'Signoff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(855, 698)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Signoff"
        Me.Text = "Signoff Test"
        Me.TableLayoutPanel1.ResumeLayout(False)
        If Type.GetType("Mono.Runtime") Is Nothing Then CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit() ' Mono's Chart throws NotImplementedException here
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents mmTimer As Multimedia.Timer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents OpenCfgCmd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SNumTxt As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFoldCmd As System.Windows.Forms.Button
    Friend WithEvents FolderTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents ShowStatusLbl As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NotesTxt As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ControlLenTxt As System.Windows.Forms.TextBox
    Friend WithEvents ControlStartBitTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ControlIDTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents RunCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents StopCmd As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents Test04Chk As System.Windows.Forms.CheckBox
    Private WithEvents Test03Chk As System.Windows.Forms.CheckBox
    Private WithEvents Test02Chk As System.Windows.Forms.CheckBox
    Private WithEvents Test01Chk As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents FeedbackLbl As System.Windows.Forms.Label
    Private WithEvents DemandLbl As System.Windows.Forms.Label
    Private WithEvents TempLbl As System.Windows.Forms.Label
    Private WithEvents VoltLbl As System.Windows.Forms.Label
    Private WithEvents PresLbl As System.Windows.Forms.Label
    Private WithEvents CurrentLbl As System.Windows.Forms.Label
    Friend WithEvents PaddleIdleTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AutoIdleTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TestLoopsTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LeakTestTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LeakWaitTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

End Class
