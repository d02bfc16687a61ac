' Builds the calibration editing view of this docked form from the loaded FlashCfg object and
' keeps it current. DoConfigLayout fills the header labels and calls LoadTabs, which creates one
' tab page per named tab, filled with group boxes of editor controls. It then loads the live
' window and the input, CAN output, CAN input and logger lists in that order, and sets the
' connection status, duplicate warning and save commands. LoadTabs wires each control's change and
' help handlers once. RefreshLayout later writes current values back into those controls, and
' RepositionTabControls lays out the existing group boxes again without rewiring them. ContextHelp
' sends the hovered parameter's help text to an open help window.
Imports System.Math
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ZalviRio
Imports ZenroZa
Imports WeifenLuo.WinFormsUI.Docking
Imports ConfigText
Imports System.Threading
Imports CalnoLin

Partial Public Class ConfigReader
    Inherits DockContent

    ''' <summary>
    ''' Set to True in DoConfigLayout only after LoadCANOutputLst returns, and before the CAN input
    ''' list loads. Nothing in this file clears it, and an exception from the output load leaves it
    ''' unchanged.
    ''' </summary>
    Private m_CANOutputIsLoaded As Boolean
#Region "Physical Layout"
    ''' <summary>
    ''' Status-bar label for overlap warnings. DoConfigLayout always sets its text to
    ''' FlashCfg.DuplicateInfo and shows it only when an output or logger overlap check fails.
    ''' </summary>
    Private TsOutputDuplbl As System.Windows.Forms.ToolStripStatusLabel
    Private ShiftLogLV As System.Windows.Forms.ListView
    Private TsLoggerLbl As System.Windows.Forms.ToolStripStatusLabel
    Private SWVerLbl As System.Windows.Forms.Label
    Private SWBuildLbl As System.Windows.Forms.Label
    Private ProductNameLbl As System.Windows.Forms.Label
    Private CompanyNameLbl As System.Windows.Forms.Label
    Private CANInputs As System.Windows.Forms.TabPage
    Private CANOutputs As System.Windows.Forms.TabPage
    Private Inputs As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Top-level tab control. For configurations with a header version below 5, DoConfigLayout
    ''' removes its Inputs, CANInputs and CANOutputs pages.
    ''' </summary>
    Private MasterTabs As System.Windows.Forms.TabControl
    Private TsStatusLbl As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Holds the pages generated by LoadTabs. RefreshLayout and RepositionTabControls walk these
    ''' pages and expect group boxes directly on each page, with editor controls directly inside the
    ''' groups.
    ''' </summary>
    Private CfgTabs As System.Windows.Forms.TabControl
#End Region

#Region "Config methods"

    ''' <summary>
    ''' Entry point after a configuration is read from a device or a file. It rebuilds every
    ''' generated tab from FlashCfg, so FlashCfg must already be loaded. Any exception is logged and
    ''' replaced by a generic exception, so the caller sees only the fixed message and the details
    ''' live in the debug log.
    ''' </summary>
    Private Sub DoConfigLayout()

        Try

            ' Clearing first keeps repeated layouts from stacking duplicate tabs and duplicate
            ' handler wiring on top of the previous configuration.
            Me.ClearTabs()
            Me.TsLoggerLbl.Visible = False
            Me.SaveAsCmd.Enabled = True
            Me.SaveCalibCmd.Enabled = True
            Me.TsLiveSectcmd.Visible = True

            ' The shift log list is emptied so entries from a previously loaded configuration do
            ' not remain.
            Me.ShiftLogLV.Items.Clear()

            ''' Update the header information
            Me.CompanyNameLbl.Text = Me.FlashCfg.CompanyName
            Me.ProductNameLbl.Text = Me.FlashCfg.ProductName
            Me.ProductSerialLbl.Text = Me.FlashCfg.SerialNumber
            Me.CalNameTxt.Text = Me.FlashCfg.ConfigName
            ' The status-bar calibration text joins the code level and the configuration name. For
            ' example, code level "3.2" and name "Base" give "SW: 3.2 Cal: Base".
            Me.tsCalLbl.Text = "SW: " & Me.FlashCfg.CodeLevel & " Cal: " & Me.FlashCfg.ConfigName
            Me.SWVerLbl.Text = Me.FlashCfg.CodeLevel
            Me.SWBuildLbl.Text = Me.FlashCfg.BuildDate & " " & FlashCfg.BuildTime
            Me.CalNotesTxt.Text = FlashCfg.CalibrationNotes.CalNotes

            Me.MasterSplit.Visible = True
            Me.MasterSplit.BringToFront()

            ''' Load the individual cal tabs
            Me.LoadTabs()
            ''' Load the live data window
            Me.LoadLiveWindow()

            'remove the input/output tabs if we are using a v4 or <
            If Me.FlashCfg.HeaderVersion < 5 Then
                ' These pages are removed here and nowhere in this file are they added back.
                MasterTabs.TabPages.Remove(Inputs)
                MasterTabs.TabPages.Remove(CANInputs)
                MasterTabs.TabPages.Remove(CANOutputs)
            End If

            'add the save MRAM commands if working with an RBS
            If Me.FlashCfg.ProductName.ToLower.Contains("rbs") AndAlso Me.FlashCfg.CodeLevelByte = 21 Then
                ' Both commands are only ever made visible here. A later configuration that fails
                ' the test does not hide them again in this method.
                Me.SaveMRAMcmd.Visible = True
                Me.ClearMRAMCmd.Visible = True
            End If
            'Load the inputs from the current cfgtext
            Me.LoadInputSrcsLst()
            'Load and check the outputs
            Me.LoadCANOutputLst()
            ' The flag is raised between the output load and the input reload, so it is True by
            ' the time LoadCANInputLst runs.
            Me.m_CANOutputIsLoaded = True

            'reload the inputs after the outputs
            Me.LoadCANInputLst()

            ' Load the logger signals
            Me.LoadLoggerSrcsLst()

            ' m_ConfigFromFile selects between live and offline modes. Only the live mode starts
            ' UpdateTmr, which drives periodic updates. Offline editing gets a yellow status and
            ' no timer.
            If Not Me.m_ConfigFromFile Then
                Me.UpdateTmr.Enabled = True
                Me.TsStatusLbl.BackgroundImage = Me.m_oBackgroundBitmap_Green
                Me.TsStatusLbl.ForeColor = Color.White
                Me.TsStatusLbl.Text = "Connected"
            Else
                Me.TsStatusLbl.BackgroundImage = Me.m_oBackgroundBitmap_Yellow
                Me.TsStatusLbl.ForeColor = Color.Black
                Me.TsStatusLbl.Text = "Offline Edit Mode"
            End If

            Me.MasterSplit.Visible = True
            Me.MasterSplit.BringToFront()

            ' Set in both modes, so a file-based configuration is also treated as connected from
            ' here on.
            Me.m_Connected = True

            ' Basic CAN output mode is the inverse of the configuration's advanced transmit flag.
            Me.m_CANOutputBasicMode = Not Me.FlashCfg.CANTxAdv

            'check for duplicate outputs
            If Not FlashCfg.CheckOutputOverlap Then
                ' The logger overlap check runs only when the output check passes, so only one
                ' overlap report can show at a time. In every branch the label text is set to
                ' DuplicateInfo, so it stays in step even when hidden.
                Me.TsOutputDuplbl.Visible = True
                Me.TsOutputDuplbl.Text = FlashCfg.DuplicateInfo
            ElseIf Not FlashCfg.CheckLoggerOverlap Then
                Me.TsOutputDuplbl.Visible = True
                Me.TsOutputDuplbl.Text = FlashCfg.DuplicateInfo
            Else
                Me.TsOutputDuplbl.Visible = False
                Me.TsOutputDuplbl.Text = FlashCfg.DuplicateInfo
            End If

            ' To prevent saving a logger to a tcu/ecu the save all command is disabled
            If Me.FlashCfg.ProductName.ToLower.Contains("logger") Then
                ' The test is a case-insensitive substring match on the product name, so any
                ' product whose name contains "logger" loses the save-all command.
                Me.SaveAllCmd.Enabled = False
            Else
                Me.SaveAllCmd.Enabled = True
            End If

            '' Check for invalid characters in serial number or product name (both of these are used as file names)
            ''   Should have been done in read back module, but just to be safe...
            Dim bBadSerialNumber As Boolean = False
            Dim bBadProductName As Boolean = False

            ' Each character that Path.GetInvalidFileNameChars reports for the current platform is
            ' tested against both strings. A single match sets the matching flag, and the loop
            ' still runs to the end.
            For Each cTmp As Char In System.IO.Path.GetInvalidFileNameChars
                If FlashCfg.SerialNumber.Contains(cTmp) Then
                    bBadSerialNumber = True
                End If
                If FlashCfg.ProductName.Contains(cTmp) Then
                    bBadProductName = True
                End If
            Next

            If bBadSerialNumber OrElse bBadProductName Then
                ' The problem is always logged. The message box appears only when the Production
                ' activation setting read with GetSetting equals the string "True", and the
                ' default used when the setting is missing is "False". Layout carries on either
                ' way.
                DebugLog.Instance.LogEvent(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, "DoConfigLayout", "Calibration contains invalid characters in either the serial number or product name.", DebugLog.enumDebugEventType.Info)
                If GetSetting("ZalvaTia", "Activation", "Production", "False") = "True" Then
                    IxbedorMessageFrm.Show(Me, "Calibration", "Calibration contains invalid characters in either the serial number or product name", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                End If
            End If

        Catch Exp As Exception

            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, Exp)
            Throw New Exception("Config layout failed")
        End Try

    End Sub

    ''' <summary>
    ''' Pushes current FlashCfg values into the generated editors without rebuilding them. A
    ''' ConfigTxt with a nonzero ParamAddress is read by address, which is how live variables placed
    ''' by LoadTabs are tracked; any other ConfigTxt is read by name. InterpTable controls are read
    ''' by CtlName. Controls not directly inside a GroupBox are not visited. Errors are logged and
    ''' swallowed, so a failure partway leaves later controls unrefreshed.
    ''' </summary>
    Private Sub RefreshLayout()
        Try
            For Each cfgTb As TabPage In Me.CfgTabs.TabPages
                For Each ctl As Control In cfgTb.Controls
                    If TypeOf ctl Is GroupBox Then
                        For Each pCtl As Control In ctl.Controls
                            ' Update text controls with live info
                            If TypeOf pCtl Is ConfigText.ConfigTxt Then
                                Dim cTxt As ConfigText.ConfigTxt = DirectCast(pCtl, ConfigText.ConfigTxt)
                                If cTxt.ParamAddress <> 0 Then
                                    cTxt.ParamValue = Me.FlashCfg.GetValueFromAddress((cTxt.ParamAddress))
                                Else
                                    cTxt.ParamValue = Me.FlashCfg.GetValueFromName((cTxt.ParamName))
                                End If
                            ElseIf TypeOf pCtl Is ConfigText.InterpTable Then
                                Dim iTbl As ConfigText.InterpTable = DirectCast(pCtl, ConfigText.InterpTable)
                                iTbl.Values = Me.FlashCfg.GetInterpValuesFromName(iTbl.CtlName)
                            End If
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one TabPage per non-empty name from GetTabNames, filled with one GroupBox per unique
    ''' group. Parameters are placed by their runtime type: scalar types become ConfigTxt rows, and
    ''' table types become InterpTable grids. The running y stacks each group below the previous
    ''' one, and txtTop stacks controls inside a group starting at 15. Afterwards groups are set to
    ''' a common width and any that overflow MasterSplit are moved into a second column.
    ''' </summary>
    Private Sub LoadTabs()
        Dim i, y As Integer
        Dim tabList() As String = Me.FlashCfg.GetTabNames()
        ' Numbers only the tabs actually added. For example, with names "A", "" and "B", where A
        ' has no groups and B has some, B's caption becomes "1 B", because the empty name is
        ' skipped and A never reaches the collection.
        Dim showTab As Integer = 1
        For i = 0 To tabList.Length - 1
            If tabList(i) <> "" Then
                'Create the tab
                Dim cTab As New TabPage(showTab.ToString & " " & tabList(i))
                cTab.AutoScroll = True
                ' The constant MAX_CAL_READ_TRIES is used throughout this layout as the starting
                ' vertical offset and as the spacing added below tables. Changing it shifts the
                ' geometry of every tab.
                y = MAX_CAL_READ_TRIES
                'Get the matching parameters
                Dim tabParams As Collection = Me.FlashCfg.GetMatchingParametersforTab(Me.FlashCfg.GetTabIDFromName(tabList(i)))
                ' Get the unique groups
                Dim uGroups() As String = Me.FlashCfg.GetUniqueGroupsFromParamaters(tabParams, Me.FlashCfg.GetTabIDFromName(tabList(i)))
                ' When no groups are found, the page is created but never added. It is only
                ' hidden, and its number is not consumed.
                If Not (uGroups Is Nothing) Then

                    Me.CfgTabs.TabPages.Add(cTab)
                    showTab = showTab + 1
                    'for each group get the sorted params for the group and create the controls for them
                    For Each cGroup As String In uGroups
                        Dim txtTop As Integer = 15
                        Dim cGroupParams As Collection = Me.FlashCfg.GetSortedParamsForGroup(tabParams, cGroup)
                        Dim nGroup As New GroupBox
                        nGroup.Text = cGroup
                        nGroup.Font = New Font("Century Gothic", 9)
                        ' Each new group starts where the previous group's last control left y,
                        ' which is that group's bottom plus 5.
                        nGroup.Top = y
                        cTab.Controls.Add(nGroup)

                        For Each param In cGroupParams 'Each param is created by the type so the bets, tables and whatnot are a mess here.
                            Dim cName, cUnits, cValue As String
                            cName = ""
                            cUnits = ""
                            cValue = ""
                            Dim cTxtList() As String = Nothing
                            Dim cIsEnum As Boolean = False
                            Dim cIsToggle As Boolean = False
                            Dim cVarAddr As UInteger 'Live address
                            Dim cTblValues(-1, -1) As String
                            Dim cTLen As UInt16

                            ' Matches on the exact runtime type, so a subclass of any listed type
                            ' falls through every case. It then becomes a plain ConfigTxt with
                            ' empty name, units and value. Table cases build their own grid and
                            ' use Continue For to skip the ConfigTxt creation at the end of the
                            ' loop.
                            Select Case param.GetType()
                                Case GetType(ZenroZa.Variable)
                                    ' Static Variable
                                    cName = DirectCast(param, ZenroZa.Variable).Name
                                    cUnits = DirectCast(param, ZenroZa.Variable).Units
                                    cValue = DirectCast(param, ZenroZa.Variable).Value
                                    ' Variables and sources carry a live address. ConfigTxt rows
                                    ' with a nonzero address are refreshed by address and are not
                                    ' wired to HandleChange.
                                    cVarAddr = DirectCast(param, ZenroZa.Variable).VarAddr
                                Case GetType(Source) ' Input
                                    ' Static Variable
                                    cName = CType(param, ZenroZa.Source).Name
                                    cUnits = CType(param, ZenroZa.Source).Units
                                    cValue = CType(param, ZenroZa.Source).Value
                                    cVarAddr = CType(param, ZenroZa.Source).VarAddr
                                Case GetType(ZenroZa.Configureable16Bit)
                                    ' Could be a state variable
                                    cName = DirectCast(param, ZenroZa.Configureable16Bit).Name
                                    cUnits = DirectCast(param, ZenroZa.Configureable16Bit).Units
                                    cValue = DirectCast(param, ZenroZa.Configureable16Bit).Value
                                    ' Type codes from 80 through 110 are shown as a drop-down
                                    ' whose entries come from DisplayHelper.GetComboStrings for
                                    ' that code.
                                    If DirectCast(param, ZenroZa.Configureable16Bit).Type >= 80 AndAlso DirectCast(param, ZenroZa.Configureable16Bit).Type <= 110 Then ' IO/State, do an enum list box
                                        cIsEnum = True
                                        cTxtList = ZenroZa.DisplayHelper.GetComboStrings(DirectCast(param, ZenroZa.Configureable16Bit).Type)
                                        If DirectCast(param, ZenroZa.Configureable16Bit).Type = CONFIGURABLE_TYPE.VMM_TYPEOUTPUT Then
                                            ' ReDim Preserve sizes the list to MaxOutputs + 1
                                            ' entries, keeping existing strings. It cuts the list
                                            ' when it is longer and adds empty slots when it is
                                            ' shorter.
                                            ReDim Preserve cTxtList(Me.FlashCfg.MaxOutputs)
                                        End If
                                    End If
                                    ' This test runs independently of the enum range above. If a
                                    ' code falls in both ranges, the toggle list replaces the enum
                                    ' list and both flags end up set. The toggle display type
                                    ' wins, because it is assigned after the combo type below.
                                    If DirectCast(param, ZenroZa.Configureable16Bit).Type >= ConfigFormats.enumConfigType.eButton AndAlso DirectCast(param, ZenroZa.Configureable16Bit).Type <= 350 Then 'Function test toggle
                                        cIsToggle = True
                                        cTxtList = ZenroZa.DisplayHelper.GetComboStrings(DirectCast(param, ZenroZa.Configureable16Bit).Type)
                                    End If
                                    cVarAddr = 0
                                Case GetType(Configureable32Bit)
                                    ' Could be a timer value etc, formatted text
                                    cName = DirectCast(param, ZenroZa.Configureable32Bit).Name
                                    cUnits = DirectCast(param, ZenroZa.Configureable32Bit).Units
                                    cValue = DirectCast(param, ZenroZa.Configureable32Bit).Value
                                    cVarAddr = 0
                                Case GetType(GearTable)
                                    'Gear table
                                    cName = DirectCast(param, ZenroZa.GearTable).Name
                                    cTblValues = DirectCast(param, ZenroZa.GearTable).Values
                                    ' A gear table is always shown as two rows, TableLen columns
                                    ' wide, with integer formatting on both axes.
                                    cTLen = DirectCast(param, ZenroZa.GearTable).TableLen
                                    Dim cTxt As New ConfigText.InterpTable()
                                    nGroup.Controls.Add(cTxt)
                                    cTxt.Location = New System.Drawing.Point(5, txtTop)

                                    cTxt.CtlName = cName
                                    cTxt.xFormat = "F0"
                                    cTxt.FixedTopAxis = True
                                    cTxt.yFormat = "F0"
                                    cTxt.Values = cTblValues
                                    cTxt.xDimension = cTLen
                                    cTxt.XLabel = "Gear"
                                    cTxt.YLabel = DirectCast(param, ZenroZa.GearTable).LinkedUnit
                                    cTxt.yDimension = 2
                                    If (DirectCast(param, ZenroZa.GearTable).Flags And 1) Then
                                        'Needs to protect the first column
                                        cTxt.ProtectFirst2 = True
                                    End If
                                    If (DirectCast(param, ZenroZa.GearTable).Flags And 2) Then
                                        'Needs to protect the top row
                                        cTxt.ProtectTop = True
                                    End If
                                    ' Gear tables and interpolation tables wire all three
                                    ' handlers, including context help on mouse enter. Gear maps
                                    ' and 3D maps below wire only DataChanged, to
                                    ' HandleInterpMapChange.
                                    AddHandler cTxt.DataChanged, AddressOf Me.HandleInterpChange
                                    AddHandler cTxt.DPsChanged, AddressOf Me.HandleDPsChange
                                    AddHandler cTxt.MouseEnter, AddressOf Me.ContextHelp
                                    txtTop += cTxt.Height
                                    ' The group grows to the table's lower edge plus the
                                    ' MAX_CAL_READ_TRIES spacing. If the table is wider, the group
                                    ' widens to the table width plus a 20 pixel margin.
                                    nGroup.Height = txtTop + MAX_CAL_READ_TRIES
                                    If nGroup.Width < (cTxt.Width + 20) Then nGroup.Width = cTxt.Width + 20
                                    y = nGroup.Bottom + 5
                                    Continue For
                                Case GetType(GearMap)
                                    'Gear map
                                    cName = DirectCast(param, ZenroZa.GearMap).Name
                                    cTblValues = DirectCast(param, ZenroZa.GearMap).Values
                                    Dim cTxt As New ConfigText.InterpTable()
                                    nGroup.Controls.Add(cTxt)
                                    cTxt.Location = New System.Drawing.Point(5, txtTop)

                                    cTxt.CtlName = cName
                                    cTxt.xFormat = "F0"
                                    cTxt.FixedTopAxis = True
                                    cTxt.yFormat = "F0"
                                    cTxt.Values = cTblValues
                                    ' Masks off the top bit and adds one column. For example, an
                                    ' xTableLen of &H8004 gives 4 + 1 = 5 columns. The row count
                                    ' likewise is yTableLen + 1.
                                    cTxt.xDimension = (DirectCast(param, ZenroZa.GearMap).xTableLen And &H7FFF) + 1
                                    cTxt.XLabel = "Gear"
                                    cTxt.YLabel = DirectCast(param, ZenroZa.GearMap).yLinkedUnit
                                    cTxt.yDimension = DirectCast(param, ZenroZa.GearMap).yTableLen + 1
                                    ' For gear maps the protection bits are read from xType, while
                                    ' gear tables read them from Flags.
                                    If (DirectCast(param, ZenroZa.GearMap).xType And 1) Then
                                        'Needs to protect the first column
                                        cTxt.ProtectFirst2 = True
                                    End If
                                    If (DirectCast(param, ZenroZa.GearMap).xType And 2) Then
                                        'Needs to protect the top row
                                        cTxt.ProtectTop = True
                                    End If
                                    txtTop += cTxt.Height
                                    nGroup.Height = txtTop + MAX_CAL_READ_TRIES
                                    AddHandler cTxt.DataChanged, AddressOf Me.HandleInterpMapChange
                                    If nGroup.Width < (cTxt.Width + 20) Then nGroup.Width = cTxt.Width + 20
                                    y = nGroup.Bottom + 5
                                    Continue For
                                Case GetType(ZenroZa.InterpolationTable)
                                    cName = DirectCast(param, ZenroZa.InterpolationTable).Name
                                    cTblValues = DirectCast(param, ZenroZa.InterpolationTable).Values
                                    cTLen = DirectCast(param, ZenroZa.InterpolationTable).TableLen
                                    'Interpolation table
                                    Dim cTxt As New ConfigText.InterpTable()
                                    nGroup.Controls.Add(cTxt)
                                    cTxt.Left = 5
                                    cTxt.Top = txtTop
                                    cTxt.CtlName = cName
                                    ' The divider sets the decimal places. A divider of 1, 10, 100
                                    ' or 1000 gives "F0" through "F3", so a divider of 100 shows a
                                    ' stored 1234 as 12.34 in scale. Any other divider leaves the
                                    ' format as the control sets it by default.
                                    Select Case DirectCast(param, ZenroZa.InterpolationTable).DividerX
                                        Case 1
                                            cTxt.xFormat = "F0"
                                        Case 10
                                            cTxt.xFormat = "F1"
                                        Case 100
                                            cTxt.xFormat = "F2"
                                        Case 1000
                                            cTxt.xFormat = "F3"
                                    End Select
                                    Select Case DirectCast(param, ZenroZa.InterpolationTable).DividerY
                                        Case 1
                                            cTxt.yFormat = "F0"
                                        Case 10
                                            cTxt.yFormat = "F1"
                                        Case 100
                                            cTxt.yFormat = "F2"
                                        Case 1000
                                            cTxt.yFormat = "F3"
                                    End Select
                                    ' The interpolation menu is only ever switched on here. A
                                    ' table without the flag keeps the control's default.
                                    If DirectCast(param, ZenroZa.InterpolationTable).AllowInterpMenu Then
                                        cTxt.AllowMenu = True
                                    End If
                                    cTxt.Values = cTblValues
                                    cTxt.xDimension = cTLen
                                    cTxt.yDimension = 2
                                    cTxt.XLabel = DirectCast(param, ZenroZa.InterpolationTable).UnitX
                                    cTxt.YLabel = DirectCast(param, ZenroZa.InterpolationTable).UnitY
                                    AddHandler cTxt.DataChanged, AddressOf Me.HandleInterpChange
                                    AddHandler cTxt.DPsChanged, AddressOf Me.HandleDPsChange
                                    AddHandler cTxt.MouseEnter, AddressOf Me.ContextHelp
                                    txtTop = cTxt.Bottom + 2
                                    ' Unlike the other table cases, the group height here follows
                                    ' the table's Bottom plus 5 rather than txtTop plus the
                                    ' MAX_CAL_READ_TRIES spacing.
                                    nGroup.Height = cTxt.Bottom + 5
                                    If nGroup.Width < (cTxt.Width + 20) Then nGroup.Width = cTxt.Width + 20
                                    txtTop = cTxt.Bottom + 2
                                    y = nGroup.Bottom + 5
                                    Continue For
                                Case GetType(_3DMap)
                                    'Three Axis Map
                                    cName = DirectCast(param, ZenroZa._3DMap).Name
                                    cTblValues = DirectCast(param, ZenroZa._3DMap).Values
                                    Dim cTxt As New ConfigText.InterpTable()
                                    nGroup.Controls.Add(cTxt)
                                    cTxt.Location = New System.Drawing.Point(5, txtTop)

                                    cTxt.CtlName = cName
                                    cTxt.xFormat = "F0"
                                    cTxt.FixedTopAxis = False
                                    cTxt.yFormat = "F0"
                                    cTxt.Values = cTblValues
                                    ' Unlike gear maps, no column is added after masking. For
                                    ' example, &H8004 gives 4 columns here, and the row count is
                                    ' masked the same way.
                                    cTxt.xDimension = DirectCast(param, ZenroZa._3DMap).xTableLen And &H7FFF 'Remove top bit to avoid problem with cast
                                    cTxt.XLabel = DirectCast(param, ZenroZa._3DMap).xLinkedUnit
                                    cTxt.YLabel = DirectCast(param, ZenroZa._3DMap).yLinkedUnit
                                    cTxt.yDimension = DirectCast(param, ZenroZa._3DMap).yTableLen And &H7FFF ' Remove top bit
                                    ' A per-axis format is picked from the element type only when
                                    ' the axis has no input link, meaning its link is 0. A linked
                                    ' axis keeps the "F0" assigned above.
                                    If DirectCast(param, ZenroZa._3DMap).xInputLink = 0 Then
                                        Select Case DirectCast(param, ZenroZa._3DMap).xType
                                            Case CONFIGURABLE_TYPE.UINT8
                                                cTxt.xFormat = "F0"
                                            Case CONFIGURABLE_TYPE.UINT8TENTHS
                                                cTxt.xFormat = "F1"
                                            Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                                                cTxt.xFormat = "F2"
                                            Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                                                cTxt.xFormat = "F3"
                                            Case Else
                                                cTxt.xFormat = "F0"
                                        End Select
                                    End If
                                    If DirectCast(param, ZenroZa._3DMap).yInputLink = 0 Then
                                        Select Case DirectCast(param, ZenroZa._3DMap).yType
                                            Case CONFIGURABLE_TYPE.UINT8
                                                cTxt.yFormat = "F0"
                                            Case CONFIGURABLE_TYPE.UINT8TENTHS
                                                cTxt.yFormat = "F1"
                                            Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                                                cTxt.yFormat = "F2"
                                            Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                                                cTxt.yFormat = "F3"
                                            Case Else
                                                cTxt.yFormat = "F0"
                                        End Select
                                    End If
                                    If DirectCast(param, ZenroZa._3DMap).zInputLink = 0 Then
                                        Select Case DirectCast(param, ZenroZa._3DMap).zType
                                            Case CONFIGURABLE_TYPE.UINT8
                                                cTxt.zFormat = "F0"
                                            Case CONFIGURABLE_TYPE.UINT8TENTHS
                                                cTxt.zFormat = "F1"
                                            Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                                                cTxt.zFormat = "F2"
                                            Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                                                cTxt.zFormat = "F3"
                                            Case Else
                                                cTxt.zFormat = "F0"
                                        End Select
                                    End If
                                    txtTop += cTxt.Height
                                    nGroup.Height = txtTop + MAX_CAL_READ_TRIES
                                    AddHandler cTxt.DataChanged, AddressOf Me.HandleInterpMapChange
                                    If nGroup.Width < (cTxt.Width + 20) Then nGroup.Width = cTxt.Width + 20
                                    y = nGroup.Bottom + 5
                                    Continue For
                                Case GetType(StringTable)
                                    ' Just a text box with a string in it
                                    cName = DirectCast(param, ZenroZa.StringTable).Name
                                    ' A string table becomes a ConfigTxt holding its text with no
                                    ' units. Its address is 0, so edits go to HandleChange.
                                    cValue = DirectCast(param, ZenroZa.StringTable).StringText
                                    cVarAddr = 0
                                Case GetType(FunctionTest)
                                    'Like a configurable 16 bit, except with a set of options as per function test mask
                                    cName = DirectCast(param, ZenroZa.FunctionTest).Name
                                    cIsToggle = True
                                    ' Function tests always use the button option list and start
                                    ' displayed as "Off" rather than reading a stored value.
                                    cTxtList = ZenroZa.DisplayHelper.GetComboStrings(ConfigFormats.enumConfigType.eButton)
                                    cValue = "Off"
                                    cVarAddr = 0
                            End Select

                            ' Scalar rows are placed at a fixed 23 pixel height. The group is
                            ' resized to the row's bottom plus 5 and widened when the row plus a
                            ' 20 pixel margin is wider.
                            Dim cfgTxt As New ConfigText.ConfigTxt()
                            nGroup.Controls.Add(cfgTxt)
                            cfgTxt.Left = 5
                            cfgTxt.Top = txtTop
                            'add in the enums if required
                            cfgTxt.ParamTxtList = cTxtList
                            If cIsEnum Then cfgTxt.DisplayType = ConfigText.ConfigTxt.DisplayType_t.DisplayCmb
                            ' add in the toggles if required
                            If cIsToggle Then
                                cfgTxt.ToggleText = cTxtList
                                cfgTxt.DisplayType = ConfigText.ConfigTxt.DisplayType_t.DisplayToggle
                            End If

                            cfgTxt.ParamName = cName
                            cfgTxt.ParamOpt = cUnits
                            ' Only rows without a live address forward edits to HandleChange. Rows
                            ' bound to an address are display-only as far as this wiring goes.
                            If cVarAddr = 0 Then AddHandler cfgTxt.DataChanged, AddressOf Me.HandleChange ' Address check for a gear table
                            AddHandler cfgTxt.MouseEnter, AddressOf Me.ContextHelp
                            cfgTxt.ParamAddress = cVarAddr
                            cfgTxt.Height = 23
                            txtTop += cfgTxt.Height
                            nGroup.Height = cfgTxt.Bottom + 5
                            If nGroup.Width < (cfgTxt.Width + 20) Then nGroup.Width = cfgTxt.Width + 20
                            ' The value is assigned last, after the list, display type, name and
                            ' address are in place.
                            cfgTxt.ParamValue = cValue
                            y = nGroup.Bottom + 5


                        Next



                    Next
                    ' set the width of the groups
                    ' get the largest group
                    Dim bWidth As Integer = 0
                    ' Two passes follow: the first finds the widest group on the page, and the
                    ' second gives every group that width so the stacked boxes line up.
                    For Each gpx As Control In cTab.Controls
                        If TypeOf gpx Is GroupBox Then
                            If gpx.Width > bWidth Then bWidth = gpx.Width
                        End If
                    Next
                    ' widen all groups
                    For Each gpx As Control In cTab.Controls
                        If TypeOf gpx Is GroupBox Then
                            gpx.Width = bWidth
                        End If
                    Next

                    'Now lets check if the bottom of any groups goes below the panel edge, and if so move each group after to the next column
                    y = MAX_CAL_READ_TRIES
                    Dim bFirst As Boolean = True
                    For Each gp As Control In cTab.Controls
                        If TypeOf gp Is GroupBox Then
                            If gp.Bottom > (Me.MasterSplit.Height - 25) Then
                                If Not (bFirst) Then
                                    gp.Location = New Point(gp.Width + MAX_CAL_READ_TRIES, y)
                                    y = gp.Bottom + 5
                                End If
                            End If
                            bFirst = False
                        End If
                    Next
                    cTab.AutoScroll = True
                Else
                    cTab.Visible = False
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Lays out the existing group boxes again, for example after a size change. Each page's scroll
    ''' position is reset to the origin first, so DisplayRectangle offsets match unscrolled
    ''' coordinates. Groups are then restacked from the top, equalized in width and column-wrapped
    ''' with the same rules LoadTabs uses. It creates no controls and wires no handlers.
    ''' </summary>
    Private Sub RepositionTabControls() ' Same as load tabs except you dont add in the event handlers cecause they exist already and you would acculumate a larger list of the same handler per cell changing.
        Dim y As Integer
        For Each tab As TabPage In Me.CfgTabs.TabPages
            tab.AutoScrollPosition = New Point(0, 0)
            y = MAX_CAL_READ_TRIES
            ' Move all the group boxes
            For Each ctl As Control In tab.Controls
                If TypeOf ctl Is GroupBox Then
                    ctl.Left = tab.DisplayRectangle.X
                    ' Restacks in control-collection order. Each group is placed 5 pixels below
                    ' the previous one, starting at the MAX_CAL_READ_TRIES offset.
                    ctl.Top = tab.DisplayRectangle.Y + y
                    y = ctl.Bottom + 5
                End If
            Next
            ' Set the width of the groups
            ' Get the largestgroup
            Dim bWidth As Integer = 0
            For Each gpx As Control In tab.Controls
                If TypeOf gpx Is GroupBox Then
                    If gpx.Width > bWidth Then bWidth = gpx.Width
                End If
            Next
            ' Widen all groups
            For Each gpx As Control In tab.Controls
                If TypeOf gpx Is GroupBox Then
                    gpx.Width = bWidth
                End If
            Next
            ' Now lets check if the bottom of any groups goes below the panel edge, and if so move each group after to the next column
            y = MAX_CAL_READ_TRIES
            Dim bFirst As Boolean = True
            For Each gp As Control In tab.Controls
                If TypeOf gp Is GroupBox Then
                    If gp.Bottom > (Me.MasterSplit.Height - 25) Then
                        If Not (bFirst) Then
                            ' Same column-wrap rule as in LoadTabs, but offset by the page's
                            ' DisplayRectangle origin.
                            gp.Location = New Point(tab.DisplayRectangle.X + gp.Width + MAX_CAL_READ_TRIES, tab.DisplayRectangle.Y + y)
                            y = gp.Bottom + 5
                        End If
                    End If
                    bFirst = False
                End If
            Next
        Next
    End Sub

#End Region

#Region "Toolbar Methods"


    ''' <summary>
    ''' Mouse-enter handler for generated editors. It searches the dock panel for an open HelpCntx
    ''' window; when none is open, it does nothing. The help text is looked up by ParamName for
    ''' ConfigTxt senders and by CtlName for InterpTable senders. Other senders are ignored.
    ''' </summary>
    Private Sub ContextHelp(sender As Object, e As System.EventArgs)
        Dim cntx As DockContent = Nothing
        Dim helpFound As Boolean = False
        ' The loop variable is the outer cntx, so after Exit For it still refers to the help
        ' window that was found, and the code below uses it.
        For Each cntx In Me.DockPanel.Contents
            If TypeOf cntx Is HelpCntx Then
                helpFound = True
                Exit For
            End If
        Next
        If helpFound Then
            If TypeOf sender Is ConfigTxt Then
                Dim ctx As String = ""
                FlashCfg.HelpContext.GetHelpContext(DirectCast(sender, ConfigTxt).ParamName, ctx)
                DirectCast(cntx, HelpCntx).SetHelpText(ctx)
            ElseIf TypeOf sender Is InterpTable Then
                Dim ctx As String = ""
                FlashCfg.HelpContext.GetHelpContext(DirectCast(sender, InterpTable).CtlName, ctx)
                DirectCast(cntx, HelpCntx).SetHelpText(ctx)
            End If
        End If
    End Sub

#End Region
End Class
