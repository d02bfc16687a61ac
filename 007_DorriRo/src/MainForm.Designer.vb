Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Private WithEvents oBD2ViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents extractCalibrationFromFirmwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cANLogExporterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private BaudCommsErrLbl As System.Windows.Forms.ToolStripStatusLabel
    Private toolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Private toolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents compareCalibrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents CalCmpCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents commsMonitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsDataView As System.Windows.Forms.ToolStripButton
    Private WithEvents CANAliveTmr As System.Windows.Forms.Timer
    Private tsConnNameLbl As System.Windows.Forms.ToolStripStatusLabel
    Private toolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Private tsFirmLbl As System.Windows.Forms.ToolStripStatusLabel
    Private TsRxOvrFlow As System.Windows.Forms.ToolStripStatusLabel
    Private tsRxErrLbl As System.Windows.Forms.ToolStripStatusLabel
    Private tsTxErrlbl As System.Windows.Forms.ToolStripStatusLabel
    Private tsBusLoadlbl As System.Windows.Forms.ToolStripStatusLabel
    Private tsUpTimeLbl As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents tsAPSCmd As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents propertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsNewCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents newLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents bootLoaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents connectToAnalyserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Private recentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents activateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents aboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents helpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents addTabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents saveLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents openLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents originalLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents importToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents DashCfgCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents aPSConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TsCANTransmit As System.Windows.Forms.ToolStripButton
    Private WithEvents TsCfgCmd As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents lapSimulatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents CANBootloadCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents dashConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents boostControllerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents dutySimulatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents aPSTestingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents productionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cANMessagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cANParametersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private windowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BoostCfgCmd As System.Windows.Forms.ToolStripButton
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents LoadLayoutCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents SaveLayoutCmd As System.Windows.Forms.ToolStripButton
    Private WithEvents TsAddTabCmd As System.Windows.Forms.ToolStripButton
    Private statusStrip1 As System.Windows.Forms.StatusStrip
    Private toolStrip1 As System.Windows.Forms.ToolStrip
    Private menuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HDDWarnLbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LeakTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CCUTestingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsRemoteMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewCalibrationHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ManageFavouritesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNewFavouriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteExistingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayoutFavouritesComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents LayoutFavouritesToolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LayoutFavouritesToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SaveCurrentFavouriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameCurrentFavouriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DiagnosticsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsBaudRateLbl As System.Windows.Forms.ToolStripStatusLabel

    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.menuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.fileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.newLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.openLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.compareCalibrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewCalibrationHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.extractCalibrationFromFirmwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.connectToAnalyserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.importToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.originalLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.recentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ManageFavouritesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewFavouriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteExistingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveCurrentFavouriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameCurrentFavouriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.windowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cANParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cANMessagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addTabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dashConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.aPSConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.boostControllerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bootLoaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.propertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cANLogExporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.oBD2ViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.productionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.aPSTestingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dutySimulatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lapSimulatorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeakTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CCUTestingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.aboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.activateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.commsMonitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiagnosticsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsNewCmd = New System.Windows.Forms.ToolStripButton()
        Me.LoadLayoutCmd = New System.Windows.Forms.ToolStripButton()
        Me.SaveLayoutCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.CalCmpCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsAddTabCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsAPSCmd = New System.Windows.Forms.ToolStripButton()
        Me.BoostCfgCmd = New System.Windows.Forms.ToolStripButton()
        Me.DashCfgCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsCfgCmd = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CANBootloadCmd = New System.Windows.Forms.ToolStripButton()
        Me.TsCANTransmit = New System.Windows.Forms.ToolStripButton()
        Me.tsDataView = New System.Windows.Forms.ToolStripButton()
        Me.tsRemoteMode = New System.Windows.Forms.ToolStripButton()
        Me.LayoutFavouritesToolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.LayoutFavouritesToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.LayoutFavouritesComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsUpTimeLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsBusLoadlbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsTxErrlbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsRxErrLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsBaudRateLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsRxOvrFlow = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BaudCommsErrLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.HDDWarnLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.toolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsFirmLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsConnNameLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CANAliveTmr = New System.Windows.Forms.Timer(Me.components)
        Me.menuStrip1.SuspendLayout()
        Me.toolStrip1.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuStrip1
        '
        Me.menuStrip1.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileToolStripMenuItem, Me.windowsToolStripMenuItem, Me.productionToolStripMenuItem, Me.helpToolStripMenuItem})
        Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.menuStrip1.Name = "menuStrip1"
        Me.menuStrip1.Size = New System.Drawing.Size(1008, 25)
        Me.menuStrip1.TabIndex = 1
        Me.menuStrip1.Text = "menuStrip1"
        '
        'fileToolStripMenuItem
        '
        Me.fileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.newLayoutToolStripMenuItem, Me.openLayoutToolStripMenuItem, Me.saveLayoutToolStripMenuItem, Me.toolStripSeparator8, Me.compareCalibrationToolStripMenuItem, Me.ViewCalibrationHistoryToolStripMenuItem, Me.extractCalibrationFromFirmwareToolStripMenuItem, Me.toolStripSeparator5, Me.connectToAnalyserToolStripMenuItem, Me.toolStripSeparator7, Me.importToolStripMenuItem, Me.toolStripSeparator4, Me.recentToolStripMenuItem, Me.ToolStripSeparator11, Me.ManageFavouritesToolStripMenuItem, Me.toolStripSeparator6, Me.exitToolStripMenuItem})
        Me.fileToolStripMenuItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fileToolStripMenuItem.Name = "fileToolStripMenuItem"
        Me.fileToolStripMenuItem.Size = New System.Drawing.Size(40, 21)
        Me.fileToolStripMenuItem.Text = "File"
        '
        'newLayoutToolStripMenuItem
        '
        Me.newLayoutToolStripMenuItem.Image = My.Resources._New
        Me.newLayoutToolStripMenuItem.Name = "newLayoutToolStripMenuItem"
        Me.newLayoutToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.newLayoutToolStripMenuItem.Text = "New Layout"
        '
        'openLayoutToolStripMenuItem
        '
        Me.openLayoutToolStripMenuItem.Image = My.Resources.Open
        Me.openLayoutToolStripMenuItem.Name = "openLayoutToolStripMenuItem"
        Me.openLayoutToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.openLayoutToolStripMenuItem.Text = "Open Layout"
        '
        'saveLayoutToolStripMenuItem
        '
        Me.saveLayoutToolStripMenuItem.Image = My.Resources.Save
        Me.saveLayoutToolStripMenuItem.Name = "saveLayoutToolStripMenuItem"
        Me.saveLayoutToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.saveLayoutToolStripMenuItem.Text = "Save Layout"
        '
        'toolStripSeparator8
        '
        Me.toolStripSeparator8.Name = "toolStripSeparator8"
        Me.toolStripSeparator8.Size = New System.Drawing.Size(273, 6)
        '
        'compareCalibrationToolStripMenuItem
        '
        Me.compareCalibrationToolStripMenuItem.Name = "compareCalibrationToolStripMenuItem"
        Me.compareCalibrationToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.compareCalibrationToolStripMenuItem.Text = "Compare Calibration"
        '
        'ViewCalibrationHistoryToolStripMenuItem
        '
        Me.ViewCalibrationHistoryToolStripMenuItem.Name = "ViewCalibrationHistoryToolStripMenuItem"
        Me.ViewCalibrationHistoryToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.ViewCalibrationHistoryToolStripMenuItem.Text = "View Calibration History"
        '
        'extractCalibrationFromFirmwareToolStripMenuItem
        '
        Me.extractCalibrationFromFirmwareToolStripMenuItem.Name = "extractCalibrationFromFirmwareToolStripMenuItem"
        Me.extractCalibrationFromFirmwareToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.extractCalibrationFromFirmwareToolStripMenuItem.Text = "Extract Calibration From Firmware"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(273, 6)
        '
        'connectToAnalyserToolStripMenuItem
        '
        Me.connectToAnalyserToolStripMenuItem.Image = My.Resources.USBConn
        Me.connectToAnalyserToolStripMenuItem.Name = "connectToAnalyserToolStripMenuItem"
        Me.connectToAnalyserToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.connectToAnalyserToolStripMenuItem.Text = "Change Comms"
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(273, 6)
        '
        'importToolStripMenuItem
        '
        Me.importToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.originalLayoutToolStripMenuItem})
        Me.importToolStripMenuItem.Name = "importToolStripMenuItem"
        Me.importToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.importToolStripMenuItem.Text = "Import"
        '
        'originalLayoutToolStripMenuItem
        '
        Me.originalLayoutToolStripMenuItem.Name = "originalLayoutToolStripMenuItem"
        Me.originalLayoutToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.originalLayoutToolStripMenuItem.Text = "Original Layout"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(273, 6)
        '
        'recentToolStripMenuItem
        '
        Me.recentToolStripMenuItem.Name = "recentToolStripMenuItem"
        Me.recentToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.recentToolStripMenuItem.Text = "Recent"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(273, 6)
        '
        'ManageFavouritesToolStripMenuItem
        '
        Me.ManageFavouritesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewFavouriteToolStripMenuItem, Me.DeleteExistingToolStripMenuItem, Me.SaveCurrentFavouriteToolStripMenuItem, Me.RenameCurrentFavouriteToolStripMenuItem})
        Me.ManageFavouritesToolStripMenuItem.Name = "ManageFavouritesToolStripMenuItem"
        Me.ManageFavouritesToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.ManageFavouritesToolStripMenuItem.Text = "Manage Favourites"
        '
        'AddNewFavouriteToolStripMenuItem
        '
        Me.AddNewFavouriteToolStripMenuItem.Name = "AddNewFavouriteToolStripMenuItem"
        Me.AddNewFavouriteToolStripMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.AddNewFavouriteToolStripMenuItem.Text = "Add New Favourite"
        '
        'DeleteExistingToolStripMenuItem
        '
        Me.DeleteExistingToolStripMenuItem.Name = "DeleteExistingToolStripMenuItem"
        Me.DeleteExistingToolStripMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.DeleteExistingToolStripMenuItem.Text = "Delete Existing"
        '
        'SaveCurrentFavouriteToolStripMenuItem
        '
        Me.SaveCurrentFavouriteToolStripMenuItem.Name = "SaveCurrentFavouriteToolStripMenuItem"
        Me.SaveCurrentFavouriteToolStripMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.SaveCurrentFavouriteToolStripMenuItem.Text = "Save Current Favourite"
        '
        'RenameCurrentFavouriteToolStripMenuItem
        '
        Me.RenameCurrentFavouriteToolStripMenuItem.Name = "RenameCurrentFavouriteToolStripMenuItem"
        Me.RenameCurrentFavouriteToolStripMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.RenameCurrentFavouriteToolStripMenuItem.Text = "Rename Current Favourite"
        '
        'toolStripSeparator6
        '
        Me.toolStripSeparator6.Name = "toolStripSeparator6"
        Me.toolStripSeparator6.Size = New System.Drawing.Size(273, 6)
        '
        'exitToolStripMenuItem
        '
        Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
        Me.exitToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.exitToolStripMenuItem.Text = "Exit"
        '
        'windowsToolStripMenuItem
        '
        Me.windowsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cANParametersToolStripMenuItem, Me.cANMessagesToolStripMenuItem, Me.addTabToolStripMenuItem, Me.dashConfigurationToolStripMenuItem, Me.aPSConfigurationToolStripMenuItem, Me.boostControllerToolStripMenuItem, Me.bootLoaderToolStripMenuItem, Me.propertiesToolStripMenuItem, Me.cANLogExporterToolStripMenuItem, Me.oBD2ViewerToolStripMenuItem})
        Me.windowsToolStripMenuItem.Name = "windowsToolStripMenuItem"
        Me.windowsToolStripMenuItem.Size = New System.Drawing.Size(74, 21)
        Me.windowsToolStripMenuItem.Text = "Windows"
        '
        'cANParametersToolStripMenuItem
        '
        Me.cANParametersToolStripMenuItem.Image = My.Resources.parameter
        Me.cANParametersToolStripMenuItem.Name = "cANParametersToolStripMenuItem"
        Me.cANParametersToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.cANParametersToolStripMenuItem.Text = "Parameters"
        '
        'cANMessagesToolStripMenuItem
        '
        Me.cANMessagesToolStripMenuItem.Image = My.Resources.CANBusMsg
        Me.cANMessagesToolStripMenuItem.Name = "cANMessagesToolStripMenuItem"
        Me.cANMessagesToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.cANMessagesToolStripMenuItem.Text = "CAN Bus Messages"
        '
        'addTabToolStripMenuItem
        '
        Me.addTabToolStripMenuItem.Image = My.Resources.TabAdd
        Me.addTabToolStripMenuItem.Name = "addTabToolStripMenuItem"
        Me.addTabToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.addTabToolStripMenuItem.Text = "Add Tab"
        '
        'dashConfigurationToolStripMenuItem
        '
        Me.dashConfigurationToolStripMenuItem.Image = My.Resources.Dash
        Me.dashConfigurationToolStripMenuItem.Name = "dashConfigurationToolStripMenuItem"
        Me.dashConfigurationToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.dashConfigurationToolStripMenuItem.Text = "Dash Configuration"
        Me.dashConfigurationToolStripMenuItem.Visible = False
        '
        'aPSConfigurationToolStripMenuItem
        '
        Me.aPSConfigurationToolStripMenuItem.Image = My.Resources.APS
        Me.aPSConfigurationToolStripMenuItem.Name = "aPSConfigurationToolStripMenuItem"
        Me.aPSConfigurationToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.aPSConfigurationToolStripMenuItem.Text = "APS Configuration"
        Me.aPSConfigurationToolStripMenuItem.Visible = False
        '
        'boostControllerToolStripMenuItem
        '
        Me.boostControllerToolStripMenuItem.Image = My.Resources.Boost
        Me.boostControllerToolStripMenuItem.Name = "boostControllerToolStripMenuItem"
        Me.boostControllerToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.boostControllerToolStripMenuItem.Text = "Waste Gate Controller"
        Me.boostControllerToolStripMenuItem.Visible = False
        '
        'bootLoaderToolStripMenuItem
        '
        Me.bootLoaderToolStripMenuItem.Image = My.Resources.Flash
        Me.bootLoaderToolStripMenuItem.Name = "bootLoaderToolStripMenuItem"
        Me.bootLoaderToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.bootLoaderToolStripMenuItem.Text = "Boot Loader"
        '
        'propertiesToolStripMenuItem
        '
        Me.propertiesToolStripMenuItem.Name = "propertiesToolStripMenuItem"
        Me.propertiesToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.propertiesToolStripMenuItem.Text = "Properties"
        '
        'cANLogExporterToolStripMenuItem
        '
        Me.cANLogExporterToolStripMenuItem.Name = "cANLogExporterToolStripMenuItem"
        Me.cANLogExporterToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.cANLogExporterToolStripMenuItem.Text = "CAN Log Exporter"
        '
        'oBD2ViewerToolStripMenuItem
        '
        Me.oBD2ViewerToolStripMenuItem.Name = "oBD2ViewerToolStripMenuItem"
        Me.oBD2ViewerToolStripMenuItem.Size = New System.Drawing.Size(211, 22)
        Me.oBD2ViewerToolStripMenuItem.Text = "OBD2 Viewer"
        Me.oBD2ViewerToolStripMenuItem.Visible = False
        '
        'productionToolStripMenuItem
        '
        Me.productionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aPSTestingToolStripMenuItem, Me.dutySimulatorToolStripMenuItem, Me.lapSimulatorToolStripMenuItem, Me.LeakTestToolStripMenuItem, Me.CCUTestingToolStripMenuItem})
        Me.productionToolStripMenuItem.Name = "productionToolStripMenuItem"
        Me.productionToolStripMenuItem.Size = New System.Drawing.Size(85, 21)
        Me.productionToolStripMenuItem.Text = "Production"
        Me.productionToolStripMenuItem.Visible = False
        '
        'aPSTestingToolStripMenuItem
        '
        Me.aPSTestingToolStripMenuItem.Image = My.Resources.APS
        Me.aPSTestingToolStripMenuItem.Name = "aPSTestingToolStripMenuItem"
        Me.aPSTestingToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.aPSTestingToolStripMenuItem.Text = "APS Testing"
        Me.aPSTestingToolStripMenuItem.Visible = False
        '
        'dutySimulatorToolStripMenuItem
        '
        Me.dutySimulatorToolStripMenuItem.Name = "dutySimulatorToolStripMenuItem"
        Me.dutySimulatorToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.dutySimulatorToolStripMenuItem.Text = "Duty Simulator"
        Me.dutySimulatorToolStripMenuItem.Visible = False
        '
        'lapSimulatorToolStripMenuItem
        '
        Me.lapSimulatorToolStripMenuItem.Name = "lapSimulatorToolStripMenuItem"
        Me.lapSimulatorToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.lapSimulatorToolStripMenuItem.Text = "Lap Simulator"
        Me.lapSimulatorToolStripMenuItem.Visible = False
        '
        'LeakTestToolStripMenuItem
        '
        Me.LeakTestToolStripMenuItem.Name = "LeakTestToolStripMenuItem"
        Me.LeakTestToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.LeakTestToolStripMenuItem.Text = "Leak Test"
        '
        'CCUTestingToolStripMenuItem
        '
        Me.CCUTestingToolStripMenuItem.Name = "CCUTestingToolStripMenuItem"
        Me.CCUTestingToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.CCUTestingToolStripMenuItem.Text = "Signoff Testing"
        '
        'helpToolStripMenuItem
        '
        Me.helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.aboutToolStripMenuItem, Me.activateToolStripMenuItem, Me.commsMonitorToolStripMenuItem, Me.DiagnosticsToolStripMenuItem})
        Me.helpToolStripMenuItem.Name = "helpToolStripMenuItem"
        Me.helpToolStripMenuItem.Size = New System.Drawing.Size(47, 21)
        Me.helpToolStripMenuItem.Text = "Help"
        '
        'aboutToolStripMenuItem
        '
        Me.aboutToolStripMenuItem.Image = My.Resources.About
        Me.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem"
        Me.aboutToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.aboutToolStripMenuItem.Text = "About"
        '
        'activateToolStripMenuItem
        '
        Me.activateToolStripMenuItem.Image = My.Resources.Activate
        Me.activateToolStripMenuItem.Name = "activateToolStripMenuItem"
        Me.activateToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.activateToolStripMenuItem.Text = "Activate"
        '
        'commsMonitorToolStripMenuItem
        '
        Me.commsMonitorToolStripMenuItem.Name = "commsMonitorToolStripMenuItem"
        Me.commsMonitorToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.commsMonitorToolStripMenuItem.Text = "Comms Monitor"
        '
        'DiagnosticsToolStripMenuItem
        '
        Me.DiagnosticsToolStripMenuItem.Name = "DiagnosticsToolStripMenuItem"
        Me.DiagnosticsToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.DiagnosticsToolStripMenuItem.Text = "Diagnostics"
        '
        'toolStrip1
        '
        Me.toolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNewCmd, Me.LoadLayoutCmd, Me.SaveLayoutCmd, Me.toolStripSeparator9, Me.CalCmpCmd, Me.toolStripSeparator10, Me.TsAddTabCmd, Me.toolStripSeparator1, Me.tsAPSCmd, Me.BoostCfgCmd, Me.DashCfgCmd, Me.toolStripSeparator2, Me.TsCfgCmd, Me.toolStripSeparator3, Me.CANBootloadCmd, Me.TsCANTransmit, Me.tsDataView, Me.tsRemoteMode, Me.LayoutFavouritesToolStripSeparator, Me.LayoutFavouritesToolStripLabel, Me.LayoutFavouritesComboBox})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.Size = New System.Drawing.Size(1008, 31)
        Me.toolStrip1.TabIndex = 2
        Me.toolStrip1.Text = "toolStrip1"
        '
        'tsNewCmd
        '
        Me.tsNewCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsNewCmd.Image = My.Resources._New
        Me.tsNewCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsNewCmd.Name = "tsNewCmd"
        Me.tsNewCmd.Size = New System.Drawing.Size(28, 28)
        Me.tsNewCmd.Text = "New Layout"
        '
        'LoadLayoutCmd
        '
        Me.LoadLayoutCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LoadLayoutCmd.Image = My.Resources.Open
        Me.LoadLayoutCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LoadLayoutCmd.Name = "LoadLayoutCmd"
        Me.LoadLayoutCmd.Size = New System.Drawing.Size(28, 28)
        Me.LoadLayoutCmd.Text = "Open Layout"
        '
        'SaveLayoutCmd
        '
        Me.SaveLayoutCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveLayoutCmd.Image = My.Resources.Save
        Me.SaveLayoutCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveLayoutCmd.Name = "SaveLayoutCmd"
        Me.SaveLayoutCmd.Size = New System.Drawing.Size(28, 28)
        Me.SaveLayoutCmd.Text = "Save Layout"
        '
        'toolStripSeparator9
        '
        Me.toolStripSeparator9.Name = "toolStripSeparator9"
        Me.toolStripSeparator9.Size = New System.Drawing.Size(6, 31)
        '
        'CalCmpCmd
        '
        Me.CalCmpCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CalCmpCmd.Image = My.Resources.Cmp_tab
        Me.CalCmpCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CalCmpCmd.Name = "CalCmpCmd"
        Me.CalCmpCmd.Size = New System.Drawing.Size(28, 28)
        Me.CalCmpCmd.Text = "Calibration Compare"
        '
        'toolStripSeparator10
        '
        Me.toolStripSeparator10.Name = "toolStripSeparator10"
        Me.toolStripSeparator10.Size = New System.Drawing.Size(6, 31)
        '
        'TsAddTabCmd
        '
        Me.TsAddTabCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsAddTabCmd.Image = My.Resources.TabAdd
        Me.TsAddTabCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsAddTabCmd.Name = "TsAddTabCmd"
        Me.TsAddTabCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsAddTabCmd.Text = "Add Tab Page"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'tsAPSCmd
        '
        Me.tsAPSCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsAPSCmd.Image = My.Resources.APS
        Me.tsAPSCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsAPSCmd.Name = "tsAPSCmd"
        Me.tsAPSCmd.Size = New System.Drawing.Size(28, 28)
        Me.tsAPSCmd.Text = "APS Configuration"
        Me.tsAPSCmd.Visible = False
        '
        'BoostCfgCmd
        '
        Me.BoostCfgCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BoostCfgCmd.Image = My.Resources.Boost
        Me.BoostCfgCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BoostCfgCmd.Name = "BoostCfgCmd"
        Me.BoostCfgCmd.Size = New System.Drawing.Size(28, 28)
        Me.BoostCfgCmd.Text = "Open Waste Gate Controller"
        Me.BoostCfgCmd.Visible = False
        '
        'DashCfgCmd
        '
        Me.DashCfgCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DashCfgCmd.Image = My.Resources.Dash
        Me.DashCfgCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DashCfgCmd.Name = "DashCfgCmd"
        Me.DashCfgCmd.Size = New System.Drawing.Size(28, 28)
        Me.DashCfgCmd.Text = "Dash Configuration"
        Me.DashCfgCmd.Visible = False
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(6, 31)
        Me.toolStripSeparator2.Visible = False
        '
        'TsCfgCmd
        '
        Me.TsCfgCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsCfgCmd.Image = My.Resources.Connect
        Me.TsCfgCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsCfgCmd.Name = "TsCfgCmd"
        Me.TsCfgCmd.Size = New System.Drawing.Size(28, 28)
        Me.TsCfgCmd.Text = "Calibration Window"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(6, 31)
        '
        'CANBootloadCmd
        '
        Me.CANBootloadCmd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CANBootloadCmd.Image = My.Resources.Flash
        Me.CANBootloadCmd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CANBootloadCmd.Name = "CANBootloadCmd"
        Me.CANBootloadCmd.Size = New System.Drawing.Size(28, 28)
        Me.CANBootloadCmd.Text = "Upload Firmware"
        Me.CANBootloadCmd.Visible = False
        '
        'TsCANTransmit
        '
        Me.TsCANTransmit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TsCANTransmit.Image = My.Resources.CANTx
        Me.TsCANTransmit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TsCANTransmit.Name = "TsCANTransmit"
        Me.TsCANTransmit.Size = New System.Drawing.Size(28, 28)
        Me.TsCANTransmit.Text = "CAN Tx Window"
        '
        'tsDataView
        '
        Me.tsDataView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDataView.Image = My.Resources.Analysis
        Me.tsDataView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDataView.Name = "tsDataView"
        Me.tsDataView.Size = New System.Drawing.Size(28, 28)
        Me.tsDataView.Text = "Data View"
        '
        'tsRemoteMode
        '
        Me.tsRemoteMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsRemoteMode.Image = My.Resources.RemoteMode
        Me.tsRemoteMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsRemoteMode.Name = "tsRemoteMode"
        Me.tsRemoteMode.Size = New System.Drawing.Size(28, 28)
        Me.tsRemoteMode.Text = "Remote Mode"
        '
        'LayoutFavouritesToolStripSeparator
        '
        Me.LayoutFavouritesToolStripSeparator.Name = "LayoutFavouritesToolStripSeparator"
        Me.LayoutFavouritesToolStripSeparator.Size = New System.Drawing.Size(6, 31)
        '
        'LayoutFavouritesToolStripLabel
        '
        Me.LayoutFavouritesToolStripLabel.AutoSize = False
        Me.LayoutFavouritesToolStripLabel.Name = "LayoutFavouritesToolStripLabel"
        Me.LayoutFavouritesToolStripLabel.Size = New System.Drawing.Size(120, 28)
        Me.LayoutFavouritesToolStripLabel.Text = "Favourites: "
        Me.LayoutFavouritesToolStripLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LayoutFavouritesComboBox
        '
        Me.LayoutFavouritesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayoutFavouritesComboBox.Name = "LayoutFavouritesComboBox"
        Me.LayoutFavouritesComboBox.Size = New System.Drawing.Size(121, 31)
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsUpTimeLbl, Me.tsBusLoadlbl, Me.tsTxErrlbl, Me.tsRxErrLbl, Me.tsBaudRateLbl, Me.TsRxOvrFlow, Me.BaudCommsErrLbl, Me.HDDWarnLbl, Me.toolStripStatusLabel1, Me.tsFirmLbl, Me.tsConnNameLbl})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 666)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.statusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.statusStrip1.TabIndex = 3
        Me.statusStrip1.Text = "statusStrip1"
        '
        'tsUpTimeLbl
        '
        Me.tsUpTimeLbl.Name = "tsUpTimeLbl"
        Me.tsUpTimeLbl.Size = New System.Drawing.Size(58, 17)
        Me.tsUpTimeLbl.Text = "Up Time: "
        '
        'tsBusLoadlbl
        '
        Me.tsBusLoadlbl.Name = "tsBusLoadlbl"
        Me.tsBusLoadlbl.Size = New System.Drawing.Size(58, 17)
        Me.tsBusLoadlbl.Text = "Bus Load:"
        '
        'tsTxErrlbl
        '
        Me.tsTxErrlbl.BackColor = System.Drawing.SystemColors.Control
        Me.tsTxErrlbl.Name = "tsTxErrlbl"
        Me.tsTxErrlbl.Size = New System.Drawing.Size(38, 17)
        Me.tsTxErrlbl.Text = "Tx Err:"
        '
        'tsRxErrLbl
        '
        Me.tsRxErrLbl.Name = "tsRxErrLbl"
        Me.tsRxErrLbl.Size = New System.Drawing.Size(39, 17)
        Me.tsRxErrLbl.Text = "Rx Err:"
        '
        'tsBaudRateLbl
        '
        Me.tsBaudRateLbl.Name = "tsBaudRateLbl"
        Me.tsBaudRateLbl.Size = New System.Drawing.Size(37, 17)
        Me.tsBaudRateLbl.Text = "Baud:"
        '
        'TsRxOvrFlow
        '
        Me.TsRxOvrFlow.Name = "TsRxOvrFlow"
        Me.TsRxOvrFlow.Size = New System.Drawing.Size(73, 17)
        Me.TsRxOvrFlow.Text = "Rx Overflow:"
        Me.TsRxOvrFlow.Visible = False
        '
        'BaudCommsErrLbl
        '
        Me.BaudCommsErrLbl.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.BaudCommsErrLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BaudCommsErrLbl.Image = My.Resources.Warning
        Me.BaudCommsErrLbl.Name = "BaudCommsErrLbl"
        Me.BaudCommsErrLbl.Size = New System.Drawing.Size(202, 17)
        Me.BaudCommsErrLbl.Text = "Errors detected. Check baud rates!"
        Me.BaudCommsErrLbl.Visible = False
        '
        'HDDWarnLbl
        '
        Me.HDDWarnLbl.Image = My.Resources.HDDWarn
        Me.HDDWarnLbl.Name = "HDDWarnLbl"
        Me.HDDWarnLbl.Size = New System.Drawing.Size(104, 17)
        Me.HDDWarnLbl.Text = "HDD Space low"
        Me.HDDWarnLbl.Visible = False
        '
        'toolStripStatusLabel1
        '
        Me.toolStripStatusLabel1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.toolStripStatusLabel1.Name = "toolStripStatusLabel1"
        Me.toolStripStatusLabel1.Size = New System.Drawing.Size(704, 17)
        Me.toolStripStatusLabel1.Spring = True
        '
        'tsFirmLbl
        '
        Me.tsFirmLbl.Name = "tsFirmLbl"
        Me.tsFirmLbl.Size = New System.Drawing.Size(59, 17)
        Me.tsFirmLbl.Text = "Firmware:"
        '
        'tsConnNameLbl
        '
        Me.tsConnNameLbl.Name = "tsConnNameLbl"
        Me.tsConnNameLbl.Size = New System.Drawing.Size(0, 17)
        '
        'CANAliveTmr
        '
        Me.CANAliveTmr.Enabled = True
        Me.CANAliveTmr.Interval = 250
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(1008, 688)
        Me.Controls.Add(Me.toolStrip1)
        Me.Controls.Add(Me.menuStrip1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.menuStrip1
        Me.MinimumSize = New System.Drawing.Size(50, 50)
        Me.Name = "MainForm"
        Me.Text = "ZalvaTia"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.menuStrip1.ResumeLayout(False)
        Me.menuStrip1.PerformLayout()
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
