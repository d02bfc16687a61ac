Partial Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Form overrides dispose to clean up the component list.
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigReader))
        Me.UpdateTmr = New System.Windows.Forms.Timer(Me.components)
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.SaveCalibCmd = New System.Windows.Forms.ToolStripButton()
        Me.SaveAsCmd = New System.Windows.Forms.ToolStripButton()
        Me.LoadCalibCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsCalLbl = New System.Windows.Forms.ToolStripLabel()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsSetSerialCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsDisconCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsLiveSectcmd = New System.Windows.Forms.ToolStripButton()
        Me.FwSep = New System.Windows.Forms.ToolStripSeparator()
        Me.tsFlashCmd = New System.Windows.Forms.ToolStripButton()
        Me.ClearMRAMCmd = New System.Windows.Forms.ToolStripButton()
        Me.SaveMRAMcmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.TsExpCANTx = New System.Windows.Forms.ToolStripButton()
        Me.tsCalibrationHistory = New System.Windows.Forms.ToolStripButton()
        Me.TsSepHelp = New System.Windows.Forms.ToolStripSeparator()
        Me.tshelp = New System.Windows.Forms.ToolStripButton()
        Me.toolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.SSLoggerLbl = New System.Windows.Forms.StatusStrip()
        Me.tsCalState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsPB = New JCS.Components.NeroBarToolStripItem()
        Me.TsLoggerLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsOutputDuplbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsCSUMerr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsStatusLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MasterTabs = New System.Windows.Forms.TabControl()
        Me.InfoTab = New System.Windows.Forms.TabPage()
        Me.InfoTable = New System.Windows.Forms.TableLayoutPanel()
        Me.SWVerLbl = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.SWBuildLbl = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.CompanyNameLbl = New System.Windows.Forms.Label()
        Me.ProductNameLbl = New System.Windows.Forms.Label()
        Me.ProductSerialLbl = New System.Windows.Forms.Label()
        Me.CalNotesTxt = New System.Windows.Forms.TextBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.CalNameTxt = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.CANInputs = New System.Windows.Forms.TabPage()
        Me.CANInputExlv = New ExListBox.EXControls.EXListView()
        Me.label1 = New System.Windows.Forms.Label()
        Me.CANOutputs = New System.Windows.Forms.TabPage()
        Me.CANTxSplit = New System.Windows.Forms.SplitContainer()
        Me.CANOutputExlv = New ExListBox.EXControls.EXListView()
        Me.label2 = New System.Windows.Forms.Label()
        Me.CANTxEditLbl = New System.Windows.Forms.Label()
        Me.CANTxRemOpt = New System.Windows.Forms.Button()
        Me.AddCANTxOpt = New System.Windows.Forms.Button()
        Me.CANTxOptExlv = New ExListBox.EXControls.EXListView()
        Me.Inputs = New System.Windows.Forms.TabPage()
        Me.InputSrcExlV = New ExListBox.EXControls.EXListView()
        Me.label3 = New System.Windows.Forms.Label()
        Me.Cfg = New System.Windows.Forms.TabPage()
        Me.CfgTabs = New System.Windows.Forms.TabControl()
        Me.Logger = New System.Windows.Forms.TabPage()
        Me.splitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Loggerexlst = New ExListBox.EXControls.EXListView()
        Me.label5 = New System.Windows.Forms.Label()
        Me.AllowSDChk = New System.Windows.Forms.CheckBox()
        Me.SaveAllCmd = New System.Windows.Forms.Button()
        Me.SDFilesLst = New System.Windows.Forms.ListBox()
        Me.DeleteAllCmd = New System.Windows.Forms.Button()
        Me.SaveSingleCmd = New System.Windows.Forms.Button()
        Me.label6 = New System.Windows.Forms.Label()
        Me.ShiftLog = New System.Windows.Forms.TabPage()
        Me.ShiftLogLV = New System.Windows.Forms.ListView()
        Me.columnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.columnHeader9 = New System.Windows.Forms.ColumnHeader()
        Me.CTMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.clearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabImgs = New System.Windows.Forms.ImageList(Me.components)
        Me.MasterSplit = New System.Windows.Forms.SplitContainer()
        Me.ErrTypeImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.tableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.LoadStatusLbl = New System.Windows.Forms.Label()
        Me.DownLoadInfo = New System.Windows.Forms.Label()
        Me.CommsProgress = New JCS.Components.NeroBar()
        Me.AvailConnsLst = New System.Windows.Forms.ListBox()
        Me.pbIxbedorLogo = New System.Windows.Forms.PictureBox()
        Me.StatusImg = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgTmr = New System.Windows.Forms.Timer(Me.components)
        Me.toolStrip1.SuspendLayout()
        Me.SSLoggerLbl.SuspendLayout()
        Me.MasterTabs.SuspendLayout()
        Me.InfoTab.SuspendLayout()
        Me.InfoTable.SuspendLayout()
        Me.CANInputs.SuspendLayout()
        Me.CANOutputs.SuspendLayout()
        CType(Me.CANTxSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CANTxSplit.Panel1.SuspendLayout()
        Me.CANTxSplit.Panel2.SuspendLayout()
        Me.CANTxSplit.SuspendLayout()
        Me.Inputs.SuspendLayout()
        Me.Cfg.SuspendLayout()
        Me.Logger.SuspendLayout()
        CType(Me.splitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainer1.Panel1.SuspendLayout()
        Me.splitContainer1.Panel2.SuspendLayout()
        Me.splitContainer1.SuspendLayout()
        Me.ShiftLog.SuspendLayout()
        Me.CTMS.SuspendLayout()
        CType(Me.MasterSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MasterSplit.Panel1.SuspendLayout()
        Me.MasterSplit.SuspendLayout()
        Me.tableLayoutPanel1.SuspendLayout()
        Me.tableLayoutPanel2.SuspendLayout()
        CType(Me.pbIxbedorLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'toolStrip1
        '
        Me.toolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveCalibCmd, Me.SaveAsCmd, Me.LoadCalibCmd, Me.toolStripSeparator3, Me.toolStripButton1, Me.toolStripSeparator1, Me.tsCalLbl, Me.toolStripSeparator2, Me.tsSetSerialCmd, Me.TsDisconCmd, Me.TsLiveSectcmd, Me.FwSep, Me.tsFlashCmd, Me.ClearMRAMCmd, Me.SaveMRAMcmd, Me.toolStripButton3, Me.TsExpCANTx, Me.tsCalibrationHistory, Me.TsSepHelp, Me.tshelp, Me.toolStripButton2})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(1086, 31)
        Me.toolStrip1.TabIndex = 5
        Me.toolStrip1.Text = "toolStrip1"
        '
        'SaveCalibCmd
        '
        Me.SaveCalibCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveCalibCmd.Enabled = False
        Me.SaveCalibCmd.Image = CType(resources.GetObject("SaveCalibCmd.Image"), System.Drawing.Image)
        Me.SaveCalibCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveCalibCmd.Name = "SaveCalibCmd"
        Me.SaveCalibCmd.Size = New System.Drawing.Size(28, 28)
        Me.SaveCalibCmd.Text = "Save Calibration"
        '
        'SaveAsCmd
        '
        Me.SaveAsCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveAsCmd.Enabled = False
        Me.SaveAsCmd.Image = CType(resources.GetObject("SaveAsCmd.Image"), System.Drawing.Image)
        Me.SaveAsCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveAsCmd.Name = "SaveAsCmd"
        Me.SaveAsCmd.Size = New System.Drawing.Size(28, 28)
        Me.SaveAsCmd.Text = "Save As"
        '
        'LoadCalibCmd
        '
        Me.LoadCalibCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LoadCalibCmd.Image = CType(resources.GetObject("LoadCalibCmd.Image"), System.Drawing.Image)
        Me.LoadCalibCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LoadCalibCmd.Name = "LoadCalibCmd"
        Me.LoadCalibCmd.Size = New System.Drawing.Size(28, 28)
        Me.LoadCalibCmd.Text = "Load Calibration"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(6, 31)
        '
        'toolStripButton1
        '
        Me.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripButton1.Image = CType(resources.GetObject("toolStripButton1.Image"), System.Drawing.Image)
        Me.toolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripButton1.Name = "toolStripButton1"
        Me.toolStripButton1.Size = New System.Drawing.Size(28, 28)
        Me.toolStripButton1.Text = "Reset connection"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'tsCalLbl
        '
        Me.tsCalLbl.AutoSize = False
        Me.tsCalLbl.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsCalLbl.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.tsCalLbl.Name = "tsCalLbl"
        Me.tsCalLbl.Size = New System.Drawing.Size(200, 28)
        Me.tsCalLbl.Text = "SW: Calibration:"
        Me.tsCalLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        '
        'tsSetSerialCmd
        '
        Me.tsSetSerialCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSetSerialCmd.Image = CType(resources.GetObject("tsSetSerialCmd.Image"), System.Drawing.Image)
        Me.tsSetSerialCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSetSerialCmd.Name = "tsSetSerialCmd"
        Me.tsSetSerialCmd.Size = New System.Drawing.Size(28, 28)
        Me.tsSetSerialCmd.Text = "Set Serial Number"
        Me.tsSetSerialCmd.Visible = False
        '
        'TsDisconCmd
        '
        Me.TsDisconCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsDisconCmd.Image = CType(resources.GetObject("TsDisconCmd.Image"), System.Drawing.Image)
        Me.TsDisconCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsDisconCmd.Name = "TsDisconCmd"
        Me.TsDisconCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsDisconCmd.Text = "Disconnect"
        Me.TsDisconCmd.Visible = False
        '
        'TsLiveSectcmd
        '
        Me.TsLiveSectcmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsLiveSectcmd.Image = CType(resources.GetObject("TsLiveSectcmd.Image"), System.Drawing.Image)
        Me.TsLiveSectcmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsLiveSectcmd.Name = "TsLiveSectcmd"
        Me.TsLiveSectcmd.Size = New System.Drawing.Size(28, 28)
        Me.TsLiveSectcmd.Text = "Show Live Values"
        Me.TsLiveSectcmd.Visible = False
        '
        'FwSep
        '
        Me.FwSep.Name = "FwSep"
        Me.FwSep.Size = New System.Drawing.Size(6, 31)
        Me.FwSep.Visible = False
        '
        'tsFlashCmd
        '
        Me.tsFlashCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsFlashCmd.Image = CType(resources.GetObject("tsFlashCmd.Image"), System.Drawing.Image)
        Me.tsFlashCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsFlashCmd.Name = "tsFlashCmd"
        Me.tsFlashCmd.Size = New System.Drawing.Size(28, 28)
        Me.tsFlashCmd.Text = "SW Update"
        Me.tsFlashCmd.Visible = False
        '
        'ClearMRAMCmd
        '
        Me.ClearMRAMCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearMRAMCmd.Image = CType(resources.GetObject("ClearMRAMCmd.Image"), System.Drawing.Image)
        Me.ClearMRAMCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearMRAMCmd.Name = "ClearMRAMCmd"
        Me.ClearMRAMCmd.Size = New System.Drawing.Size(28, 28)
        Me.ClearMRAMCmd.Text = "Erase Data Log"
        Me.ClearMRAMCmd.Visible = False
        '
        'SaveMRAMcmd
        '
        Me.SaveMRAMcmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveMRAMcmd.Image = CType(resources.GetObject("SaveMRAMcmd.Image"), System.Drawing.Image)
        Me.SaveMRAMcmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveMRAMcmd.Name = "SaveMRAMcmd"
        Me.SaveMRAMcmd.Size = New System.Drawing.Size(28, 28)
        Me.SaveMRAMcmd.Text = "Save Data Log"
        Me.SaveMRAMcmd.Visible = False
        '
        'toolStripButton3
        '
        Me.toolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripButton3.Image = CType(resources.GetObject("toolStripButton3.Image"), System.Drawing.Image)
        Me.toolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripButton3.Name = "toolStripButton3"
        Me.toolStripButton3.Size = New System.Drawing.Size(28, 28)
        Me.toolStripButton3.Text = "toolStripButton3"
        Me.toolStripButton3.Visible = False
        '
        'TsExpCANTx
        '
        Me.TsExpCANTx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsExpCANTx.Image = CType(resources.GetObject("TsExpCANTx.Image"), System.Drawing.Image)
        Me.TsExpCANTx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsExpCANTx.Name = "TsExpCANTx"
        Me.TsExpCANTx.Size = New System.Drawing.Size(28, 28)
        Me.TsExpCANTx.Text = "Export CAN Settings"
        Me.TsExpCANTx.Visible = False
        '
        'tsCalibrationHistory
        '
        Me.tsCalibrationHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCalibrationHistory.Image = CType(resources.GetObject("tsCalibrationHistory.Image"), System.Drawing.Image)
        Me.tsCalibrationHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCalibrationHistory.Name = "tsCalibrationHistory"
        Me.tsCalibrationHistory.Size = New System.Drawing.Size(28, 28)
        Me.tsCalibrationHistory.Text = "Calibration History"
        Me.tsCalibrationHistory.Visible = False
        '
        'TsSepHelp
        '
        Me.TsSepHelp.Name = "TsSepHelp"
        Me.TsSepHelp.Size = New System.Drawing.Size(6, 31)
        Me.TsSepHelp.Visible = False
        '
        'tshelp
        '
        Me.tshelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tshelp.Image = CType(resources.GetObject("tshelp.Image"), System.Drawing.Image)
        Me.tshelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tshelp.Name = "tshelp"
        Me.tshelp.Size = New System.Drawing.Size(28, 28)
        Me.tshelp.Text = "Help"
        '
        'toolStripButton2
        '
        Me.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripButton2.Image = CType(resources.GetObject("toolStripButton2.Image"), System.Drawing.Image)
        Me.toolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripButton2.Name = "toolStripButton2"
        Me.toolStripButton2.Size = New System.Drawing.Size(28, 28)
        Me.toolStripButton2.Text = "toolStripButton2"
        Me.toolStripButton2.Visible = False
        '
        'SSLoggerLbl
        '
        Me.SSLoggerLbl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCalState, Me.tsPB, Me.TsLoggerLbl, Me.TsOutputDuplbl, Me.tsCSUMerr, Me.toolStripStatusLabel1, Me.TsStatusLbl})
        Me.SSLoggerLbl.Location = New System.Drawing.Point(0, 551)
        Me.SSLoggerLbl.Name = "SSLoggerLbl"
        Me.SSLoggerLbl.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.SSLoggerLbl.Size = New System.Drawing.Size(1086, 22)
        Me.SSLoggerLbl.SizingGrip = False
        Me.SSLoggerLbl.TabIndex = 6
        Me.SSLoggerLbl.Text = "Logger"
        '
        'tsCalState
        '
        Me.tsCalState.Image = CType(resources.GetObject("tsCalState.Image"), System.Drawing.Image)
        Me.tsCalState.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tsCalState.Name = "tsCalState"
        Me.tsCalState.Size = New System.Drawing.Size(81, 17)
        Me.tsCalState.Text = "Calibration"
        Me.tsCalState.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.tsCalState.Visible = False
        '
        'tsPB
        '
        CType(Me.tsPB, System.Windows.Forms.ToolStripControlHost).BackColor = System.Drawing.Color.Transparent
        Me.tsPB.ColorChangeMode = JCS.Components.NeroBar.NeroBarColorChangeModes.MoveThroughSegments
        Me.tsPB.DrawThresholds = False
        Me.tsPB.Name = "tsPB"
        Me.tsPB.Padding = New System.Windows.Forms.Padding(2, 2, 2, 3)
        Me.tsPB.PercentageBasedOn = JCS.Components.NeroBar.NeroBarPercentageCalculationModes.NbpcmMaxValue
        Me.tsPB.Segment1Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.tsPB.Segment2Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.tsPB.Segment3Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        CType(Me.tsPB, System.Windows.Forms.ToolStripControlHost).Size = New System.Drawing.Size(100, 20)
        Me.tsPB.Visible = False
        '
        'TsLoggerLbl
        '
        Me.TsLoggerLbl.Image = CType(resources.GetObject("TsLoggerLbl.Image"), System.Drawing.Image)
        Me.TsLoggerLbl.Name = "TsLoggerLbl"
        Me.TsLoggerLbl.Size = New System.Drawing.Size(60, 17)
        Me.TsLoggerLbl.Text = "Logger"
        Me.TsLoggerLbl.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.TsLoggerLbl.Visible = False
        '
        'TsOutputDuplbl
        '
        Me.TsOutputDuplbl.AutoToolTip = True
        Me.TsOutputDuplbl.Image = CType(resources.GetObject("TsOutputDuplbl.Image"), System.Drawing.Image)
        Me.TsOutputDuplbl.Name = "TsOutputDuplbl"
        Me.TsOutputDuplbl.Size = New System.Drawing.Size(121, 17)
        Me.TsOutputDuplbl.Text = "Output Duplicated"
        Me.TsOutputDuplbl.Visible = False
        '
        'tsCSUMerr
        '
        Me.tsCSUMerr.Image = CType(resources.GetObject("tsCSUMerr.Image"), System.Drawing.Image)
        Me.tsCSUMerr.Name = "tsCSUMerr"
        Me.tsCSUMerr.Size = New System.Drawing.Size(107, 17)
        Me.tsCSUMerr.Text = "Checksum Error"
        Me.tsCSUMerr.Visible = False
        '
        'toolStripStatusLabel1
        '
        Me.toolStripStatusLabel1.Name = "toolStripStatusLabel1"
        Me.toolStripStatusLabel1.Size = New System.Drawing.Size(921, 17)
        Me.toolStripStatusLabel1.Spring = True
        '
        'TsStatusLbl
        '
        Me.TsStatusLbl.AutoSize = False
        Me.TsStatusLbl.BackColor = System.Drawing.Color.Red
        Me.TsStatusLbl.Font = New System.Drawing.Font("Century Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TsStatusLbl.Name = "TsStatusLbl"
        Me.TsStatusLbl.Size = New System.Drawing.Size(150, 17)
        Me.TsStatusLbl.Text = "Connection State"
        '
        'MasterTabs
        '
        Me.MasterTabs.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.MasterTabs.Controls.Add(Me.InfoTab)
        Me.MasterTabs.Controls.Add(Me.CANInputs)
        Me.MasterTabs.Controls.Add(Me.CANOutputs)
        Me.MasterTabs.Controls.Add(Me.Inputs)
        Me.MasterTabs.Controls.Add(Me.Cfg)
        Me.MasterTabs.Controls.Add(Me.Logger)
        Me.MasterTabs.Controls.Add(Me.ShiftLog)
        Me.MasterTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MasterTabs.HotTrack = True
        Me.MasterTabs.ImageList = Me.TabImgs
        Me.MasterTabs.ItemSize = New System.Drawing.Size(42, 42)
        Me.MasterTabs.Location = New System.Drawing.Point(0, 0)
        Me.MasterTabs.Multiline = True
        Me.MasterTabs.Name = "MasterTabs"
        Me.MasterTabs.Padding = New System.Drawing.Point(0, 0)
        Me.MasterTabs.SelectedIndex = 0
        Me.MasterTabs.ShowToolTips = True
        Me.MasterTabs.Size = New System.Drawing.Size(777, 518)
        Me.MasterTabs.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.MasterTabs.TabIndex = 7
        '
        'InfoTab
        '
        Me.InfoTab.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.InfoTab.Controls.Add(Me.InfoTable)
        Me.InfoTab.ImageIndex = 0
        Me.InfoTab.Location = New System.Drawing.Point(46, 4)
        Me.InfoTab.Name = "InfoTab"
        Me.InfoTab.Padding = New System.Windows.Forms.Padding(3)
        Me.InfoTab.Size = New System.Drawing.Size(727, 510)
        Me.InfoTab.TabIndex = 0
        Me.InfoTab.Tag = "Info"
        Me.InfoTab.ToolTipText = "Version Information"
        '
        'InfoTable
        '
        Me.InfoTable.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.InfoTable.ColumnCount = 2
        Me.InfoTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.InfoTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InfoTable.Controls.Add(Me.SWVerLbl, 1, 3)
        Me.InfoTable.Controls.Add(Me.label7, 0, 0)
        Me.InfoTable.Controls.Add(Me.SWBuildLbl, 1, 4)
        Me.InfoTable.Controls.Add(Me.label8, 0, 1)
        Me.InfoTable.Controls.Add(Me.label9, 0, 2)
        Me.InfoTable.Controls.Add(Me.label12, 0, 6)
        Me.InfoTable.Controls.Add(Me.CompanyNameLbl, 1, 0)
        Me.InfoTable.Controls.Add(Me.ProductNameLbl, 1, 1)
        Me.InfoTable.Controls.Add(Me.ProductSerialLbl, 1, 2)
        Me.InfoTable.Controls.Add(Me.CalNotesTxt, 1, 6)
        Me.InfoTable.Controls.Add(Me.label13, 0, 4)
        Me.InfoTable.Controls.Add(Me.CalNameTxt, 1, 5)
        Me.InfoTable.Controls.Add(Me.label10, 0, 5)
        Me.InfoTable.Controls.Add(Me.label11, 0, 3)
        Me.InfoTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoTable.Location = New System.Drawing.Point(3, 3)
        Me.InfoTable.Name = "InfoTable"
        Me.InfoTable.RowCount = 7
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.InfoTable.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.InfoTable.Size = New System.Drawing.Size(721, 504)
        Me.InfoTable.TabIndex = 0
        '
        'SWVerLbl
        '
        Me.SWVerLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SWVerLbl.Location = New System.Drawing.Point(153, 75)
        Me.SWVerLbl.Name = "SWVerLbl"
        Me.SWVerLbl.Size = New System.Drawing.Size(567, 25)
        Me.SWVerLbl.TabIndex = 9
        '
        'label7
        '
        Me.label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label7.Location = New System.Drawing.Point(3, 0)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(144, 25)
        Me.label7.TabIndex = 0
        Me.label7.Text = "Company"
        '
        'SWBuildLbl
        '
        Me.SWBuildLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SWBuildLbl.Location = New System.Drawing.Point(153, 100)
        Me.SWBuildLbl.Name = "SWBuildLbl"
        Me.SWBuildLbl.Size = New System.Drawing.Size(567, 25)
        Me.SWBuildLbl.TabIndex = 13
        '
        'label8
        '
        Me.label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label8.Location = New System.Drawing.Point(3, 25)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(144, 25)
        Me.label8.TabIndex = 1
        Me.label8.Text = "Product Name"
        '
        'label9
        '
        Me.label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label9.Location = New System.Drawing.Point(3, 50)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(144, 25)
        Me.label9.TabIndex = 2
        Me.label9.Text = "Product Serial"
        '
        'label12
        '
        Me.label12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label12.Location = New System.Drawing.Point(3, 150)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(144, 406)
        Me.label12.TabIndex = 5
        Me.label12.Text = "Calibration notes"
        '
        'CompanyNameLbl
        '
        Me.CompanyNameLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CompanyNameLbl.Location = New System.Drawing.Point(153, 0)
        Me.CompanyNameLbl.Name = "CompanyNameLbl"
        Me.CompanyNameLbl.Size = New System.Drawing.Size(567, 25)
        Me.CompanyNameLbl.TabIndex = 6
        '
        'ProductNameLbl
        '
        Me.ProductNameLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProductNameLbl.Location = New System.Drawing.Point(153, 25)
        Me.ProductNameLbl.Name = "ProductNameLbl"
        Me.ProductNameLbl.Size = New System.Drawing.Size(567, 25)
        Me.ProductNameLbl.TabIndex = 7
        '
        'ProductSerialLbl
        '
        Me.ProductSerialLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProductSerialLbl.Location = New System.Drawing.Point(153, 50)
        Me.ProductSerialLbl.Name = "ProductSerialLbl"
        Me.ProductSerialLbl.Size = New System.Drawing.Size(567, 25)
        Me.ProductSerialLbl.TabIndex = 8
        '
        'CalNotesTxt
        '
        Me.CalNotesTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CalNotesTxt.Location = New System.Drawing.Point(153, 153)
        Me.CalNotesTxt.MaxLength = 511
        Me.CalNotesTxt.Multiline = True
        Me.CalNotesTxt.Name = "CalNotesTxt"
        Me.CalNotesTxt.Size = New System.Drawing.Size(567, 400)
        Me.CalNotesTxt.TabIndex = 11
        '
        'label13
        '
        Me.label13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label13.Location = New System.Drawing.Point(3, 100)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(144, 25)
        Me.label13.TabIndex = 12
        Me.label13.Text = "Software Build Date"
        '
        'CalNameTxt
        '
        Me.CalNameTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CalNameTxt.Location = New System.Drawing.Point(153, 128)
        Me.CalNameTxt.Name = "CalNameTxt"
        Me.CalNameTxt.Size = New System.Drawing.Size(567, 20)
        Me.CalNameTxt.TabIndex = 10
        '
        'label10
        '
        Me.label10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label10.Location = New System.Drawing.Point(3, 125)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(144, 25)
        Me.label10.TabIndex = 3
        Me.label10.Text = "Calibration Name"
        '
        'label11
        '
        Me.label11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.label11.Location = New System.Drawing.Point(3, 75)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(144, 25)
        Me.label11.TabIndex = 4
        Me.label11.Text = "Software Version"
        '
        'CANInputs
        '
        Me.CANInputs.Controls.Add(Me.CANInputExlv)
        Me.CANInputs.Controls.Add(Me.label1)
        Me.CANInputs.ImageIndex = 1
        Me.CANInputs.Location = New System.Drawing.Point(46, 4)
        Me.CANInputs.Name = "CANInputs"
        Me.CANInputs.Padding = New System.Windows.Forms.Padding(3)
        Me.CANInputs.Size = New System.Drawing.Size(727, 510)
        Me.CANInputs.TabIndex = 1
        Me.CANInputs.ToolTipText = "CAN Input"
        Me.CANInputs.UseVisualStyleBackColor = True
        '
        'CANInputExlv
        '
        Me.CANInputExlv.ControlPadding = 4
        Me.CANInputExlv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CANInputExlv.FullRowSelect = True
        Me.CANInputExlv.GridLines = True
        Me.CANInputExlv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.CANInputExlv.HideSelection = True
        Me.CANInputExlv.Location = New System.Drawing.Point(3, 26)
        Me.CANInputExlv.Name = "CANInputExlv"
        Me.CANInputExlv.OwnerDraw = True
        Me.CANInputExlv.Size = New System.Drawing.Size(721, 481)
        Me.CANInputExlv.TabIndex = 0
        Me.CANInputExlv.UseCompatibleStateImageBehavior = False
        Me.CANInputExlv.View = System.Windows.Forms.View.Details
        '
        'label1
        '
        Me.label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.label1.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(3, 3)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(721, 23)
        Me.label1.TabIndex = 1
        Me.label1.Text = "CAN Input Channels"
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CANOutputs
        '
        Me.CANOutputs.Controls.Add(Me.CANTxSplit)
        Me.CANOutputs.ImageIndex = 2
        Me.CANOutputs.Location = New System.Drawing.Point(46, 4)
        Me.CANOutputs.Name = "CANOutputs"
        Me.CANOutputs.Size = New System.Drawing.Size(727, 510)
        Me.CANOutputs.TabIndex = 2
        Me.CANOutputs.ToolTipText = "CAN output"
        Me.CANOutputs.UseVisualStyleBackColor = True
        '
        'CANTxSplit
        '
        Me.CANTxSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CANTxSplit.Location = New System.Drawing.Point(0, 0)
        Me.CANTxSplit.Name = "CANTxSplit"
        Me.CANTxSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'CANTxSplit.Panel1
        '
        Me.CANTxSplit.Panel1.Controls.Add(Me.CANOutputExlv)
        Me.CANTxSplit.Panel1.Controls.Add(Me.label2)
        '
        'CANTxSplit.Panel2
        '
        Me.CANTxSplit.Panel2.Controls.Add(Me.CANTxEditLbl)
        Me.CANTxSplit.Panel2.Controls.Add(Me.CANTxRemOpt)
        Me.CANTxSplit.Panel2.Controls.Add(Me.AddCANTxOpt)
        Me.CANTxSplit.Panel2.Controls.Add(Me.CANTxOptExlv)
        Me.CANTxSplit.Size = New System.Drawing.Size(727, 510)
        Me.CANTxSplit.SplitterDistance = 121
        Me.CANTxSplit.TabIndex = 5
        '
        'CANOutputExlv
        '
        Me.CANOutputExlv.ControlPadding = 4
        Me.CANOutputExlv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CANOutputExlv.FullRowSelect = True
        Me.CANOutputExlv.GridLines = True
        Me.CANOutputExlv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.CANOutputExlv.HideSelection = True
        Me.CANOutputExlv.Location = New System.Drawing.Point(0, 23)
        Me.CANOutputExlv.Name = "CANOutputExlv"
        Me.CANOutputExlv.OwnerDraw = True
        Me.CANOutputExlv.Size = New System.Drawing.Size(727, 98)
        Me.CANOutputExlv.TabIndex = 0
        Me.CANOutputExlv.UseCompatibleStateImageBehavior = False
        Me.CANOutputExlv.View = System.Windows.Forms.View.Details
        '
        'label2
        '
        Me.label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.label2.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label2.Location = New System.Drawing.Point(0, 0)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(727, 23)
        Me.label2.TabIndex = 2
        Me.label2.Text = "CAN Transmit Messages"
        Me.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CANTxEditLbl
        '
        Me.CANTxEditLbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.CANTxEditLbl.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CANTxEditLbl.Location = New System.Drawing.Point(0, 0)
        Me.CANTxEditLbl.Name = "CANTxEditLbl"
        Me.CANTxEditLbl.Size = New System.Drawing.Size(727, 23)
        Me.CANTxEditLbl.TabIndex = 3
        Me.CANTxEditLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CANTxRemOpt
        '
        Me.CANTxRemOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CANTxRemOpt.Image = CType(resources.GetObject("CANTxRemOpt.Image"), System.Drawing.Image)
        Me.CANTxRemOpt.Location = New System.Drawing.Point(683, 45)
        Me.CANTxRemOpt.Name = "CANTxRemOpt"
        Me.CANTxRemOpt.Size = New System.Drawing.Size(36, 36)
        Me.CANTxRemOpt.TabIndex = 2
        Me.CANTxRemOpt.UseVisualStyleBackColor = True
        Me.CANTxRemOpt.Visible = False
        '
        'AddCANTxOpt
        '
        Me.AddCANTxOpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddCANTxOpt.Image = CType(resources.GetObject("AddCANTxOpt.Image"), System.Drawing.Image)
        Me.AddCANTxOpt.Location = New System.Drawing.Point(683, 3)
        Me.AddCANTxOpt.Name = "AddCANTxOpt"
        Me.AddCANTxOpt.Size = New System.Drawing.Size(36, 36)
        Me.AddCANTxOpt.TabIndex = 1
        Me.AddCANTxOpt.UseVisualStyleBackColor = True
        Me.AddCANTxOpt.Visible = False
        '
        'CANTxOptExlv
        '
        Me.CANTxOptExlv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CANTxOptExlv.ControlPadding = 4
        Me.CANTxOptExlv.FullRowSelect = True
        Me.CANTxOptExlv.GridLines = True
        Me.CANTxOptExlv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.CANTxOptExlv.HideSelection = True
        Me.CANTxOptExlv.Location = New System.Drawing.Point(3, 26)
        Me.CANTxOptExlv.Name = "CANTxOptExlv"
        Me.CANTxOptExlv.OwnerDraw = True
        Me.CANTxOptExlv.Size = New System.Drawing.Size(727, 356)
        Me.CANTxOptExlv.TabIndex = 0
        Me.CANTxOptExlv.UseCompatibleStateImageBehavior = False
        Me.CANTxOptExlv.View = System.Windows.Forms.View.Details
        '
        'Inputs
        '
        Me.Inputs.AutoScroll = True
        Me.Inputs.Controls.Add(Me.InputSrcExlV)
        Me.Inputs.Controls.Add(Me.label3)
        Me.Inputs.ImageIndex = 3
        Me.Inputs.Location = New System.Drawing.Point(46, 4)
        Me.Inputs.Name = "Inputs"
        Me.Inputs.Size = New System.Drawing.Size(727, 510)
        Me.Inputs.TabIndex = 3
        Me.Inputs.ToolTipText = "System Configuration"
        Me.Inputs.UseVisualStyleBackColor = True
        '
        'InputSrcExlV
        '
        Me.InputSrcExlV.ControlPadding = 4
        Me.InputSrcExlV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InputSrcExlV.FullRowSelect = True
        Me.InputSrcExlV.GridLines = True
        Me.InputSrcExlV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.InputSrcExlV.HideSelection = True
        Me.InputSrcExlV.Location = New System.Drawing.Point(0, 23)
        Me.InputSrcExlV.Name = "InputSrcExlV"
        Me.InputSrcExlV.OwnerDraw = True
        Me.InputSrcExlV.Size = New System.Drawing.Size(727, 487)
        Me.InputSrcExlV.TabIndex = 0
        Me.InputSrcExlV.UseCompatibleStateImageBehavior = False
        Me.InputSrcExlV.View = System.Windows.Forms.View.Details
        '
        'label3
        '
        Me.label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.label3.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label3.Location = New System.Drawing.Point(0, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(727, 23)
        Me.label3.TabIndex = 2
        Me.label3.Text = "Input Setup"
        Me.label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cfg
        '
        Me.Cfg.Controls.Add(Me.CfgTabs)
        Me.Cfg.ImageIndex = 4
        Me.Cfg.Location = New System.Drawing.Point(46, 4)
        Me.Cfg.Name = "Cfg"
        Me.Cfg.Size = New System.Drawing.Size(727, 510)
        Me.Cfg.TabIndex = 4
        Me.Cfg.ToolTipText = "Options"
        Me.Cfg.UseVisualStyleBackColor = True
        '
        'CfgTabs
        '
        Me.CfgTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CfgTabs.Location = New System.Drawing.Point(0, 0)
        Me.CfgTabs.Name = "CfgTabs"
        Me.CfgTabs.SelectedIndex = 0
        Me.CfgTabs.Size = New System.Drawing.Size(727, 510)
        Me.CfgTabs.TabIndex = 6
        '
        'Logger
        '
        Me.Logger.Controls.Add(Me.splitContainer1)
        Me.Logger.ImageIndex = 5
        Me.Logger.Location = New System.Drawing.Point(46, 4)
        Me.Logger.Name = "Logger"
        Me.Logger.Padding = New System.Windows.Forms.Padding(3)
        Me.Logger.Size = New System.Drawing.Size(727, 510)
        Me.Logger.TabIndex = 6
        Me.Logger.ToolTipText = "Logger"
        Me.Logger.UseVisualStyleBackColor = True
        '
        'splitContainer1
        '
        Me.splitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.splitContainer1.Name = "splitContainer1"
        Me.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitContainer1.Panel1
        '
        Me.splitContainer1.Panel1.Controls.Add(Me.Loggerexlst)
        Me.splitContainer1.Panel1.Controls.Add(Me.label5)
        '
        'splitContainer1.Panel2
        '
        Me.splitContainer1.Panel2.Controls.Add(Me.AllowSDChk)
        Me.splitContainer1.Panel2.Controls.Add(Me.SaveAllCmd)
        Me.splitContainer1.Panel2.Controls.Add(Me.SDFilesLst)
        Me.splitContainer1.Panel2.Controls.Add(Me.DeleteAllCmd)
        Me.splitContainer1.Panel2.Controls.Add(Me.SaveSingleCmd)
        Me.splitContainer1.Panel2.Controls.Add(Me.label6)
        Me.splitContainer1.Size = New System.Drawing.Size(721, 504)
        Me.splitContainer1.SplitterDistance = 167
        Me.splitContainer1.TabIndex = 0
        '
        'Loggerexlst
        '
        Me.Loggerexlst.ControlPadding = 4
        Me.Loggerexlst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Loggerexlst.FullRowSelect = True
        Me.Loggerexlst.GridLines = True
        Me.Loggerexlst.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Loggerexlst.HideSelection = True
        Me.Loggerexlst.Location = New System.Drawing.Point(0, 32)
        Me.Loggerexlst.Name = "Loggerexlst"
        Me.Loggerexlst.OwnerDraw = True
        Me.Loggerexlst.Size = New System.Drawing.Size(719, 133)
        Me.Loggerexlst.TabIndex = 4
        Me.Loggerexlst.UseCompatibleStateImageBehavior = False
        Me.Loggerexlst.View = System.Windows.Forms.View.Details
        '
        'label5
        '
        Me.label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.label5.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label5.Location = New System.Drawing.Point(0, 0)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(719, 32)
        Me.label5.TabIndex = 3
        Me.label5.Text = "Logger Setup"
        Me.label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AllowSDChk
        '
        Me.AllowSDChk.Appearance = System.Windows.Forms.Appearance.Button
        Me.AllowSDChk.Image = CType(resources.GetObject("AllowSDChk.Image"), System.Drawing.Image)
        Me.AllowSDChk.Location = New System.Drawing.Point(5, 143)
        Me.AllowSDChk.Name = "AllowSDChk"
        Me.AllowSDChk.Size = New System.Drawing.Size(33, 32)
        Me.AllowSDChk.TabIndex = 9
        Me.AllowSDChk.UseVisualStyleBackColor = True
        Me.AllowSDChk.Visible = False
        '
        'SaveAllCmd
        '
        Me.SaveAllCmd.Image = CType(resources.GetObject("SaveAllCmd.Image"), System.Drawing.Image)
        Me.SaveAllCmd.Location = New System.Drawing.Point(5, 65)
        Me.SaveAllCmd.Name = "SaveAllCmd"
        Me.SaveAllCmd.Size = New System.Drawing.Size(33, 33)
        Me.SaveAllCmd.TabIndex = 8
        Me.SaveAllCmd.UseVisualStyleBackColor = True
        '
        'SDFilesLst
        '
        Me.SDFilesLst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SDFilesLst.FormattingEnabled = True
        Me.SDFilesLst.Location = New System.Drawing.Point(44, 26)
        Me.SDFilesLst.Name = "SDFilesLst"
        Me.SDFilesLst.Size = New System.Drawing.Size(672, 290)
        Me.SDFilesLst.TabIndex = 7
        '
        'DeleteAllCmd
        '
        Me.DeleteAllCmd.Image = CType(resources.GetObject("DeleteAllCmd.Image"), System.Drawing.Image)
        Me.DeleteAllCmd.Location = New System.Drawing.Point(5, 104)
        Me.DeleteAllCmd.Name = "DeleteAllCmd"
        Me.DeleteAllCmd.Size = New System.Drawing.Size(33, 32)
        Me.DeleteAllCmd.TabIndex = 6
        Me.DeleteAllCmd.UseVisualStyleBackColor = True
        '
        'SaveSingleCmd
        '
        Me.SaveSingleCmd.Image = CType(resources.GetObject("SaveSingleCmd.Image"), System.Drawing.Image)
        Me.SaveSingleCmd.Location = New System.Drawing.Point(4, 26)
        Me.SaveSingleCmd.Name = "SaveSingleCmd"
        Me.SaveSingleCmd.Size = New System.Drawing.Size(33, 33)
        Me.SaveSingleCmd.TabIndex = 5
        Me.SaveSingleCmd.UseVisualStyleBackColor = True
        '
        'label6
        '
        Me.label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.label6.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label6.Location = New System.Drawing.Point(0, 0)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(719, 32)
        Me.label6.TabIndex = 4
        Me.label6.Text = "Logger Files"
        Me.label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ShiftLog
        '
        Me.ShiftLog.Controls.Add(Me.ShiftLogLV)
        Me.ShiftLog.ImageIndex = 6
        Me.ShiftLog.Location = New System.Drawing.Point(46, 4)
        Me.ShiftLog.Name = "ShiftLog"
        Me.ShiftLog.Size = New System.Drawing.Size(727, 510)
        Me.ShiftLog.TabIndex = 5
        Me.ShiftLog.ToolTipText = "Live Shift Log"
        Me.ShiftLog.UseVisualStyleBackColor = True
        '
        'ShiftLogLV
        '
        Me.ShiftLogLV.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeader1, Me.ColumnHeader2, Me.columnHeader3, Me.columnHeader4, Me.columnHeader5, Me.columnHeader6, Me.columnHeader7, Me.columnHeader8, Me.columnHeader9})
        Me.ShiftLogLV.ContextMenuStrip = Me.CTMS
        Me.ShiftLogLV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShiftLogLV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ShiftLogLV.HideSelection = True
        Me.ShiftLogLV.Location = New System.Drawing.Point(0, 0)
        Me.ShiftLogLV.Name = "ShiftLogLV"
        Me.ShiftLogLV.Size = New System.Drawing.Size(727, 510)
        Me.ShiftLogLV.TabIndex = 0
        Me.ShiftLogLV.UseCompatibleStateImageBehavior = False
        Me.ShiftLogLV.View = System.Windows.Forms.View.Details
        '
        'columnHeader1
        '
        Me.columnHeader1.Text = "Time"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "From"
        Me.ColumnHeader2.Width = 120
        '
        'columnHeader3
        '
        Me.columnHeader3.Text = "To"
        Me.columnHeader3.Width = 120
        '
        'columnHeader4
        '
        Me.columnHeader4.Text = "Cut Valve"
        '
        'columnHeader5
        '
        Me.columnHeader5.Text = "Blip Valve"
        '
        'columnHeader6
        '
        Me.columnHeader6.Text = "Up Valve"
        Me.columnHeader6.Width = 67
        '
        'columnHeader7
        '
        Me.columnHeader7.Text = "Down Valve"
        Me.columnHeader7.Width = 80
        '
        'columnHeader8
        '
        Me.columnHeader8.Text = "Pump"
        Me.columnHeader8.Width = 57
        '
        'columnHeader9
        '
        Me.columnHeader9.Text = "Diag1"
        Me.columnHeader9.Width = 120
        '
        'CTMS
        '
        Me.CTMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.clearToolStripMenuItem})
        Me.CTMS.Name = "CTMS"
        Me.CTMS.Size = New System.Drawing.Size(102, 26)
        '
        'clearToolStripMenuItem
        '
        Me.clearToolStripMenuItem.Image = CType(resources.GetObject("clearToolStripMenuItem.Image"), System.Drawing.Image)
        Me.clearToolStripMenuItem.Name = "clearToolStripMenuItem"
        Me.clearToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.clearToolStripMenuItem.Text = "Clear"
        '
        'TabImgs
        '
        Me.TabImgs.ImageStream = CType(resources.GetObject("TabImgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TabImgs.TransparentColor = System.Drawing.Color.Transparent
        Me.TabImgs.Images.SetKeyName(0, "Config_About.png")
        Me.TabImgs.Images.SetKeyName(1, "Config_CAN_RX.png")
        Me.TabImgs.Images.SetKeyName(2, "Config_CAN_TX.png")
        Me.TabImgs.Images.SetKeyName(3, "Config_Calibration.png")
        Me.TabImgs.Images.SetKeyName(4, "Config_Options.png")
        Me.TabImgs.Images.SetKeyName(5, "Config_Rec.png")
        Me.TabImgs.Images.SetKeyName(6, "Config_Log.png")
        '
        'MasterSplit
        '
        Me.MasterSplit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MasterSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MasterSplit.Location = New System.Drawing.Point(0, 31)
        Me.MasterSplit.Name = "MasterSplit"
        '
        'MasterSplit.Panel1
        '
        Me.MasterSplit.Panel1.Controls.Add(Me.MasterTabs)
        Me.MasterSplit.Panel1MinSize = 10
        Me.MasterSplit.Panel2.AutoScroll = True
        Me.MasterSplit.Panel2MinSize = 125
        Me.MasterSplit.Size = New System.Drawing.Size(1086, 520)
        Me.MasterSplit.SplitterDistance = 779
        Me.MasterSplit.TabIndex = 8
        Me.MasterSplit.Visible = False
        '
        'ErrTypeImgLst
        '
        Me.ErrTypeImgLst.ImageStream = CType(resources.GetObject("ErrTypeImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ErrTypeImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ErrTypeImgLst.Images.SetKeyName(0, "OK")
        Me.ErrTypeImgLst.Images.SetKeyName(1, "Warn")
        Me.ErrTypeImgLst.Images.SetKeyName(2, "Halt")
        '
        'tableLayoutPanel1
        '
        Me.tableLayoutPanel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.tableLayoutPanel1.ColumnCount = 3
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.tableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tableLayoutPanel1.Controls.Add(Me.tableLayoutPanel2, 1, 1)
        Me.tableLayoutPanel1.Controls.Add(Me.pbIxbedorLogo, 1, 0)
        Me.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel1.Location = New System.Drawing.Point(0, 31)
        Me.tableLayoutPanel1.Name = "tableLayoutPanel1"
        Me.tableLayoutPanel1.RowCount = 3
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.tableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tableLayoutPanel1.Size = New System.Drawing.Size(1086, 542)
        Me.tableLayoutPanel1.TabIndex = 9
        '
        'tableLayoutPanel2
        '
        Me.tableLayoutPanel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.tableLayoutPanel2.ColumnCount = 3
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 90.0!))
        Me.tableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.tableLayoutPanel2.Controls.Add(Me.LoadStatusLbl, 1, 0)
        Me.tableLayoutPanel2.Controls.Add(Me.DownLoadInfo, 1, 3)
        Me.tableLayoutPanel2.Controls.Add(Me.CommsProgress, 1, 2)
        Me.tableLayoutPanel2.Controls.Add(Me.AvailConnsLst, 1, 1)
        Me.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel2.Location = New System.Drawing.Point(165, 165)
        Me.tableLayoutPanel2.Name = "tableLayoutPanel2"
        Me.tableLayoutPanel2.RowCount = 4
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 66.66666!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tableLayoutPanel2.Size = New System.Drawing.Size(754, 292)
        Me.tableLayoutPanel2.TabIndex = 0
        '
        'LoadStatusLbl
        '
        Me.LoadStatusLbl.AutoEllipsis = True
        Me.LoadStatusLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoadStatusLbl.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoadStatusLbl.Location = New System.Drawing.Point(40, 0)
        Me.LoadStatusLbl.Name = "LoadStatusLbl"
        Me.LoadStatusLbl.Size = New System.Drawing.Size(672, 58)
        Me.LoadStatusLbl.TabIndex = 4
        Me.LoadStatusLbl.Text = "Available Connections"
        Me.LoadStatusLbl.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'DownLoadInfo
        '
        Me.DownLoadInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DownLoadInfo.Font = New System.Drawing.Font("Century Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DownLoadInfo.Location = New System.Drawing.Point(40, 224)
        Me.DownLoadInfo.Name = "DownLoadInfo"
        Me.DownLoadInfo.Size = New System.Drawing.Size(672, 68)
        Me.DownLoadInfo.TabIndex = 6
        '
        'CommsProgress
        '
        Me.CommsProgress.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.CommsProgress.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.CommsProgress.BackColor = System.Drawing.Color.Transparent
        Me.CommsProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommsProgress.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommsProgress.Location = New System.Drawing.Point(40, 177)
        Me.CommsProgress.MaxValue = 100000R
        Me.CommsProgress.Name = "CommsProgress"
        Me.CommsProgress.PercentageBasedOn = JCS.Components.NeroBar.NeroBarPercentageCalculationModes.NbpcmMaxValue
        Me.CommsProgress.PercentageShow = True
        Me.CommsProgress.Segment1Color = System.Drawing.Color.FromArgb(CType(CType(65, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.CommsProgress.SegmentCount = JCS.Components.NeroBar.NeroBarSegments.One
        Me.CommsProgress.Size = New System.Drawing.Size(672, 44)
        Me.CommsProgress.TabIndex = 7
        Me.CommsProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AvailConnsLst
        '
        Me.AvailConnsLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AvailConnsLst.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AvailConnsLst.FormattingEnabled = True
        Me.AvailConnsLst.ItemHeight = 16
        Me.AvailConnsLst.Location = New System.Drawing.Point(40, 61)
        Me.AvailConnsLst.Name = "AvailConnsLst"
        Me.AvailConnsLst.Size = New System.Drawing.Size(672, 110)
        Me.AvailConnsLst.TabIndex = 8
        '
        'pbIxbedorLogo
        '
        Me.pbIxbedorLogo.BackColor = System.Drawing.Color.Transparent
        Me.pbIxbedorLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbIxbedorLogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbIxbedorLogo.Image = CType(resources.GetObject("pbIxbedorLogo.Image"), System.Drawing.Image)
        Me.pbIxbedorLogo.Location = New System.Drawing.Point(165, 3)
        Me.pbIxbedorLogo.Name = "pbIxbedorLogo"
        Me.pbIxbedorLogo.Size = New System.Drawing.Size(754, 156)
        Me.pbIxbedorLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbIxbedorLogo.TabIndex = 9
        Me.pbIxbedorLogo.TabStop = False
        '
        'StatusImg
        '
        Me.StatusImg.ImageStream = CType(resources.GetObject("StatusImg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.StatusImg.TransparentColor = System.Drawing.Color.Transparent
        Me.StatusImg.Images.SetKeyName(0, "ok16.png")
        Me.StatusImg.Images.SetKeyName(1, "cancel16.png")
        Me.StatusImg.Images.SetKeyName(2, "50.png")
        '
        'ProgTmr
        '
        Me.ProgTmr.Interval = 200
        '
        'ConfigReader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(1086, 573)
        Me.Controls.Add(Me.MasterSplit)
        Me.Controls.Add(Me.SSLoggerLbl)
        Me.Controls.Add(Me.tableLayoutPanel1)
        Me.Controls.Add(Me.toolStrip1)
        Me.DockAreas = CType(WeifenLuo.WinFormsUI.Docking.DockAreas.Document, WeifenLuo.WinFormsUI.Docking.DockAreas)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = Global.DorriRo.My.Resources.Resources.ConIcon
        Me.KeyPreview = True
        Me.Name = "ConfigReader"
        Me.Text = "Configuration"
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.SSLoggerLbl.ResumeLayout(False)
        Me.SSLoggerLbl.PerformLayout()
        Me.MasterTabs.ResumeLayout(False)
        Me.InfoTab.ResumeLayout(False)
        Me.InfoTable.ResumeLayout(False)
        Me.InfoTable.PerformLayout()
        Me.CANInputs.ResumeLayout(False)
        Me.CANOutputs.ResumeLayout(False)
        Me.CANTxSplit.Panel1.ResumeLayout(False)
        Me.CANTxSplit.Panel2.ResumeLayout(False)
        CType(Me.CANTxSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CANTxSplit.ResumeLayout(False)
        Me.Inputs.ResumeLayout(False)
        Me.Cfg.ResumeLayout(False)
        Me.Logger.ResumeLayout(False)
        Me.splitContainer1.Panel1.ResumeLayout(False)
        Me.splitContainer1.Panel2.ResumeLayout(False)
        CType(Me.splitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainer1.ResumeLayout(False)
        Me.ShiftLog.ResumeLayout(False)
        Me.CTMS.ResumeLayout(False)
        Me.MasterSplit.Panel1.ResumeLayout(False)
        CType(Me.MasterSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MasterSplit.ResumeLayout(False)
        Me.tableLayoutPanel1.ResumeLayout(False)
        Me.tableLayoutPanel2.ResumeLayout(False)
        CType(Me.pbIxbedorLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private SSLoggerLbl As System.Windows.Forms.StatusStrip
    Private InfoTab As System.Windows.Forms.TabPage
    Private InfoTable As System.Windows.Forms.TableLayoutPanel
    Private Cfg As System.Windows.Forms.TabPage
    Private ShiftLog As System.Windows.Forms.TabPage
    Private CANTxSplit As System.Windows.Forms.SplitContainer
    Private splitContainer1 As System.Windows.Forms.SplitContainer
    Private tableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Private tableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Private CTMS As System.Windows.Forms.ContextMenuStrip
    Private TabImgs As System.Windows.Forms.ImageList
    Private label1 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label
    Private label6 As System.Windows.Forms.Label
    Private label7 As System.Windows.Forms.Label
    Private label8 As System.Windows.Forms.Label
    Private label9 As System.Windows.Forms.Label
    Private label10 As System.Windows.Forms.Label
    Private label11 As System.Windows.Forms.Label
    Private label12 As System.Windows.Forms.Label
    Private label13 As System.Windows.Forms.Label
    Private columnHeader1 As System.Windows.Forms.ColumnHeader
    Private columnHeader3 As System.Windows.Forms.ColumnHeader
    Private columnHeader4 As System.Windows.Forms.ColumnHeader
    Private columnHeader5 As System.Windows.Forms.ColumnHeader
    Private columnHeader6 As System.Windows.Forms.ColumnHeader
    Private columnHeader7 As System.Windows.Forms.ColumnHeader
    Private columnHeader8 As System.Windows.Forms.ColumnHeader
    Private columnHeader9 As System.Windows.Forms.ColumnHeader
End Class
