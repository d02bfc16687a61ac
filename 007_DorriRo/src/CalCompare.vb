' Compares two FlashConfig calibrations side by side, lets the user edit either one, and builds a
' merged calibration from the result. LoadDiffTrees asks calibration 1 for its differences from
' calibration 2 and lists them in DiffTree under category folders. Selecting a leaf makes
' DiffTreeAfterSelect fill the two split panels, one editor per calibration, through
' GetPopulatedControl or GetNonCalPopulatedControl. Each editor's change event goes to a handler
' for its own side, which writes into that FlashConfig, sets its dirty flag and changes the node's
' check mark. Those check marks drive MergeCal, where checked items come from calibration 2 and
' the list is applied onto calibration 1.
Imports System.Reflection
Imports ConfigText
Imports ExListBox.EXControls
Imports ZenroZa
Imports ZalviRio

Public Partial Class CalCompare
    ''' <summary>
    ''' Merge output, usually cal 1 with changes, or new cal with changes
    ''' </summary>
    Public Property OutputCal As FlashConfig
        Get
            Return m_OutputCal
        End Get
        Set(value As FlashConfig)
            m_OutputCal = value
        End Set
    End Property
    Private m_OutputCal As FlashConfig

    ''' <summary>
    ''' Left-hand calibration. Editor builders decide which handlers to attach by comparing the
    ''' FlashConfig reference they were given with this field, and both merge commands write their
    ''' result into this same object.
    ''' </summary>
    Private m_Cal1 As FlashConfig
    ''' <summary>
    ''' Right-hand calibration, either the reference passed to the constructor or one loaded from
    ''' file. During a merge, items whose tree nodes are checked are copied from it.
    ''' </summary>
    Private m_Cal2 As FlashConfig
    ''' <summary>
    ''' Only affects labels: when True, calibration 1's name is shown with a live suffix in the
    ''' status strip and in the panel header.
    ''' </summary>
    Private m_IsLive As Boolean
    ''' <summary>
    ''' Set by the constructor that receives calibrations. CalCompareShown reads it to decide
    ''' whether it must ask the user for two files instead.
    ''' </summary>
    Private m_CalsLoaded As Boolean
    ''' <summary>
    ''' Dirty flags are set by each side's edit handlers and nothing in the form clears them, not
    ''' even a save. They enable that side's save commands and add an asterisk to the panel header.
    ''' </summary>
    Private m_Cal1Dirty As Boolean
    Private m_Cal2Dirty As Boolean
    ''' <summary>
    ''' Taken from the full difference list before it is split into folders, so it equals the number
    ''' of tree children only when every difference has one of the types the folders collect.
    ''' </summary>
    Private m_ChangesFound As Integer

    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hdl As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, _
                                                                ByVal lp As IntPtr) As IntPtr

    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()
    End Sub


    ''' <summary>
    ''' Builds a new FlashConfig for calibration 1 from a DeepClone of the caller's bytes, so the
    ''' form edits its own object and not the Cal1 instance passed in. Cal2 is stored as the given
    ''' reference, so edits made on the right-hand side change the caller's object. An exception
    ''' anywhere is logged and the form still opens with whatever was set before the failure.
    ''' </summary>
    Public Sub New(ByRef Cal1 As FlashConfig, ByRef Cal2 As FlashConfig, ByVal IsLive As Boolean)
        Me.New()
        Try
            Dim CalArrBuf(Cal1.FlashCfgBytes.Length - 1) As Byte
            CalArrBuf = DirectCast(Cloning.DeepClone(Cal1.FlashCfgBytes), Byte())

            m_Cal1 = New FlashConfig(CalArrBuf, False, Me)
            m_Cal2 = Cal2

            m_IsLive = IsLive
            ' Set before the tree is built, so if LoadDiffTrees throws, CalCompareShown still
            ' treats the calibrations as loaded and does not open the file dialog.
            m_CalsLoaded = True

            LoadDiffTrees(m_Cal1, m_Cal2)
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds DiffTree from Cal1.GetListCalDifferences(Cal2). Each difference becomes a child
    ''' whose Text and Name are the difference's name; later code finds items by that Name, and the
    ''' CAN and logger code parses a one-based index from its last two characters. Folders are added
    ''' in a fixed order: Inputs, CAN Rx, CAN Tx, Calibration, Logger Channels.
    ''' </summary>
    Private Sub LoadDiffTrees(ByVal Cal1 As FlashConfig, ByVal Cal2 As FlashConfig)

        Dim DiffList As List(Of FlashConfig.CalDifference) = Cal1.GetListCalDifferences(Cal2)
        m_ChangesFound = DiffList.Count

        ' Cleared first so the tree holds only the differences of this pair of calibrations.
        DiffTree.Nodes.Clear()

        Dim FolderNode As TreeNode = DiffTree.Nodes.Add("Inputs")
        ' FindAll keeps the order of the source list, so children appear in the order
        ' GetListCalDifferences returned them.
        Dim DiffInputList As List(Of FlashConfig.CalDifference) = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.Inputs)

        For Each Inputs As FlashConfig.CalDifference In DiffInputList
            FolderNode.Nodes.Add(Inputs.Name).Name = Inputs.Name
        Next

        FolderNode = DiffTree.Nodes.Add("CAN Rx")
        Dim DiffCANRxList As List(Of FlashConfig.CalDifference) = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.CANReceive)
        For Each CANRxList As FlashConfig.CalDifference In DiffCANRxList
            FolderNode.Nodes.Add(CANRxList.Name).Name = CANRxList.Name
        Next

        FolderNode = DiffTree.Nodes.Add("CAN Tx")
        Dim DiffCANTxList As List(Of FlashConfig.CalDifference) = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.CANTransmit)
        For Each CANTxList As FlashConfig.CalDifference In DiffCANTxList
            FolderNode.Nodes.Add(CANTxList.Name).Name = CANTxList.Name
        Next

        ' This one folder collects scalar, 1D table, gear table, gear map and 3D map
        ' differences. MergeCal searches all the typed collections of Cal2 by name for each
        ' checked child.
        FolderNode = DiffTree.Nodes.Add("Calibration")

        ' The 8, 16 and 32-bit scalars share one filter, so within the Calibration folder they
        ' come before tables, gear tables, gear maps and 3D maps.
        Dim DiffCal As List(Of FlashConfig.CalDifference) = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_Conf8Bit OrElse Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_Conf16Bit OrElse Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_Conf32Bit)
        For Each Confs As FlashConfig.CalDifference In DiffCal
            FolderNode.Nodes.Add(Confs.Name).Name = Confs.Name
        Next

        DiffCal = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_Interp)
        For Each InterpTbls As FlashConfig.CalDifference In DiffCal
            FolderNode.Nodes.Add(InterpTbls.Name).Name = InterpTbls.Name
        Next

        DiffCal = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_GearTable)
        For Each GearTs As FlashConfig.CalDifference In DiffCal
            FolderNode.Nodes.Add(GearTs.Name).Name = GearTs.Name
        Next

        DiffCal = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_GearMap)
        For Each GearMs As FlashConfig.CalDifference In DiffCal
            FolderNode.Nodes.Add(GearMs.Name).Name = GearMs.Name
        Next

        DiffCal = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.Calibration_3DMap)
        For Each Interp3Ds As FlashConfig.CalDifference In DiffCal
            FolderNode.Nodes.Add(Interp3Ds.Name).Name = Interp3Ds.Name
        Next

        FolderNode = DiffTree.Nodes.Add("Logger Channels")
        Dim DiffLogger As List(Of FlashConfig.CalDifference) = DiffList.FindAll(Function(Diff) Diff.Type = FlashConfig.enumCalDifferenceType.LoggerChannels)
        For Each Logs As FlashConfig.CalDifference In DiffLogger
            FolderNode.Nodes.Add(Logs.Name).Name = Logs.Name
        Next

        ' Empty folders are removed. The loop runs backward because RemoveAt shifts later entries
        ' down: going forward, removing index 1 would move the next folder into index 1 and the
        ' loop would then skip it.
        For LoopCnt As Integer = DiffTree.Nodes.Count - 1 To 0 Step -1
            If DiffTree.Nodes.Item(LoopCnt).Nodes.Count = 0 Then
                DiffTree.Nodes.RemoveAt(LoopCnt)
            End If
        Next

        ' Everything starts checked, so NodeCount is zero and no merge is flagged; applying
        ' without unchecking anything returns calibration 2 unchanged.
        NodeChecker(DiffTree.Nodes)

        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' Refreshes the status strip from the form's state: the change count, each calibration's name
    ''' with an edit or OK image, that side's save commands enabled only while it is dirty, and the
    ''' merge commands enabled only while NodeCount finds at least one unchecked node.
    ''' </summary>
    Private Sub UpdateButtonsLabels()
        ChangeFoundLbl.Text = ("Changes found " + m_ChangesFound.ToString())
        Cal1Lbl.Text = (m_Cal1.ConfigName + CType(IIf(m_IsLive, " (live)", ""), String))
        If m_Cal1Dirty Then
            Cal1Lbl.Image = Global.DorriRo.My.Resources.Edit
            Cal1Lbl.ToolTipText = "Edited"
            Save1Cmd.Enabled = True
            saveCalibration1ToolStripMenuItem.Enabled = True
        Else
            Cal1Lbl.Image = Global.DorriRo.My.Resources.OK
            Save1Cmd.Enabled = False
            saveCalibration1ToolStripMenuItem.Enabled = False
        End If

        Cal2Lbl.Text = m_Cal2.ConfigName
        If m_Cal2Dirty Then
            Cal2Lbl.Image = Global.DorriRo.My.Resources.Edit
            Cal2Lbl.ToolTipText = "Edited"
            Save2Cmd.Enabled = True
            saveCalibration2ToolStripMenuItem.Enabled = True
        Else
            Cal2Lbl.Image = Global.DorriRo.My.Resources.OK
            Save2Cmd.Enabled = False
            saveCalibration2ToolStripMenuItem.Enabled = False
        End If

        MergeLbl.Text = ""
        ' NodeCount counts unchecked nodes, so any cleared check mark means some item will be kept
        ' from calibration 1 and a merge is needed.
        If NodeCount() <> 0 Then
            MergeLbl.Text = "Merge required"
            MergeLbl.Image = Global.DorriRo.My.Resources.Merge
            SaveMerge.Enabled = True
            saveMergeAsToolStripMenuItem.Enabled = True
        Else
            MergeLbl.Image = Nothing
            MergeLbl.Text = ""
            SaveMerge.Enabled = False
            saveMergeAsToolStripMenuItem.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Checks every node in the collection and, through recursion, every node beneath it at any
    ''' depth. Called after the tree is built and by Select all.
    ''' </summary>
    Private Sub NodeChecker(ByVal Nodes As TreeNodeCollection)
        For Each MyNode As TreeNode In Nodes
            MyNode.Checked = True
            If MyNode.Nodes.Count <> 0 Then
                NodeChecker(MyNode.Nodes)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Clears the check mark of every node at every depth; used by Deselect all and by Deselect
    ''' others before it re-checks the selected node.
    ''' </summary>
    Private Sub NodeDeChecker(ByVal Nodes As TreeNodeCollection)
        For Each MyNode As TreeNode In Nodes
            MyNode.Checked = False
            If MyNode.Nodes.Count <> 0 Then
                NodeDeChecker(MyNode.Nodes)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Builds the editor for one calibration parameter and returns it through Ctrl. Param must not
    ''' be Nothing, since its runtime type is read first, and dispatch compares exact types, so a
    ''' subclass of a listed type matches no branch. Tables and maps return an InterpTable early;
    ''' scalars and anything unmatched fall through to a ConfigTxt. The Cal argument only picks the
    ''' handler set: the object that is m_Cal1 gets the first set, any other object the second.
    ''' </summary>
    Private Sub GetPopulatedControl(ByVal Param As Object, ByRef Cal As FlashConfig, ByRef Ctrl As Control)
        Dim Is16bitToggle As Boolean
        Dim Is16bitList As Boolean

        Dim sName As String = ""
        Dim sUnit As String = ""
        Dim sValue As String = ""
        Dim strArr As String() = (Nothing)
        Dim strMap As String(,) = New String(-1, -1) {}
        Dim TableLen As UShort
        Dim paramType As Type = Param.GetType()

        If paramType Is GetType(Configureable8Bit) Then
            sName = (DirectCast(Param, Configureable8Bit)).Name
            sUnit = (DirectCast(Param, Configureable8Bit)).Units
            sValue = DirectCast(Param, Configureable8Bit).Value
        ElseIf paramType Is GetType(Configureable16Bit) Then
            sName = (DirectCast(Param, Configureable16Bit)).Name
            sUnit = (DirectCast(Param, Configureable16Bit)).Units
            sValue = DirectCast(Param, Configureable16Bit).Value
            ' Type codes 80 to 110 inclusive are shown as a drop-down list whose entries come from
            ' DisplayHelper.
            If (DirectCast(Param, Configureable16Bit)).Type >= 80 AndAlso (DirectCast(Param, Configureable16Bit)).Type <= 110 Then
                Is16bitList = True
                strArr = DisplayHelper.GetComboStrings(DirectCast(Param, Configureable16Bit).Type)
                If (DirectCast(Param, Configureable16Bit)).Type = CONFIGURABLE_TYPE.VMM_TYPEOUTPUT Then
                    ' ReDim Preserve with upper bound MaxOutputs gives MaxOutputs + 1 entries,
                    ' trimming the list or padding it with Nothing: with MaxOutputs 7 the list has
                    ' 8 entries, indices 0 to 7.
                    ReDim Preserve strArr(Cal.MaxOutputs)
                End If
            End If
            ' Types from eButton up to 350 are shown as a toggle. If a type falls in both ranges,
            ' both flags are set, strArr comes from this second call, and the toggle display set
            ' further down wins over the combo style.
            If (DirectCast(Param, Configureable16Bit)).Type >= ConfigFormats.enumConfigType.eButton AndAlso (DirectCast(Param, Configureable16Bit)).Type <= 350 Then
                Is16bitToggle = True
                strArr = DisplayHelper.GetComboStrings(DirectCast(Param, Configureable16Bit).Type)
            End If
        ElseIf paramType Is GetType(Configureable32Bit) Then
            sName = (DirectCast(Param, Configureable32Bit)).Name
            sUnit = (DirectCast(Param, Configureable32Bit)).Units
            sValue = DirectCast(Param, Configureable32Bit).Value
        ElseIf paramType Is GetType(InterpolationTable) Then
            sName = DirectCast(Param, InterpolationTable).Name
            strMap = (DirectCast(Param, InterpolationTable)).Values
            TableLen = (DirectCast(Param, InterpolationTable)).TableLen
            Dim ctlInterp As InterpTable = New InterpTable()
            ctlInterp.CtlName = sName

            ' The divider becomes the number of decimals shown: 1 gives F0, 10 gives F1, 100 gives
            ' F2 and 1000 gives F3. Any other divider leaves xFormat at the InterpTable's own
            ' starting value.
            Select Case (DirectCast(Param, InterpolationTable)).DividerX
                Case 1
                    ctlInterp.xFormat = "F0"
                Case 10
                    ctlInterp.xFormat = "F1"
                Case 100
                    ctlInterp.xFormat = "F2"
                Case 1000
                    ctlInterp.xFormat = "F3"
            End Select


            Select Case (DirectCast(Param, InterpolationTable)).DividerY
                Case 1
                    ctlInterp.yFormat = "F0"
                Case 10
                    ctlInterp.yFormat = "F1"
                Case 100
                    ctlInterp.yFormat = "F2"
                Case 1000
                    ctlInterp.yFormat = "F3"
            End Select

            If (DirectCast(Param, InterpolationTable)).AllowInterpMenu Then
                ctlInterp.AllowMenu = True
            End If

            ctlInterp.Values = strMap
            ctlInterp.xDimension = CInt(TableLen)
            ' A one-dimensional table is shown with TableLen as xDimension and a fixed yDimension
            ' of 2.
            ctlInterp.yDimension = 2
            ctlInterp.XLabel = (DirectCast(Param, InterpolationTable)).UnitX
            ctlInterp.YLabel = (DirectCast(Param, InterpolationTable)).UnitY
            ' Is compares references, so an object equal in content to m_Cal1 but not the same
            ' instance still gets the second handler set.
            If Cal Is m_Cal1 Then
                AddHandler ctlInterp.DataChanged, AddressOf HandleInterpChange1
                AddHandler ctlInterp.DPsChanged, AddressOf HandleDPsChange1
            Else
                AddHandler ctlInterp.DataChanged, AddressOf HandleInterpChange2
                AddHandler ctlInterp.DPsChanged, AddressOf HandleDPsChange2
            End If

            ctlInterp.Dock = DockStyle.Fill
            Ctrl = ctlInterp
            Exit Sub
        ElseIf paramType Is GetType(GearTable) Then
            sName = DirectCast(Param, GearTable).Name
            strMap = (DirectCast(Param, GearTable)).Values
            TableLen = (DirectCast(Param, GearTable)).TableLen
            Dim ctlGearTbl As InterpTable = New InterpTable()
            ctlGearTbl.CtlName = sName
            ctlGearTbl.xFormat = "F0"
            ctlGearTbl.FixedTopAxis = True
            ctlGearTbl.yFormat = "F0"
            ctlGearTbl.Values = strMap
            ctlGearTbl.xDimension = CInt(TableLen)
            ctlGearTbl.XLabel = "Gear"
            ctlGearTbl.YLabel = (DirectCast(Param, GearTable)).LinkedUnit
            ctlGearTbl.yDimension = 2
            ' Bit 0 of Flags (value 1) sets ProtectFirst2 and bit 1 (value 2) sets ProtectTop;
            ' Flags 3 sets both, Flags 0 neither.
            If (((DirectCast(Param, GearTable)).Flags And 1) <> 0) Then
                ctlGearTbl.ProtectFirst2 = True
            End If
            If (((DirectCast(Param, GearTable)).Flags And 2) <> 0) Then
                ctlGearTbl.ProtectTop = True
            End If

            If Cal Is m_Cal1 Then
                AddHandler ctlGearTbl.DataChanged, AddressOf HandleInterpChange1
                AddHandler ctlGearTbl.DPsChanged, AddressOf HandleDPsChange1
            Else
                AddHandler ctlGearTbl.DataChanged, AddressOf HandleInterpChange2
                AddHandler ctlGearTbl.DPsChanged, AddressOf HandleDPsChange2
            End If

            ctlGearTbl.Dock = DockStyle.Fill
            Ctrl = ctlGearTbl
            Exit Sub
        ElseIf paramType Is GetType(GearMap) Then
            sName = DirectCast(Param, GearMap).Name
            strMap = DirectCast(Param, GearMap).Values
            Dim ctlGearMap As InterpTable = New InterpTable()
            ctlGearMap.CtlName = sName
            ctlGearMap.xFormat = "F0"
            ctlGearMap.FixedTopAxis = True
            ctlGearMap.yFormat = "F0"
            ctlGearMap.Values = strMap
            ' The mask clears the top bit of the 16-bit length before one is added: xTableLen
            ' 32774 gives 6, so xDimension is 7. yDimension also gets one added, but its length is
            ' not masked.
            ctlGearMap.xDimension = (DirectCast(Param, GearMap).xTableLen And 32767US) + 1
            ctlGearMap.XLabel = "Gear"
            ctlGearMap.YLabel = (DirectCast(Param, GearMap)).yLinkedUnit
            ctlGearMap.yDimension = (DirectCast(Param, GearMap)).yTableLen + 1
            ' For gear maps the same two protections come from the low bits of xType rather than
            ' from a Flags field.
            If (((DirectCast(Param, GearMap)).xType And 1) <> 0) Then
                ctlGearMap.ProtectFirst2 = True
            End If
            If (((DirectCast(Param, GearMap)).xType And 2) <> 0) Then
                ctlGearMap.ProtectTop = True
            End If
            If Cal Is m_Cal1 Then
                AddHandler ctlGearMap.DataChanged, AddressOf HandleInterpMapChange1
            Else
                AddHandler ctlGearMap.DataChanged, AddressOf HandleInterpMapChange2
            End If

            ctlGearMap.Dock = DockStyle.Fill
            Ctrl = ctlGearMap
            Exit Sub
        ElseIf paramType Is GetType(_3DMap) Then
            sName = DirectCast(Param, _3DMap).Name
            strMap = DirectCast(Param, _3DMap).Values
            Dim ctlMap3d As InterpTable = New InterpTable()
            ctlMap3d.CtlName = sName
            ctlMap3d.xFormat = "F0"
            ctlMap3d.FixedTopAxis = False
            ctlMap3d.yFormat = "F0"
            ctlMap3d.Values = strMap
            ' 3D map lengths are masked the same way but, unlike gear maps, nothing is added:
            ' xTableLen 32774 gives an xDimension of 6.
            ctlMap3d.xDimension = DirectCast(Param, _3DMap).xTableLen And 32767US
            ctlMap3d.XLabel = DirectCast(Param, _3DMap).xLinkedUnit
            ctlMap3d.YLabel = (DirectCast(Param, _3DMap)).yLinkedUnit
            ctlMap3d.yDimension = DirectCast(Param, _3DMap).yTableLen And 32767US

            ' The x format follows xType only when xInputLink is zero; a linked axis keeps the F0
            ' set above, and an xType outside the four listed codes also gets F0.
            If (DirectCast(Param, _3DMap)).xInputLink = 0 Then
                Select Case (DirectCast(Param, _3DMap)).xType
                    Case CONFIGURABLE_TYPE.UINT8
                        ctlMap3d.xFormat = "F0"
                    Case CONFIGURABLE_TYPE.UINT8TENTHS
                        ctlMap3d.xFormat = "F1"
                    Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                        ctlMap3d.xFormat = "F2"
                    Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                        ctlMap3d.xFormat = "F3"
                    Case Else
                        ctlMap3d.xFormat = "F0"
                End Select
            End If

            If (DirectCast(Param, _3DMap)).yInputLink = 0 Then
                Select Case (DirectCast(Param, _3DMap)).yType
                    Case CONFIGURABLE_TYPE.UINT8
                        ctlMap3d.yFormat = "F0"
                    Case CONFIGURABLE_TYPE.UINT8TENTHS
                        ctlMap3d.yFormat = "F1"
                    Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                        ctlMap3d.yFormat = "F2"
                    Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                        ctlMap3d.yFormat = "F3"
                    Case Else
                        ctlMap3d.yFormat = "F0"
                End Select
            End If

            If (DirectCast(Param, _3DMap)).zInputLink = 0 Then
                Select Case (DirectCast(Param, _3DMap)).zType
                    Case CONFIGURABLE_TYPE.UINT8
                        ctlMap3d.zFormat = "F0"
                    Case CONFIGURABLE_TYPE.UINT8TENTHS
                        ctlMap3d.zFormat = "F1"
                    Case CONFIGURABLE_TYPE.UINT8HUNDREDTHS
                        ctlMap3d.zFormat = "F2"
                    Case CONFIGURABLE_TYPE.UINT8THOUSANDTHS
                        ctlMap3d.zFormat = "F3"
                    Case Else
                        ctlMap3d.zFormat = "F0"
                End Select
            End If

            ' Gear maps and 3D maps both use the map handlers, which reload values through
            ' GetValuesStringFromGearMap, and neither wires DPsChanged, so their scale cannot be
            ' changed from here.
            If Cal Is m_Cal1 Then
                AddHandler ctlMap3d.DataChanged, AddressOf HandleInterpMapChange1
            Else
                AddHandler ctlMap3d.DataChanged, AddressOf HandleInterpMapChange2
            End If

            ctlMap3d.Dock = DockStyle.Fill
            Ctrl = ctlMap3d
            Exit Sub
        ElseIf paramType Is GetType(StringTable) Then
        End If

        ' StringTable and any unlisted type reach here with empty name, unit and value and with no
        ' option list.
        Dim cfgTxt As ConfigTxt = New ConfigTxt

        cfgTxt.ParamTxtList = strArr
        If Is16bitList Then cfgTxt.DisplayType = ConfigTxt.DisplayType_t.DisplayCmb

        If Is16bitToggle Then
            cfgTxt.ToggleText = strArr
            cfgTxt.DisplayType = ConfigTxt.DisplayType_t.DisplayToggle
        End If

        cfgTxt.ParamName = sName
        cfgTxt.ParamOpt = sUnit

        If Cal Is m_Cal1 Then
            AddHandler cfgTxt.DataChanged, AddressOf HandleChange1
        Else
            AddHandler cfgTxt.DataChanged, AddressOf HandleChange2
        End If

        cfgTxt.ParamValue = sValue
        cfgTxt.Dock = DockStyle.Fill
        Ctrl = cfgTxt
    End Sub


#Region "NonCalTypes"
    ''' <summary>
    ''' Fills an existing container, in practice a split panel, so its controls are cleared first.
    ''' It builds EXListView editors for a CAN input, a CAN output, an Input or a logger channel and
    ''' wires each list's ItemUpdated to the handler for the side found by comparing Cal with
    ''' m_Cal1. An exception while building is logged and leaves the panel partly filled.
    ''' </summary>
    Private Sub GetNonCalPopulatedControl(ByVal Param As Object, ByRef Cal As FlashConfig, ByRef Ctrl As Control)
        Try
            Ctrl.Controls.Clear()

            Dim oType As Type = Param.GetType()

            ' A CAN input is a single editable row. The column order fixes the SubItems positions
            ' CANInChanged reads back: 0 name, 1 message ID, 2 start bit, 3 length, then 4 to 6
            ' for extended ID, signed and big endian.
            If oType Is GetType(CANInput) Then

                Dim ListViewEx As EXListView
                Dim editCol As EXBoolColumnHeader


                ListViewEx = New EXListView()

                ListViewEx.Columns.Add(New EXEditableColumnHeader("Name", 100))
                ListViewEx.Columns.Add(New EXEditableColumnHeader("Message ID", 80))
                ListViewEx.Columns.Add(New EXEditableColumnHeader("Start Bit", 60))
                ListViewEx.Columns.Add(New EXEditableColumnHeader("Length", 60))

                editCol = New EXBoolColumnHeader("Extended ID", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 80)
                editCol.Editable = True
                ListViewEx.Columns.Add(editCol)

                editCol = New EXBoolColumnHeader("Signed", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 60)
                editCol.Editable = True
                ListViewEx.Columns.Add(editCol)

                editCol = New EXBoolColumnHeader("Big endian", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 80)
                editCol.Editable = True
                ListViewEx.Columns.Add(editCol)

                ' Top docking with a fixed height of 50 keeps the one-row list above whatever else
                ' the panel holds.
                ListViewEx.Dock = DockStyle.Top
                ListViewEx.Height = 50

                Ctrl.Controls.Add(ListViewEx)

                Dim Item As New EXListViewItem(CType(Param, CANInput).Name)
                Item.SubItems.Add(CType(Param, CANInput).MessageID)
                Item.SubItems.Add(CType(Param, CANInput).StartBit.ToString())
                Item.SubItems.Add(CType(Param, CANInput).Length.ToString())
                Item.SubItems.Add(New EXBoolListViewSubItem(CType(Param, CANInput).IsExtendedID))
                Item.SubItems.Add(New EXBoolListViewSubItem(CType(Param, CANInput).IsSigned))
                Item.SubItems.Add(New EXBoolListViewSubItem(CType(Param, CANInput).IsBigEndian))
                ListViewEx.Items.Add(Item)

                If Cal Is m_Cal1 Then
                    AddHandler ListViewEx.ItemUpdated, AddressOf CANInChanged1
                Else
                    AddHandler ListViewEx.ItemUpdated, AddressOf CANInChanged2
                End If
            ElseIf oType Is GetType(CANOutput) Then
                Dim ListViewEx As EXListView
                Dim editCol As EXBoolColumnHeader

                ListViewEx = New EXListView()

                ' Column 0 is a fixed, non-editable label; CANTxChanged reads description, ID,
                ' rate, extended flag and DLC from SubItems 1 to 5 in this order.
                ListViewEx.Columns.Add(New EXColumnHeader("Name", 80))
                ListViewEx.Columns.Add(New EXEditableColumnHeader("Description", 100))
                ListViewEx.Columns.Add(New EXEditableColumnHeader("Message ID", 80))
                ListViewEx.Columns.Add(New EXEditableColumnHeader("Rate", 60))
                editCol = New EXBoolColumnHeader("Extended ID", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 80)
                editCol.Editable = True
                ListViewEx.Columns.Add(editCol)
                ListViewEx.Columns.Add(New EXEditableColumnHeader("DLC", 60))

                ListViewEx.Dock = DockStyle.Top
                ListViewEx.Height = 50
                Ctrl.Controls.Add(ListViewEx)

                If m_Cal1 Is Cal Then
                    AddHandler ListViewEx.ItemUpdated, AddressOf CANTxChanged1
                Else
                    AddHandler ListViewEx.ItemUpdated, AddressOf CANTxChanged2
                End If

                Dim Item As New EXListViewItem("CAN Tx ")
                Item.SubItems.Add(CType(Param, CANOutput).MessageName)
                Item.SubItems.Add(CType(Param, CANOutput).MessageID)
                ' The rate is shown with an " mS" suffix, which CANTxChanged strips again before
                ' storing the number.
                Item.SubItems.Add(CType(Param, CANOutput).MessageRate.ToString() + " mS")
                Item.SubItems.Add(New EXBoolListViewSubItem(CType(Param, CANOutput).MessageExtended))
                ' Only header versions above 12 hold a DLC; older calibrations always show 8 in
                ' that column.
                If Cal.HeaderVersion > 12 Then
                    Item.SubItems.Add(CType(Param, CANOutput).DLC.ToString())
                Else
                    Item.SubItems.Add("8")
                End If

                ListViewEx.Items.Add(Item)

                ' A second list holds the message's ten source slots. Its Source column edits
                ' through a combo of variable names filled by LoadLoggerSrcCmb.
                Dim CANTxOpt As New EXListView()

                Dim CmbCanSources As New EXComboBox

                CANTxOpt.Items.Clear()
                CANTxOpt.Columns.Clear()

                LoadLoggerSrcCmb(Cal, CmbCanSources)

                If m_Cal1 Is Cal Then
                    AddHandler CANTxOpt.ItemUpdated, AddressOf CANTxOptChanged1
                Else
                    AddHandler CANTxOpt.ItemUpdated, AddressOf CANTxOptChanged2
                End If

                CANTxOpt.Columns.Add(New EXEditableColumnHeader("Source", CmbCanSources, 100))
                CANTxOpt.Columns.Add(New EXEditableColumnHeader("Start Bit", 80))
                CANTxOpt.Columns.Add(New EXEditableColumnHeader("Length", 80))
                editCol = New EXBoolColumnHeader("Big Endian", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 80)
                editCol.Editable = True
                CANTxOpt.Columns.Add(editCol)

                ' WinForms lays out docked controls in reverse z-order, so bringing the Fill list
                ' to the front makes it take only the space left below the top-docked header list.
                CANTxOpt.Dock = DockStyle.Fill
                CANTxOpt.Height = 150

                Ctrl.Controls.Add(CANTxOpt)
                CANTxOpt.BringToFront()

                ' Rows are added in slot order with Tag set to the slot number; CANTxOptChanged
                ' relies on a row's position in the list matching its slot.
                For LoopCnt As Integer = 0 To 9
                    ' The source name is found by matching the variable's address. An unused slot,
                    ' or one whose address matches no variable, gets a "None" row.
                    Dim Matched As Boolean = False
                    If CType(Param, CANOutput).MessageSource(LoopCnt) <> 0 Then
                        For Each var As Variable In Cal.GetVariables()
                            If var.VarAddr = CType(Param, CANOutput).MessageSource(LoopCnt) Then
                                Dim SrcItem As New EXListViewItem(var.Name)
                                SrcItem.SubItems.Add((CType(Param, CANOutput).MessageStartBit(LoopCnt)).ToString())
                                SrcItem.SubItems.Add((CType(Param, CANOutput).MessageLengthBits(LoopCnt)).ToString())
                                SrcItem.SubItems.Add(New EXBoolListViewSubItem(CType(Param, CANOutput).MessageIsBigEndian(LoopCnt)))
                                ' The gain column shows the reciprocal of the source gain: a gain
                                ' of 10 is shown as 0.1.
                                Dim fGain As Single = 1 / Cal.GetSourceGain(var.Name, True)
                                SrcItem.SubItems.Add(fGain.ToString())
                                SrcItem.Tag = LoopCnt
                                CANTxOpt.Items.Add(SrcItem)
                                Matched = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not Matched Then
                        Dim SrcItem As New EXListViewItem("None")
                        SrcItem.SubItems.Add(CType(Param, CANOutput).MessageStartBit(LoopCnt).ToString())
                        SrcItem.SubItems.Add(CType(Param, CANOutput).MessageLengthBits(LoopCnt).ToString())
                        SrcItem.SubItems.Add(New EXBoolListViewSubItem(CType(Param, CANOutput).MessageIsBigEndian(LoopCnt)))
                        SrcItem.SubItems.Add("None")
                        SrcItem.Tag = LoopCnt
                        CANTxOpt.Items.Add(SrcItem)
                    End If
                Next
            ElseIf oType Is GetType(Input) Then
                ' The Input editor is one summary row plus an 11-point table. When the product
                ' name contains the substring tested below, two alarm columns are inserted at 8
                ' and 9, moving Units from 8 to 10 and Filter from 9 to 11; InputSrcUpdated reads
                ' the same positions.
                Dim SrcList As New EXListView
                Dim CmbObj As New EXComboBox
                Dim CmbErrAct As New EXComboBox

                ' The three actions are added in ErrorType order 0, 1, 2, so the combo's
                ' SelectedIndex can be stored directly as ErrorType.
                CmbErrAct.Items.Add(New EXComboBox.EXImageItem(Global.DorriRo.My.Resources.Go, "None"))
                CmbErrAct.Items.Add(New EXComboBox.EXImageItem(Global.DorriRo.My.Resources.Amber, "Warn"))
                CmbErrAct.Items.Add(New EXComboBox.EXImageItem(Global.DorriRo.My.Resources.noGo, "Halt"))

                CmbErrAct.ItemHeight = 20
                CmbErrAct.DropDownStyle = ComboBoxStyle.DropDownList
                ' InputSrcUpdated recognises this combo by the name ErrType when it is the sender.
                CmbErrAct.Name = "ErrType"
                LoadSrcCmb(Cal, CmbObj)

                SrcList.Columns.Add(New EXColumnHeader("Name", 100))
                SrcList.Columns.Add(New EXEditableColumnHeader("Source", CmbObj, 100))
                SrcList.Columns.Add(New EXEditableColumnHeader("Alias", 80))
                SrcList.Columns.Add(New EXColumnHeader("Status", 60))
                SrcList.Columns.Add(New EXEditableColumnHeader("Fail Min", 60))
                SrcList.Columns.Add(New EXEditableColumnHeader("Fail Max", 60))
                SrcList.Columns.Add(New EXEditableColumnHeader("Error Action", CmbErrAct, 80))
                SrcList.Columns.Add(New EXEditableColumnHeader("Default", 60))
                If Cal.ProductName.ToLower().Contains("ddu") Then
                    SrcList.Columns.Add(New EXEditableColumnHeader("Alarm Min", 60))
                    SrcList.Columns.Add(New EXColumnHeader("Alarm Max", 70))
                End If
                SrcList.Columns.Add(New EXEditableColumnHeader("Units", 50))
                SrcList.Columns.Add(New EXEditableColumnHeader("Filter", 60))

                Ctrl.Controls.Add(SrcList)
                SrcList.Dock = DockStyle.Top
                SrcList.Height = 50

                If Cal Is m_Cal1 Then
                    AddHandler SrcList.ItemUpdated, AddressOf InputSrcItemUpdated1
                Else
                    AddHandler SrcList.ItemUpdated, AddressOf InputSrcItemUpdated2
                End If


                ' The source axis decimals come from the source gain: 0.2 to 1 gives F0, 0.099 and
                ' above gives F1, 0.0099 and above gives F2, anything smaller F3. So 0.5 gives F0
                ' and 0.05 gives F2; a gain above 1 fails the first test and lands on F1.
                Dim SrcGain As Single = Cal.GetSourceGain(Cal.GetSourceNameFromAddress(CType(Param, Input).Source), False)
                If (SrcGain <= 1) AndAlso (SrcGain >= 0.2) Then
                    CType(Param, Input).XType = "F0"
                ElseIf (SrcGain >= 0.099) Then
                    CType(Param, Input).XType = "F1"
                ElseIf (SrcGain >= 0.0099) Then
                    CType(Param, Input).XType = "F2"
                Else
                    CType(Param, Input).XType = "F3"
                End If

                Dim Item As New EXListViewItem(CType(Param, Input).Name)
                Item.SubItems.Add(Cal.GetSourceNameFromAddress(CType(Param, Input).Source))
                Item.SubItems.Add(CType(Param, Input).AliasName)
                ' Status always shows the OK image; nothing here derives it from the input's
                ' state.
                Item.SubItems.Add(New EXMultipleImagesListViewSubItem(New ArrayList({Global.DorriRo.My.Resources.OK16})))
                Item.SubItems.Add(CType(Param, Input).ErrorMin.ToString() & " " & Cal.GetSourceUnit(Cal.GetSourceNameFromAddress(CType(Param, Input).Source), False))
                Item.SubItems.Add(CType(Param, Input).ErrorMax.ToString() & " " & Cal.GetSourceUnit(Cal.GetSourceNameFromAddress(CType(Param, Input).Source), False))

                ' ErrorType 0 to 2 shows the same images as the error-action combo; any other
                ' value shows the first one.
                Select Case (CType(Param, Input).ErrorType)
                    Case 0
                        Item.SubItems.Add(New EXImageListViewSubItem(Global.DorriRo.My.Resources.Go))
                    Case 1
                        Item.SubItems.Add(New EXImageListViewSubItem(Global.DorriRo.My.Resources.Amber))
                    Case 2
                        Item.SubItems.Add(New EXImageListViewSubItem(Global.DorriRo.My.Resources.noGo))
                    Case Else
                        Item.SubItems.Add(New EXImageListViewSubItem(Global.DorriRo.My.Resources.Go))
                End Select

                Item.SubItems.Add((CType(Param, Input).DefaultValue & " " & CType(Param, Input).Units))
                If Cal.ProductName.ToLower().Contains("ddu") Then
                    Item.SubItems.Add(CType(Param, Input).AlarmMin & " " & CType(Param, Input).Units)
                    Item.SubItems.Add((CType(Param, Input).AlarmMax & " " & CType(Param, Input).Units))
                End If
                Item.SubItems.Add(CType(Param, Input).Units)
                ' Filter is stored in 128ths and shown as a fraction: a stored 64 shows as 0.50.
                Item.SubItems.Add((CType(Param, Input).Filter / 128).ToString("F2"))
                SrcList.Items.Add(Item)

                Dim ctlInputTbl As New InterpTable
                ctlInputTbl.CtlName = CType(Param, Input).Name
                ctlInputTbl.XLabel = Cal.GetSourceUnit(Cal.GetSourceNameFromAddress(CType(Param, Input).Source), False)
                ctlInputTbl.YLabel = CType(Param, Input).Units
                ' The input calibration table always has 11 points and 2 rows, whatever the input.
                ctlInputTbl.xDimension = 11
                ctlInputTbl.yDimension = 2

                ' Same gain thresholds as above, now also applied to the table's x format.
                SrcGain = Cal.GetSourceGain(Cal.GetSourceNameFromAddress(CType(Param, Input).Source), False)
                If (SrcGain <= 1) AndAlso (SrcGain >= 0.2) Then
                    ctlInputTbl.xFormat = "F0"
                    CType(Param, Input).XType = "F0"
                ElseIf (SrcGain >= 0.099) Then
                    ctlInputTbl.xFormat = "F1"
                    CType(Param, Input).XType = "F1"
                ElseIf (SrcGain >= 0.0099) Then
                    ctlInputTbl.xFormat = "F2"
                    CType(Param, Input).XType = "F2"
                Else
                    ctlInputTbl.xFormat = "F3"
                    CType(Param, Input).XType = "F3"
                End If

                ' Y decimals follow the divider by range: up to 1 gives F0, up to 99 F1, up to 999
                ' F2, up to 9999 F3, so 100 gives F2. A divider above 9999 keeps the table's own
                ' default.
                If CType(Param, Input).Divider <= 1 Then
                    ctlInputTbl.yFormat = "F0"
                ElseIf CType(Param, Input).Divider <= 99 Then
                    ctlInputTbl.yFormat = "F1"
                ElseIf CType(Param, Input).Divider <= 999 Then
                    ctlInputTbl.yFormat = "F2"
                ElseIf CType(Param, Input).Divider <= 9999 Then
                    ctlInputTbl.yFormat = "F3"
                End If

                ctlInputTbl.Values = CType(Param, Input).Values

                If Cal Is m_Cal1 Then
                    AddHandler ctlInputTbl.DataChanged, AddressOf HandleInputChange1
                    AddHandler ctlInputTbl.DPsChanged, AddressOf HandleDPsInput1
                Else
                    AddHandler ctlInputTbl.DataChanged, AddressOf HandleInputChange2
                    AddHandler ctlInputTbl.DPsChanged, AddressOf HandleDPsInput2
                End If

                ' Docked Fill and brought to the front so the table fills the area below the
                ' top-docked summary list.
                Ctrl.Controls.Add(ctlInputTbl)
                ctlInputTbl.Dock = DockStyle.Fill
                ctlInputTbl.FullSize = True
                ctlInputTbl.AllowMenu = True
                ctlInputTbl.Visible = True
                ctlInputTbl.BringToFront()


            ElseIf oType Is GetType(LoggerChannels) Then
                ' A logger channel is one row. The Burst column exists only for header version 12
                ' and above, which moves Trigger min and max from SubItems 4 and 5 to 5 and 6;
                ' LoggerItemUpdated uses the same shift.
                Dim LogList As New EXListView
                Dim EXChanCmb As New EXComboBox

                LoadLoggerSrcCmb(Cal, EXChanCmb)

                LogList.Items.Clear()
                LogList.Columns.Clear()

                LogList.Columns.Add(New EXColumnHeader("Channel", 80))
                LogList.Columns.Add(New EXEditableColumnHeader("Name", 80))
                LogList.Columns.Add(New EXEditableColumnHeader("Source", EXChanCmb, 100))
                Dim Editcol As New EXBoolColumnHeader("Trigger", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 80)
                Editcol.Editable = True
                LogList.Columns.Add(Editcol)
                If Cal.HeaderVersion >= 12 Then
                    Editcol = New EXBoolColumnHeader("Burst", Global.DorriRo.My.Resources.OK16, Global.DorriRo.My.Resources.Cancel16, 80)
                    Editcol.Editable = True
                    LogList.Columns.Add(Editcol)
                End If
                LogList.Columns.Add(New EXEditableColumnHeader("Trigger min", 80))
                LogList.Columns.Add(New EXEditableColumnHeader("Trigger max", 80))

                Ctrl.Controls.Add(LogList)
                LogList.Dock = DockStyle.Fill

                ' Trigger limits are stored multiplied by the source gain and shown divided by it.
                ' Only gains 1, 10, 100 and 1000 are recognised; any other is shown as gain 1 with
                ' no decimals. A stored TriggerMin of 250 with gain 10 shows as 25.0.
                Dim fGain As Single = Cal.GetSourceGain(Cal.GetSourceNameFromAddress(CType(Param, LoggerChannels).Source), True)

                ' A channel with an empty name and source 0 gets no row and no handler, so its
                ' list stays empty and cannot be edited.
                If ((CType(Param, LoggerChannels).Name <> "") Or CType(Param, LoggerChannels).Source <> 0) Then
                    ' The label uses Indx + 1 in two digits, so Indx 4 reads Channel 05;
                    ' LoggerItemUpdated compares edited rows against this pattern.
                    Dim Item As New EXListViewItem("Channel " & (CType(Param, LoggerChannels).Indx + 1).ToString("D2"))
                    Item.SubItems.Add(CType(Param, LoggerChannels).Name)
                    Dim HasItem As Boolean = False
                    If (CType(Param, LoggerChannels).Source <> 0) Then
                        For Each var As Variable In Cal.GetVariables()
                            If var.VarAddr = CType(Param, LoggerChannels).Source Then
                                Item.SubItems.Add(var.Name)
                                HasItem = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not HasItem Then Item.SubItems.Add("None")
                    Item.SubItems.Add(New EXBoolListViewSubItem(CType(Param, LoggerChannels).Trigger))
                    If Cal.HeaderVersion >= 12 Then
                        Item.SubItems.Add(New EXBoolListViewSubItem(CType(Param, LoggerChannels).Burst))
                    End If
                    Dim strSuffix As String = ""
                    Select Case fGain
                        Case 1
                            strSuffix = "F0"
                        Case 10
                            strSuffix = "F1"
                        Case 100
                            strSuffix = "F2"
                        Case 1000
                            strSuffix = "F3"
                        Case Else
                            fGain = 1.0F
                            strSuffix = "F0"
                    End Select
                    Item.SubItems.Add((CType(Param, LoggerChannels).TriggerMin / fGain).ToString(strSuffix) & " " & Cal.GetUnitFromName(Cal.GetSourceNameFromAddress(CType(Param, LoggerChannels).Source)))
                    Item.SubItems.Add((CType(Param, LoggerChannels).TriggerMax / fGain).ToString(strSuffix) & " " & Cal.GetUnitFromName(Cal.GetSourceNameFromAddress(CType(Param, LoggerChannels).Source)))
                    LogList.Items.Add(Item)

                    If Cal Is m_Cal1 Then
                        AddHandler LogList.ItemUpdated, AddressOf LoggerItemUpdated1
                    Else
                        AddHandler LogList.ItemUpdated, AddressOf LoggerItemUpdated2
                    End If
                End If
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Copies an edited CAN Tx row into m_Cal1's output at the index taken from the selected node's
    ''' text: the last two characters minus one, so text ending 03 means index 2. Values are
    ''' written, then read back into the row so it shows what was stored, including the mS suffix
    ''' and the fixed DLC of 8 for older headers. On an exception the error is logged and the list's
    ''' Undo restores the row.
    ''' </summary>
    Private Sub CANTxChanged1(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As EXListViewItem = CType(sender, EXListViewItem)
        Dim index As Integer = (Integer.Parse(DiffTree.SelectedNode.Text.Substring(DiffTree.SelectedNode.Text.Length - 2)) - 1)
        Try
            m_Cal1.m_CANOutputs.Item(index).MessageName = Item.SubItems(1).Text
            m_Cal1.m_CANOutputs.Item(index).MessageID = Item.SubItems(2).Text
            m_Cal1.m_CANOutputs.Item(index).MessageRate = Item.SubItems(3).Text.Replace(" mS", "")
            m_Cal1.m_CANOutputs.Item(index).MessageExtended = CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue
            If m_Cal1.HeaderVersion > 12 Then
                m_Cal1.m_CANOutputs.Item(index).DLC = Item.SubItems(5).Text
            End If
            Item.SubItems(1).Text = m_Cal1.m_CANOutputs.Item(index).MessageName
            Item.SubItems(2).Text = m_Cal1.m_CANOutputs.Item(index).MessageID
            Item.SubItems(3).Text = (m_Cal1.m_CANOutputs.Item(index).MessageRate.ToString() + " mS")
            CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue = m_Cal1.m_CANOutputs.Item(index).MessageExtended
            If m_Cal1.HeaderVersion > 12 Then
                Item.SubItems(5).Text = m_Cal1.m_CANOutputs.Item(index).DLC.ToString()
            Else
                Item.SubItems(5).Text = "8"
            End If

            ' After UpdateConfig, the node is unchecked so a later merge keeps calibration 1's
            ' version of this message.
            m_Cal1.UpdateConfig(False)
            DiffTree.SelectedNode.Checked = False
            m_Cal1Dirty = True
            UpdateButtonsLabels()
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            CType(CType(sender, EXListViewItem).ListView, EXListView).Undo()
        End Try
    End Sub


    ''' <summary>
    ''' Same write and read-back for m_Cal2's output; this handler also clears the node's check
    ''' mark, as the calibration 1 version does.
    ''' </summary>
    Private Sub CANTxChanged2(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As EXListViewItem = CType(sender, EXListViewItem)
        Dim index As Integer = (Integer.Parse(DiffTree.SelectedNode.Text.Substring(DiffTree.SelectedNode.Text.Length - 2)) - 1)
        Try
            m_Cal2.m_CANOutputs.Item(index).MessageName = Item.SubItems(1).Text
            m_Cal2.m_CANOutputs.Item(index).MessageID = Item.SubItems(2).Text
            m_Cal2.m_CANOutputs.Item(index).MessageRate = Item.SubItems(3).Text.Replace(" mS", "")
            m_Cal2.m_CANOutputs.Item(index).MessageExtended = CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue
            If m_Cal2.HeaderVersion > 12 Then
                m_Cal2.m_CANOutputs.Item(index).DLC = Item.SubItems(5).Text
            End If
            Item.SubItems(1).Text = m_Cal2.m_CANOutputs.Item(index).MessageName
            Item.SubItems(2).Text = m_Cal2.m_CANOutputs.Item(index).MessageID
            Item.SubItems(3).Text = (m_Cal2.m_CANOutputs.Item(index).MessageRate.ToString() + " mS")
            CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue = m_Cal2.m_CANOutputs.Item(index).MessageExtended
            If m_Cal2.HeaderVersion > 12 Then
                Item.SubItems(5).Text = m_Cal2.m_CANOutputs.Item(index).DLC.ToString()
            Else
                Item.SubItems(5).Text = "8"
            End If

            m_Cal2.UpdateConfig(False)

            DiffTree.SelectedNode.Checked = False
            m_Cal2Dirty = True
            UpdateButtonsLabels()
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            CType(CType(sender, EXListViewItem).ListView, EXListView).Undo()
        End Try
    End Sub


    ''' <summary>
    ''' Updates one source slot of m_Cal1's CAN output after a slot row is edited. The slot is the
    ''' row's position, found by scanning rows 0 to 9 for the sender. The name cell is matched
    ''' against variable names: a match fills the slot from that variable, the text none in any
    ''' letter case clears the slot, and any other text leaves the model as it was.
    ''' </summary>
    Private Sub CANTxOptChanged1(ByVal sender As Object, ByVal e As EventArgs)
        Dim iBitLen As Integer
        Dim Item As EXListViewItem = CType(sender, EXListViewItem)
        Dim index As Integer = (Integer.Parse(DiffTree.SelectedNode.Text.Substring(DiffTree.SelectedNode.Text.Length - 2)) - 1)
        Dim LoopCnt As Integer = (0)
        Do
            If CType((CType(sender, EXListViewItem)).ListView.Items(LoopCnt), EXListViewItem) Is Item Then
                Dim StartBit As Integer
                If Not m_Cal1.CANTxAdv Then
                    ' Without advanced CAN Tx mode the start bit is rounded down to a byte
                    ' boundary, so 13 becomes 8. In both modes it is then capped at 63.
                    StartBit = Item.SubItems(1).Text
                    StartBit = 8 * (StartBit \ 8)
                Else
                    StartBit = Item.SubItems(1).Text
                End If
                If (StartBit > 63) Then StartBit = 63
                For Each FCVar As Variable In m_Cal1.GetVariables
                    If FCVar.Name = Item.SubItems(0).Text Then
                        ' Without advanced mode the length follows the variable's size, 8 bits for
                        ' a byte and 16 for a word; another size leaves iBitLen at 0. In advanced
                        ' mode the typed length is used, capped at 16.
                        If Not m_Cal1.CANTxAdv Then
                            Select Case FCVar.Type
                                Case Variable.SizeType.SIZE_BYTE
                                    iBitLen = 8
                                Case Variable.SizeType.SIZE_WORD
                                    iBitLen = 16
                            End Select
                        Else
                            iBitLen = Item.SubItems(2).Text
                            If (iBitLen > 16) Then iBitLen = 16
                        End If

                        m_Cal1.m_CANOutputs(index).MessageSource(LoopCnt) = FCVar.VarAddr
                        m_Cal1.m_CANOutputs(index).SourceNames(LoopCnt) = m_Cal1.GetSourceNameFromAddress(FCVar.VarAddr)
                        m_Cal1.m_CANOutputs(index).MessageSourceSize(LoopCnt) = CType(FCVar.Type, UInt16)
                        m_Cal1.m_CANOutputs(index).MessageIsBigEndian(LoopCnt) = CType(Item.SubItems(3), EXBoolListViewSubItem).BoolValue
                        ' The mask has the low iBitLen bits set: 8 gives 255, 12 gives 4095 and 16
                        ' gives 65535.
                        m_Cal1.m_CANOutputs(index).MessageMask(LoopCnt) = (1UI << iBitLen) - 1UI
                        m_Cal1.m_CANOutputs(index).MessageStartBit(LoopCnt) = CType(StartBit, UInt16)
                        m_Cal1.m_CANOutputs(index).MessageLengthBits(LoopCnt) = CType(iBitLen, UInt16)
                        Item.SubItems(1).Text = m_Cal1.m_CANOutputs(index).MessageStartBit(LoopCnt).ToString()
                        Item.SubItems(2).Text = m_Cal1.m_CANOutputs(index).MessageLengthBits(LoopCnt).ToString()
                        Item.SubItems(4).Text = (1.0F / m_Cal1.GetSourceGain(FCVar.Name, True)).ToString()
                        DiffTree.SelectedNode.Checked = False
                        m_Cal1Dirty = True
                        m_Cal1.UpdateConfig(False)
                        UpdateButtonsLabels()
                        Exit Sub
                    End If
                Next
                ' A None row zeroes address, size, mask, start and length but keeps the big endian
                ' flag from the row.
                If (Item.SubItems(0).Text.ToLower() = "none") Then
                    m_Cal1.m_CANOutputs.Item(index).MessageSource(LoopCnt) = 0UI
                    m_Cal1.m_CANOutputs.Item(index).MessageSourceSize(LoopCnt) = 0US
                    m_Cal1.m_CANOutputs.Item(index).MessageIsBigEndian(LoopCnt) = CType(Item.SubItems(3), EXBoolListViewSubItem).BoolValue
                    m_Cal1.m_CANOutputs.Item(index).MessageMask(LoopCnt) = 0UI
                    m_Cal1.m_CANOutputs.Item(index).MessageStartBit(LoopCnt) = 0US
                    m_Cal1.m_CANOutputs.Item(index).MessageLengthBits(LoopCnt) = 0US
                    Item.SubItems(1).Text = m_Cal1.m_CANOutputs.Item(index).MessageStartBit(LoopCnt).ToString()
                    Item.SubItems(2).Text = m_Cal1.m_CANOutputs.Item(index).MessageLengthBits(LoopCnt).ToString()

                    DiffTree.SelectedNode.Checked = False
                    m_Cal1Dirty = True
                    m_Cal1.UpdateConfig(False)
                    UpdateButtonsLabels()
                End If
            End If
            LoopCnt += 1
        Loop While (LoopCnt <= 9)
    End Sub


    ''' <summary>
    ''' Same slot update as CANTxOptChanged1, applied to m_Cal2; it also clears the node's check
    ''' mark.
    ''' </summary>
    Private Sub CANTxOptChanged2(ByVal sender As Object, ByVal e As EventArgs)
        Dim iBitLen As Integer
        Dim Item As EXListViewItem = CType(sender, EXListViewItem)
        Dim index As Integer = (Integer.Parse(DiffTree.SelectedNode.Text.Substring(DiffTree.SelectedNode.Text.Length - 2)) - 1)
        Dim LoopCnt As Integer = (0)
        Do
            If CType((CType(sender, EXListViewItem)).ListView.Items(LoopCnt), EXListViewItem) Is Item Then
                Dim StartBit As Integer
                If Not m_Cal2.CANTxAdv Then
                    StartBit = Item.SubItems(1).Text
                    StartBit = 8 * (StartBit \ 8)
                Else
                    StartBit = Item.SubItems(1).Text
                End If
                If (StartBit > 63) Then StartBit = 63
                For Each FCVar As Variable In m_Cal2.GetVariables
                    If FCVar.Name = Item.SubItems(0).Text Then
                        If Not m_Cal2.CANTxAdv Then
                            Select Case FCVar.Type
                                Case Variable.SizeType.SIZE_BYTE
                                    iBitLen = 8
                                Case Variable.SizeType.SIZE_WORD
                                    iBitLen = 16
                            End Select
                        Else
                            iBitLen = Item.SubItems(2).Text
                            If (iBitLen > 16) Then iBitLen = 16
                        End If
                        m_Cal2.m_CANOutputs.Item(index).MessageSource(LoopCnt) = FCVar.VarAddr
                        m_Cal2.m_CANOutputs(index).SourceNames(LoopCnt) = m_Cal2.GetSourceNameFromAddress(FCVar.VarAddr)
                        m_Cal2.m_CANOutputs.Item(index).MessageSourceSize(LoopCnt) = CType(FCVar.Type, UInt16)
                        m_Cal2.m_CANOutputs.Item(index).MessageIsBigEndian(LoopCnt) = CType(Item.SubItems(3), EXBoolListViewSubItem).BoolValue
                        m_Cal2.m_CANOutputs.Item(index).MessageMask(LoopCnt) = (1UI << iBitLen) - 1UI
                        m_Cal2.m_CANOutputs.Item(index).MessageStartBit(LoopCnt) = CType(StartBit, UInt16)
                        m_Cal2.m_CANOutputs.Item(index).MessageLengthBits(LoopCnt) = CType(iBitLen, UInt16)
                        Item.SubItems(1).Text = m_Cal2.m_CANOutputs.Item(index).MessageStartBit(LoopCnt).ToString()
                        Item.SubItems(2).Text = m_Cal2.m_CANOutputs.Item(index).MessageLengthBits(LoopCnt).ToString()
                        Item.SubItems(4).Text = (1.0F / m_Cal2.GetSourceGain(FCVar.Name, True)).ToString()

                        DiffTree.SelectedNode.Checked = False
                        m_Cal2Dirty = True
                        m_Cal2.UpdateConfig(False)
                        Exit Sub
                    End If
                Next
                If (Item.SubItems(0).Text.ToLower() = "none") Then
                    m_Cal2.m_CANOutputs.Item(index).MessageSource(LoopCnt) = 0UI
                    m_Cal2.m_CANOutputs.Item(index).MessageSourceSize(LoopCnt) = 0US
                    m_Cal2.m_CANOutputs.Item(index).MessageIsBigEndian(LoopCnt) = CType(Item.SubItems(3), EXBoolListViewSubItem).BoolValue
                    m_Cal2.m_CANOutputs.Item(index).MessageMask(LoopCnt) = 0UI
                    m_Cal2.m_CANOutputs.Item(index).MessageStartBit(LoopCnt) = 0US
                    m_Cal2.m_CANOutputs.Item(index).MessageLengthBits(LoopCnt) = 0US
                    Item.SubItems(1).Text = m_Cal2.m_CANOutputs.Item(index).MessageStartBit(LoopCnt).ToString()
                    Item.SubItems(2).Text = m_Cal2.m_CANOutputs.Item(index).MessageLengthBits(LoopCnt).ToString()

                    DiffTree.SelectedNode.Checked = False
                    m_Cal2Dirty = True
                    m_Cal2.UpdateConfig(False)
                    UpdateButtonsLabels()
                End If
            End If
            LoopCnt += 1
        Loop While (LoopCnt <= 9)
    End Sub


    ''' <summary>
    ''' Fills a combo with every variable name of Cal, sorted, with None at the top. Turning Sorted
    ''' on sorts the items once; turning it off again lets the Insert at index 0 keep None first.
    ''' The first None already present is removed beforehand so the inserted one does not sit beside
    ''' a sorted copy.
    ''' </summary>
    Private Sub LoadLoggerSrcCmb(ByVal Cal As FlashConfig, ByVal Cmb As EXComboBox)
        Cmb.Items.Clear()
        For Each var As Variable In Cal.GetVariables()
            Cmb.Items.Add(New EXComboBox.EXItem(var.Name))
        Next

        Cmb.Sorted = True
        Cmb.Sorted = False
        For index As Integer = 0 To (Cmb.Items.Count - 1)
            If (Cmb.Items.Item(index).ToString() = "None") Then
                Cmb.Items.RemoveAt(index)
                Exit For
            End If
        Next
        Cmb.Items.Insert(0, New EXComboBox.EXItem("None"))
    End Sub


    ''' <summary>
    ''' Same ordering as LoadLoggerSrcCmb, but the entries are the ToString of each item in
    ''' Cal.GetSourcesCollection; used for the Input Source column.
    ''' </summary>
    Private Sub LoadSrcCmb(ByVal Cal As FlashConfig, ByVal Cmb As EXComboBox)
        Cmb.Items.Clear()
        For Each sig As Object In Cal.GetSourcesCollection()
            Cmb.Items.Add(New EXComboBox.EXItem(sig.ToString()))
        Next

        Cmb.Sorted = True
        Cmb.Sorted = False
        For index As Integer = 0 To (Cmb.Items.Count - 1)
            If (Cmb.Items.Item(index).ToString() = "None") Then
                Cmb.Items.RemoveAt(index)
                Exit For
            End If
        Next
        Cmb.Items.Insert(0, New EXComboBox.EXItem("None"))
    End Sub


    ''' <summary>
    ''' Reads the start bit and length cells of a CAN Rx row. CType from text to UInt16 throws on
    ''' non-numeric input or values outside 0 to 65535: then the error is logged, the edit is
    ''' undone and False is returned.
    ''' </summary>
    Private Function ReadCANInBits(ByVal Item As EXListViewItem, ByRef NewStartBit As UInt16, ByRef NewLength As UInt16) As Boolean
        Try
            NewStartBit = CType(Item.SubItems(2).Text, UInt16)
            NewLength = CType(Item.SubItems(3).Text, UInt16)
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            CType(Item.ListView, EXListView).Undo()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes an edited CAN Rx row into m_Cal1 at the index from the selected node's text, ending
    ''' 03 meaning index 2. Start bit and length go through ReadCANInBits first, and if they do not
    ''' convert nothing is written. After UpdateConfig, DiffTreeAfterSelect rebuilds both panels so
    ''' they show the stored data.
    ''' </summary>
    Private Sub CANInChanged1(ByVal sender As Object, ByVal e As EventArgs)
        Dim index As Integer = (Integer.Parse(DiffTree.SelectedNode.Text.Substring(DiffTree.SelectedNode.Text.Length - 2)) - 1)

        Dim Item As EXListViewItem = CType(sender, EXListViewItem)

        Dim NewStartBit As UInt16
        Dim NewLength As UInt16
        If Not ReadCANInBits(Item, NewStartBit, NewLength) Then Exit Sub
        m_Cal1.m_CANInputs.Item(index).Name = (Item.SubItems(0).Text)
        m_Cal1.m_CANInputs.Item(index).MessageID = (Item.SubItems(1).Text)
        m_Cal1.m_CANInputs.Item(index).StartBit = NewStartBit
        m_Cal1.m_CANInputs.Item(index).Length = NewLength
        m_Cal1.m_CANInputs.Item(index).IsExtendedID = CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue
        m_Cal1.m_CANInputs.Item(index).IsSigned = CType(Item.SubItems(5), EXBoolListViewSubItem).BoolValue
        m_Cal1.m_CANInputs.Item(index).IsBigEndian = CType(Item.SubItems(6), EXBoolListViewSubItem).BoolValue

        DiffTree.SelectedNode.Checked = False
        m_Cal1Dirty = True
        m_Cal1.UpdateConfig(False)
        UpdateButtonsLabels()
        DiffTreeAfterSelect(sender, New TreeViewEventArgs(DiffTree.SelectedNode))
    End Sub


    ''' <summary>
    ''' Same write as CANInChanged1 but into m_Cal2, and the node is checked so a merge takes
    ''' calibration 2's version.
    ''' </summary>
    Private Sub CANInChanged2(ByVal sender As Object, ByVal e As EventArgs)
        Dim index As Integer = (Integer.Parse(DiffTree.SelectedNode.Text.Substring(DiffTree.SelectedNode.Text.Length - 2)) - 1)

        Dim Item As EXListViewItem = CType(sender, EXListViewItem)

        Dim NewStartBit As UInt16
        Dim NewLength As UInt16
        If Not ReadCANInBits(Item, NewStartBit, NewLength) Then Exit Sub
        m_Cal2.m_CANInputs.Item(index).Name = Item.SubItems(0).Text
        m_Cal2.m_CANInputs.Item(index).MessageID = Item.SubItems(1).Text
        m_Cal2.m_CANInputs.Item(index).StartBit = NewStartBit
        m_Cal2.m_CANInputs.Item(index).Length = NewLength
        m_Cal2.m_CANInputs.Item(index).IsExtendedID = CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue
        m_Cal2.m_CANInputs.Item(index).IsSigned = CType(Item.SubItems(5), EXBoolListViewSubItem).BoolValue
        m_Cal2.m_CANInputs.Item(index).IsBigEndian = CType(Item.SubItems(6), EXBoolListViewSubItem).BoolValue

        DiffTree.SelectedNode.Checked = True
        m_Cal2Dirty = True
        m_Cal2.UpdateConfig(False)
        UpdateButtonsLabels()
        DiffTreeAfterSelect(sender, New TreeViewEventArgs(DiffTree.SelectedNode))
    End Sub


#End Region

#Region "EventHandlers"
#Region "Cal1"

    ''' <summary>
    ''' Passes the new text to UpdateConfigurableFromName and shows the string it returns, so the
    ''' control displays the value calibration 1 now holds. The node is then unchecked so a merge
    ''' keeps calibration 1's value.
    ''' </summary>
    Private Sub HandleChange1(ByVal sender As Object, ByVal e As CfgTxtChangedEventArgs)
        CType(sender, ConfigTxt).ParamValue = m_Cal1.UpdateConfigurableFromName(e.Value, e.ParamName)
        m_Cal1Dirty = True
        UpdateButtonsLabels()
        DiffTree.SelectedNode.Checked = False
    End Sub


    ''' <summary>
    ''' Sends the edited table to calibration 1 as one comma-separated string and redisplays the
    ''' returned values. The string lists cells with the first index varying fastest: for a 2 by 3
    ''' array the order is (0,0), (1,0), (0,1), (1,1), (0,2), (1,2).
    ''' </summary>
    Private Sub HandleInterpChange1(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        Dim strDatArr As String = ""
        Dim strArrRet As String()
        Dim str2DArray As String(,)
        str2DArray = New String(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) {}

        For index As Integer = 0 To (e.Value.GetLength(1) - 1)
            For jndex As Integer = 0 To (e.Value.GetLength(0) - 1)
                strDatArr = (strDatArr + (e.Value.GetValue(jndex, index) + ","))
            Next
        Next

        ' Drops the trailing comma; the table needs at least one cell, since the length minus one
        ' is used.
        strDatArr = strDatArr.Substring(0, (strDatArr.Length - 1))

        ' The returned list is read with the second index varying fastest: item j + i *
        ' GetLength(1) goes to (i, j), so in a 2 by 3 array cell (1,0) takes item 3 and cell (0,1)
        ' takes item 1.
        strArrRet = m_Cal1.UpdateConfigurableFromName(strDatArr, e.ParamName).Split(","c)
        Dim ByteIndex As Integer
        For index As Integer = 0 To (e.Value.GetLength(0) - 1)
            For jndex As Integer = 0 To (e.Value.GetLength(1) - 1)
                ByteIndex = (jndex + (index * e.Value.GetLength(1)))
                str2DArray.SetValue(CType(strArrRet.GetValue(ByteIndex), String), index, jndex)
            Next
        Next

        CType(sender, InterpTable).Values = str2DArray
        m_Cal1Dirty = True
        UpdateButtonsLabels()
        m_Cal1.UpdateConfig(False)
        DiffTree.SelectedNode.Checked = False
    End Sub


    ''' <summary>
    ''' Used for gear maps and 3D maps. Cells are walked with the control's own x and y dimensions,
    ''' x varying fastest, and a Nothing cell becomes an empty entry between commas. After the
    ''' update the control is reloaded with GetValuesStringFromGearMap, not from the returned
    ''' string.
    ''' </summary>
    Public Sub HandleInterpMapChange1(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        Dim strDatArr As String = ""
        Dim str2DArray As String(,)
        str2DArray = New String(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) {}

        For index As Integer = 0 To (CType(sender, InterpTable).yDimension - 1)
            For jndex As Integer = 0 To (CType(sender, InterpTable).xDimension - 1)
                strDatArr = (strDatArr + (CStr(IIf((e.Value(jndex, index) Is Nothing), "", e.Value(jndex, index))) + ","))
            Next
        Next

        strDatArr = strDatArr.Substring(0, (strDatArr.Length - 1))
        strDatArr = m_Cal1.UpdateConfigurableFromName(strDatArr, e.ParamName)

        CType(sender, InterpTable).Values = m_Cal1.GetValuesStringFromGearMap(e.ParamName)
        m_Cal1Dirty = True
        UpdateButtonsLabels()
        m_Cal1.UpdateConfig(False)
        DiffTree.SelectedNode.Checked = False
    End Sub


    ''' <summary>
    ''' Changes a table's divider; UpdateDividerFromName returns -1 on failure, which shows a
    ''' message and changes nothing else here. On success the node is unchecked and the table is
    ''' reloaded from calibration 1 by name with GetInterpValuesFromName.
    ''' </summary>
    Private Sub HandleDPsChange1(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        If (m_Cal1.UpdateDividerFromName(e.Numeric, e.ParamName) <> -1) Then
            m_Cal1.UpdateConfig(False)
            m_Cal1Dirty = True
            DiffTree.SelectedNode.Checked = False
            CType(sender, InterpTable).Values = m_Cal1.GetInterpValuesFromName(e.ParamName)
            UpdateButtonsLabels()
            m_Cal1.UpdateConfig(False)
        Else
            MessageBox.Show("Changing the scale of this table failed")
        End If
    End Sub


#End Region

#Region "Cal2"

    ''' <summary>
    ''' Same as HandleChange1 but for calibration 2; the node is checked so a merge takes
    ''' calibration 2's value.
    ''' </summary>
    Private Sub HandleChange2(ByVal sender As Object, ByVal e As CfgTxtChangedEventArgs)
        CType(sender, ConfigTxt).ParamValue = m_Cal2.UpdateConfigurableFromName(e.Value, e.ParamName)
        DiffTree.SelectedNode.Checked = True
        m_Cal2Dirty = True
        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' Same flatten, update and read-back order as HandleInterpChange1, applied to calibration 2,
    ''' and the node is checked.
    ''' </summary>
    Private Sub HandleInterpChange2(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        Dim strDatArr As String = ""
        Dim strArrRet As String()
        Dim str2DArray As String(,)


        str2DArray = New String(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) {}

        For index As Integer = 0 To (e.Value.GetLength(1) - 1)
            For jndex As Integer = 0 To (e.Value.GetLength(0) - 1)
                strDatArr = (strDatArr + (e.Value.GetValue(jndex, index) + ","))
            Next
        Next

        strDatArr = strDatArr.Substring(0, (strDatArr.Length - 1))

        strArrRet = m_Cal2.UpdateConfigurableFromName(strDatArr, e.ParamName).Split(","c)
        Dim ByteIndex As Integer
        For index As Integer = 0 To (e.Value.GetLength(0) - 1)
            For jndex As Integer = 0 To (e.Value.GetLength(1) - 1)
                ByteIndex = (jndex + (index * e.Value.GetLength(1)))
                str2DArray.SetValue(CType(strArrRet.GetValue(ByteIndex), String), index, jndex)
            Next
        Next

        CType(sender, InterpTable).Values = str2DArray
        DiffTree.SelectedNode.Checked = True
        m_Cal2Dirty = True
        UpdateButtonsLabels()
        m_Cal2.UpdateConfig(False)
    End Sub


    ''' <summary>
    ''' Same as HandleInterpMapChange1 for calibration 2, ending with the node checked.
    ''' </summary>
    Public Sub HandleInterpMapChange2(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        Dim strDatArr As String = ""
        Dim str2DArray As String(,)
        str2DArray = New String(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) {}

        For index As Integer = 0 To (CType(sender, InterpTable).yDimension - 1)
            For jndex As Integer = 0 To (CType(sender, InterpTable).xDimension - 1)
                strDatArr = (strDatArr + (CStr(IIf((e.Value(jndex, index) Is Nothing), "", e.Value(jndex, index))) + ","))
            Next
        Next

        strDatArr = strDatArr.Substring(0, (strDatArr.Length - 1))
        strDatArr = m_Cal2.UpdateConfigurableFromName(strDatArr, e.ParamName)

        CType(sender, InterpTable).Values = m_Cal2.GetValuesStringFromGearMap(e.ParamName)
        m_Cal2Dirty = True
        UpdateButtonsLabels()
        m_Cal2.UpdateConfig(False)
        DiffTree.SelectedNode.Checked = True
    End Sub


    ''' <summary>
    ''' Same divider change as HandleDPsChange1 for calibration 2; success checks the node.
    ''' </summary>
    Private Sub HandleDPsChange2(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        If (m_Cal2.UpdateDividerFromName(e.Numeric, e.ParamName) <> -1) Then
            m_Cal2.UpdateConfig(False)
            CType(sender, InterpTable).Values = m_Cal2.GetInterpValuesFromName(e.ParamName)
            DiffTree.SelectedNode.Checked = True
            m_Cal2Dirty = True
            UpdateButtonsLabels()
            m_Cal2.UpdateConfig(False)
        Else
            MessageBox.Show("Changing the scale of this table failed")
        End If
    End Sub


    ''' <summary>
    ''' Finds calibration 1's Input by name, passes the table to UpdateValues as a comma list in
    ''' first-index-fastest order, then redisplays lInput.Values. If no input has that name nothing
    ''' changes and the node keeps its check mark.
    ''' </summary>
    Private Sub HandleInputChange1(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        Dim strDatArr As String = ""
        Dim str2DArray As String(,)

        str2DArray = New String(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) {}
        For Each lInput As Input In m_Cal1.m_Inputs
            If lInput.Name = e.ParamName Then
                For index As Integer = 0 To (e.Value.GetLength(1) - 1)
                    For jndex As Integer = 0 To (e.Value.GetLength(0) - 1)
                        strDatArr = (strDatArr + (e.Value.GetValue(jndex, index) + ","))
                    Next
                Next

                strDatArr = strDatArr.Substring(0, (strDatArr.Length - 1))
                lInput.UpdateValues(strDatArr)

                CType(sender, InterpTable).Values = lInput.Values
                m_Cal1.UpdateConfig(False)
                m_Cal1Dirty = True
                UpdateButtonsLabels()
                m_Cal1.UpdateConfig(False)
                DiffTree.SelectedNode.Checked = False
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup for calibration 2, but the control is refilled from the string it sent, not from
    ''' lInput.Values, and the node is checked.
    ''' </summary>
    Private Sub HandleInputChange2(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        Dim strDatArr As String = ""
        Dim strArrRet As String()
        Dim str2DArray As String(,)

        str2DArray = New String(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) {}
        For Each lInput As Input In m_Cal2.m_Inputs
            If lInput.Name = e.ParamName Then
                For index As Integer = 0 To (e.Value.GetLength(1) - 1)
                    For jndex As Integer = 0 To (e.Value.GetLength(0) - 1)
                        strDatArr = (strDatArr + (e.Value.GetValue(jndex, index) + ","))
                    Next
                Next

                strDatArr = strDatArr.Substring(0, (strDatArr.Length - 1))
                lInput.UpdateValues(strDatArr)

                strArrRet = strDatArr.Split(","c)
                Dim ByteIndex As Integer
                For index As Integer = 0 To (e.Value.GetLength(0) - 1)
                    For jndex As Integer = 0 To (e.Value.GetLength(1) - 1)
                        ' The read uses index + jndex * GetLength(0), the same first-index-fastest
                        ' order used to build the string, so each cell gets its own text back: in
                        ' a 2 by 3 array cell (1,2) is item 5 both ways.
                        ByteIndex = (index + (jndex * e.Value.GetLength(0)))
                        str2DArray.SetValue(CType(strArrRet.GetValue(ByteIndex), String), index, jndex)
                    Next
                Next

                CType(sender, InterpTable).Values = str2DArray
                m_Cal2.UpdateConfig(False)
                DiffTree.SelectedNode.Checked = True
                m_Cal2Dirty = True
                UpdateButtonsLabels()
                m_Cal2.UpdateConfig(False)
                Exit Sub
            End If
        Next
    End Sub


    ''' <summary>
    ''' Maps the chosen decimal places to an input divider, 0 to 1, 1 to 10, 2 to 100, 3 to 1000,
    ''' anything else 1, then calls CheckInputLinkGains with that input. DiffTreeAfterSelect then
    ''' rebuilds the panels, where the divider ranges in GetNonCalPopulatedControl pick the new y
    ''' format.
    ''' </summary>
    Private Sub HandleDPsInput1(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        For Each lInput As Input In m_Cal1.m_Inputs
            If (lInput.Name Is e.ParamName) Then
                Select Case (e.Numeric)
                    Case 0
                        lInput.Divider = 1US
                        Exit Select
                    Case 1
                        lInput.Divider = 10US
                        Exit Select
                    Case 2
                        lInput.Divider = 100US
                        Exit Select
                    Case 3
                        lInput.Divider = 1000US
                        Exit Select
                    Case Else
                        lInput.Divider = 1US
                        Exit Select
                End Select

                CType(sender, InterpTable).Values = lInput.Values
                m_Cal1.CheckInputLinkGains(lInput)
                Exit For
            End If
        Next

        ' These steps run whether or not an input name matched.
        m_Cal1.UpdateConfig(False)
        DiffTree.SelectedNode.Checked = False
        m_Cal1Dirty = True
        UpdateButtonsLabels()
        m_Cal1.UpdateConfig(False)
        DiffTreeAfterSelect(sender, New TreeViewEventArgs(DiffTree.SelectedNode))
    End Sub

    ''' <summary>
    ''' Same divider mapping for calibration 2's inputs, ending with the node checked.
    ''' </summary>
    Private Sub HandleDPsInput2(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
        For Each lInput As Input In m_Cal2.m_Inputs
            If (lInput.Name Is e.ParamName) Then
                Select Case (e.Numeric)
                    Case 0
                        lInput.Divider = 1US
                        Exit Select
                    Case 1
                        lInput.Divider = 10US
                        Exit Select
                    Case 2
                        lInput.Divider = 100US
                        Exit Select
                    Case 3
                        lInput.Divider = 1000US
                        Exit Select
                    Case Else
                        lInput.Divider = 1US
                        Exit Select
                End Select

                CType(sender, InterpTable).Values = lInput.Values
                m_Cal2.CheckInputLinkGains(lInput)
                Exit For
            End If
        Next

        m_Cal2.UpdateConfig(False)
        DiffTree.SelectedNode.Checked = True
        m_Cal2Dirty = True
        UpdateButtonsLabels()
        m_Cal2.UpdateConfig(False)
        DiffTreeAfterSelect(sender, New TreeViewEventArgs(DiffTree.SelectedNode))
    End Sub


    ''' <summary>
    ''' Applies the edited logger row to calibration 1 through LoggerItemUpdated, then unchecks the
    ''' node and marks calibration 1 dirty.
    ''' </summary>
    Private Sub LoggerItemUpdated1(ByVal sender As Object, ByVal e As EventArgs)
        LoggerItemUpdated(m_Cal1, sender)
        DiffTree.SelectedNode.Checked = False
        m_Cal1Dirty = True
        UpdateButtonsLabels()
        m_Cal1.UpdateConfig(False)
    End Sub


    ''' <summary>
    ''' Applies the row to calibration 2 and checks the node, so a merge takes this channel from
    ''' calibration 2.
    ''' </summary>
    Private Sub LoggerItemUpdated2(ByVal sender As Object, ByVal e As EventArgs)
        LoggerItemUpdated(m_Cal2, sender)
        DiffTree.SelectedNode.Checked = True
        m_Cal2Dirty = True
        UpdateButtonsLabels()
        m_Cal2.UpdateConfig(False)
    End Sub


    ''' <summary>
    ''' Finds the channel for an edited row by position: LineNo counts channels from 1, and the row
    ''' text must read Channel followed by that number in two digits. A source of None resets the
    ''' channel; a variable name sets source, name, flags and trigger limits scaled by the source
    ''' gain. Any exception is logged and the row edit undone.
    ''' </summary>
    Private Sub LoggerItemUpdated(ByVal Cal As FlashConfig, ByVal ExObj As Object)
        Dim LineNo As Integer = (1)
        Try
            For Each logchan As LoggerChannels In Cal.m_LoggerChans
                Dim curUnit As String
                Dim curGainFactor As Single
                ' The unit and gain found here belong to the channel's current source; the matched
                ' branch below looks them up again for the newly chosen source.
                For Each var As Variable In Cal.GetVariables()
                    If var.VarAddr = logchan.Source Then
                        curUnit = Cal.GetSourceUnit(var.Name, True)
                        curGainFactor = Cal.GetSourceGain(var.Name, True)

                        If curUnit = "" Then curUnit = " "
                    End If
                Next

                If (TypeOf ExObj Is EXListViewItem) Then

                    Dim Item As EXListViewItem = CType(ExObj, EXListViewItem)
                    ' Only the row whose label matches this channel's position is processed; other
                    ' channels are passed over.
                    If ("Channel " & LineNo.ToString("D2")) = Item.Text Then
                        If Item.SubItems(2).Text = "None" Then
                            'remove from list
                            logchan.Source = 0
                            logchan.SourceName = Cal.GetSourceNameFromAddress(logchan.Source)
                            ' The reset name uses LineNo without padding: channel 3 is named
                            ' Channel 3 while its row label reads Channel 03.
                            logchan.Name = "Channel " & LineNo
                            Item.SubItems(1).Text = "Channel " & LineNo
                            logchan.Trigger = False
                            logchan.Burst = False
                            CType(Item.SubItems(3), EXBoolListViewSubItem).BoolValue = False
                            logchan.TriggerMin = 0
                            logchan.TriggerMax = 0
                            ' Before header 12 there is no Burst column, so min and max are
                            ' SubItems 4 and 5; from 12 on, 4 is Burst and the limits move to 5
                            ' and 6.
                            If Cal.HeaderVersion < 12 Then
                                Item.SubItems(4).Text = "0" ' min
                                Item.SubItems(5).Text = "0" ' max
                            Else
                                CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue = False ' burst
                                Item.SubItems(5).Text = "0" ' min
                                Item.SubItems(6).Text = "0" ' max
                            End If
                        Else
                            For Each var As Variable In Cal.GetVariables()
                                If var.Name = Item.SubItems(2).Text Then
                                    'just calibrated so can have changed, update local class
                                    logchan.Source = var.VarAddr
                                    logchan.SourceName = Cal.GetSourceNameFromAddress(logchan.Source)
                                    logchan.Name = Item.SubItems(1).Text
                                    logchan.Trigger = CType(Item.SubItems(3), EXBoolListViewSubItem).BoolValue
                                    Dim index As Integer
                                    If Cal.HeaderVersion < 12 Then
                                        index = 4
                                    Else
                                        logchan.Burst = CType(Item.SubItems(4), EXBoolListViewSubItem).BoolValue
                                        index = 5
                                    End If


                                    Dim TriggerMin As Double
                                    Dim TriggerMax As Double
                                    ' Only the text before the first space is parsed, dropping the
                                    ' unit: 25.0 V gives 25.0. Text without a space is parsed
                                    ' whole.
                                    If Item.SubItems(index).Text.IndexOf(" "c) <> -1 Then
                                        TriggerMin = Double.Parse(Item.SubItems(index).Text.Substring(0, Item.SubItems(index).Text.IndexOf(" "c)))
                                    Else
                                        TriggerMin = Double.Parse(Item.SubItems(index).Text)
                                    End If
                                    If Item.SubItems(index + 1).Text.IndexOf(" "c) <> -1 Then
                                        TriggerMax = Double.Parse(Item.SubItems(index + 1).Text.Substring(0, Item.SubItems(index + 1).Text.IndexOf(" "c)))
                                    Else
                                        TriggerMax = Double.Parse(Item.SubItems(index + 1).Text)
                                    End If

                                    curUnit = Cal.GetSourceUnit(var.Name, True)
                                    curGainFactor = Cal.GetSourceGain(var.Name, True)

                                    Dim strPre As String = ""
                                    ' Limits are stored multiplied by the gain: 25.0 with gain 10
                                    ' becomes 250 and is shown again as 250 / 10 = 25.0 with one
                                    ' decimal. Any other gain stores the typed value as is and
                                    ' formats it with an empty format string.
                                    Select Case curGainFactor
                                        Case 1
                                            strPre = "F0"
                                        Case 10
                                            TriggerMin *= 10
                                            TriggerMax *= 10
                                            strPre = "F1"
                                        Case 100
                                            TriggerMin *= 100
                                            TriggerMax *= 100
                                            strPre = "F2"
                                        Case 1000
                                            TriggerMin *= 1000
                                            TriggerMax *= 1000
                                            strPre = "F3"
                                        Case Else
                                            curGainFactor = 1.0F
                                    End Select

                                    ' CInt rounds to the nearest integer with halves going to the
                                    ' even neighbour, so 2.5 stores 2 and 3.5 stores 4.
                                    logchan.TriggerMin = CInt(TriggerMin)
                                    logchan.TriggerMax = CInt(TriggerMax)
                                    logchan.SourceType = CType(var.Type, UInt16)

                                    Item.SubItems(index).Text = ((logchan.TriggerMin / curGainFactor).ToString(strPre) & " " & curUnit)
                                    Item.SubItems(index + 1).Text = (logchan.TriggerMax / curGainFactor).ToString(strPre) & " " & curUnit
                                    Exit For
                                End If
                            Next
                        End If
                        ' Stops at the matching channel, so later channels are left untouched.
                        Exit For
                    End If
                End If
                LineNo += 1
            Next

            Cal.UpdateConfig(False)
            UpdateButtonsLabels()
            m_Cal1.UpdateConfig(False)
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            CType(CType(ExObj, EXListViewItem).ListView, EXListView).Undo()
        End Try
    End Sub


    ''' <summary>
    ''' Applies an Input row edit or error-action change to calibration 1, then unchecks the node.
    ''' </summary>
    Private Sub InputSrcItemUpdated1(ByVal sender As Object, ByVal e As EventArgs)
        InputSrcUpdated(m_Cal1, sender)
        m_Cal1Dirty = True
        DiffTree.SelectedNode.Checked = False
        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' Applies the change to calibration 2 and checks the node so a merge takes this input from
    ''' calibration 2.
    ''' </summary>
    Private Sub InputSrcItemUpdated2(ByVal sender As Object, ByVal e As EventArgs)
        InputSrcUpdated(m_Cal2, sender)
        DiffTree.SelectedNode.Checked = True
        m_Cal2Dirty = True
    End Sub


    ''' <summary>
    ''' Handles two kinds of sender: an edited row, matched to an Input by the name in its first
    ''' column, or the ErrType combo, matched through the first row of its parent list. Column
    ''' positions follow the layout built in GetNonCalPopulatedControl, shifted by two after Default
    ''' when the product name adds the alarm columns.
    ''' </summary>
    Private Sub InputSrcUpdated(ByVal Cal As FlashConfig, ByVal ExObj As Object)
        For Each lInput As Input In Cal.m_Inputs

            If (TypeOf ExObj Is EXListViewItem) Then
                Dim Item As EXListViewItem = CType(ExObj, EXListViewItem)


                If lInput.Name <> Item.Text Then
                    Continue For
                End If

                ' The unit is read from the source before it changes, because the fail limit cells
                ' still carry the old unit. An empty unit becomes a space so Replace removes the
                ' separator: 120 kPa minus kPa leaves 120 with a trailing space, which
                ' Integer.Parse accepts.
                Dim curUnit As String = Cal.GetSourceUnit(Cal.GetSourceNameFromAddress(lInput.Source), False)
                curUnit = CType(IIf((curUnit.Length = 0), " ", curUnit), String)
                lInput.Source = Cal.GetSourceAddressFromName(Item.SubItems(1).Text)
                lInput.SourceName = Cal.GetSourceNameFromAddress(lInput.Source)
                lInput.AliasName = Item.SubItems(2).Text
                ' CANTimeoutPos becomes a single bit for the first CAN input whose data address
                ' equals the new source: index 3 gives 8. With no match it stays 0.
                lInput.CANTimeoutPos = 0US

                For index As Integer = 0 To (Cal.m_CANInputs.Count - 1)
                    If Cal.m_CANInputs.Item(index).m_CANInput.DataAddr = lInput.Source Then
                        lInput.CANTimeoutPos = CType((1 << index), UInt16)
                        Exit For
                    End If
                Next

                ' The old units strip the suffix from the default and alarm cells before the new
                ' units are stored; an empty old unit becomes a space, matching the value, space,
                ' unit layout of those cells.
                Dim OldUnit As String = IIf((lInput.Units IsNot Nothing), lInput.Units, "").ToString()
                If Cal.ProductName.ToLower().Contains("ddu") Then
                    lInput.Units = Item.SubItems(10).Text
                Else
                    lInput.Units = Item.SubItems(8).Text
                End If
                If OldUnit.Length = 0 Then
                    OldUnit = " " ' handle empty units
                End If
                If Cal.ProductName.ToLower().Contains("ddu") Then
                    lInput.AlarmMin = Item.SubItems(8).Text.Replace(OldUnit, "")
                    lInput.AlarmMax = (Item.SubItems(9).Text.Replace(OldUnit, ""))
                    lInput.DefaultValue = (Item.SubItems(7).Text.Replace(OldUnit, ""))
                Else
                    lInput.DefaultValue = (Item.SubItems(7).Text.Replace(OldUnit, ""))
                End If
                lInput.ErrorMin = Integer.Parse(Item.SubItems(4).Text.Replace(curUnit, ""))
                lInput.ErrorMax = Integer.Parse(Item.SubItems(5).Text.Replace(curUnit, ""))
                Dim d As Double
                If Cal.ProductName.ToLower().Contains("ddu") Then
                    d = Double.Parse(Item.SubItems(11).Text)
                Else
                    d = Double.Parse(Item.SubItems(9).Text)
                End If
                ' The filter is clamped to 0.01 through 1 and stored in 128ths: 0.5 stores 64, 1
                ' stores 128, and 0.01 gives 1.28, stored as 1 and shown back as 0.01.
                If d > 1 Then d = 1
                If d <= 0.01 Then d = 0.01
                lInput.Filter = CUShort(d * 128)
                If Cal.ProductName.ToLower().Contains("ddu") Then
                    Item.SubItems(11).Text = (lInput.Filter / 128).ToString("F2")
                Else
                    Item.SubItems(9).Text = (lInput.Filter / 128).ToString("F2")
                End If

                ' Limits are redisplayed with the unit of the new source.
                Item.SubItems(4).Text = lInput.ErrorMin.ToString() + " " + Cal.GetSourceUnit(Cal.GetSourceNameFromAddress(lInput.Source), False)
                Item.SubItems(5).Text = lInput.ErrorMax.ToString() + " " + Cal.GetSourceUnit(Cal.GetSourceNameFromAddress(lInput.Source), False)

                If Cal.ProductName.ToLower().Contains("ddu") Then
                    Item.SubItems(7).Text = lInput.DefaultValue + " " + lInput.Units
                    Item.SubItems(8).Text = lInput.AlarmMin + " " + lInput.Units
                    Item.SubItems(9).Text = lInput.AlarmMax + " " + lInput.Units
                Else
                    Item.SubItems(7).Text = lInput.DefaultValue + " " + lInput.Units
                End If
                UpdateButtonsLabels()
                Cal.UpdateConfig(False)
                Exit Sub
            ElseIf (TypeOf ExObj Is EXComboBox) Then
                Dim CmbObj As EXComboBox = CType(ExObj, EXComboBox)

                ' SelectedIndex 0, 1 or 2 becomes ErrorType directly, following the None, Warn,
                ' Halt order of the combo's items.
                If (CmbObj.Name = "ErrType") Then
                    If (CType(CmbObj.Parent, EXListView).Items(0).Text = lInput.Name()) Then
                        lInput.ErrorType = CUShort(CmbObj.SelectedIndex)
                        Cal.UpdateConfig(False)
                        UpdateButtonsLabels()
                        Exit For
                    End If
                End If
            End If

        Next
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Rebuilds both split panels for the selected node; folders, having no parent, get nothing.
    ''' Calibration children go through GetParamFromName and GetPopulatedControl, CAN Rx, CAN Tx and
    ''' logger children use the two-digit index at the end of the node name, and Inputs are found by
    ''' name in each calibration. Several edit handlers call this to redraw after a change.
    ''' </summary>
    Public Sub DiffTreeAfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        DiffCtrlSplit.Panel1.Controls.Clear()
        DiffCtrlSplit.Panel2.Controls.Clear()

        If e.Node.Parent IsNot Nothing Then
            ' Contains is case-sensitive, so among the folder texts only Calibration contains Cal;
            ' the CAN folders start with upper-case CAN.
            If e.Node.Parent.Text.Contains("Cal") Then
                Dim oCal1Item As Object = m_Cal1.GetParamFromName(e.Node.Name)
                Dim oCal1Ctrl As Control = Nothing
                Dim oCal2Item As Object = m_Cal2.GetParamFromName(e.Node.Name)
                Dim oCal2Ctrl As Control = Nothing

                GetPopulatedControl(oCal1Item, m_Cal1, oCal1Ctrl)
                GetPopulatedControl(oCal2Item, m_Cal2, oCal2Ctrl)

                DiffCtrlSplit.Panel1.Controls.Add(oCal1Ctrl)
                DiffCtrlSplit.Panel2.Controls.Add(oCal2Ctrl)
            Else

                ' The CAN tests look at the node's own name, while the Inputs and Logger tests
                ' look at the parent folder's text.
                If e.Node.Name.Contains("CAN Rx") Then
                    ' A name ending 07 gives 7, and the collections are read at index 6; the same
                    ' index is used in both calibrations.
                    Dim index As Integer = Integer.Parse(e.Node.Name.Substring(e.Node.Name.Length - 2, 2))
                    Dim CanIn As CANInput = m_Cal1.m_CANInputs.Item(index - 1)
                    Dim Cal1canCtrl As Control = (DiffCtrlSplit.Panel1)
                    GetNonCalPopulatedControl(CanIn, m_Cal1, Cal1canCtrl)
                    Dim CanIn2 As CANInput = m_Cal2.m_CANInputs.Item(index - 1)
                    Dim Cal2canCtrl As Control = (DiffCtrlSplit.Panel2)
                    GetNonCalPopulatedControl(CanIn2, m_Cal2, Cal2canCtrl)
                ElseIf e.Node.Name.Contains("CAN Tx") Then
                    Dim index As Integer = Integer.Parse(e.Node.Name.Substring(e.Node.Name.Length - 2, 2))
                    Dim CanOut As CANOutput = m_Cal1.m_CANOutputs.Item(index - 1)
                    Dim Cal1canCtrl As Control = (DiffCtrlSplit.Panel1)
                    GetNonCalPopulatedControl(CanOut, m_Cal1, Cal1canCtrl)
                    Dim CanOut2 As CANOutput = m_Cal2.m_CANOutputs.Item(index - 1)
                    Dim Cal2canCtrl As Control = (DiffCtrlSplit.Panel2)
                    GetNonCalPopulatedControl(CanOut2, m_Cal2, Cal2canCtrl)
                ElseIf e.Node.Parent.Text.Contains("Inputs") Then

                    ' The input is looked up separately in each calibration; one without that name
                    ' leaves its panel holding only the header label.
                    For LoopCnt As Integer = 0 To (m_Cal1.m_Inputs.Count - 1)
                        If m_Cal1.m_Inputs.Item(LoopCnt).Name = e.Node.Name Then
                            Dim Input As Input = m_Cal1.m_Inputs.Item(LoopCnt)
                            Dim Cal1InputCtrl As Control = (DiffCtrlSplit.Panel1)
                            GetNonCalPopulatedControl(Input, m_Cal1, Cal1InputCtrl)
                            Exit For
                        End If
                    Next

                    For LoopCnt As Integer = 0 To (m_Cal2.m_Inputs.Count - 1)
                        If m_Cal2.m_Inputs.Item(LoopCnt).Name = e.Node.Name Then
                            Dim Input As Input = m_Cal2.m_Inputs.Item(LoopCnt)
                            Dim Cal2InputCtrl As Control = (DiffCtrlSplit.Panel2)
                            GetNonCalPopulatedControl(Input, m_Cal2, Cal2InputCtrl)
                            Exit For
                        End If
                    Next
                ElseIf e.Node.Parent.Text.Contains("Logger") Then
                    Dim index As Integer = Integer.Parse(e.Node.Name.Substring(e.Node.Name.Length - 2, 2))
                    Dim LogChan As LoggerChannels = m_Cal1.m_LoggerChans.Item(index - 1)
                    Dim Cal1LoggerCtrl As Control = (DiffCtrlSplit.Panel1)
                    GetNonCalPopulatedControl(LogChan, m_Cal1, Cal1LoggerCtrl)

                    Dim LogChan2 As LoggerChannels = m_Cal2.m_LoggerChans.Item(index - 1)
                    Dim Cal2LoggerCtrl As Control = (DiffCtrlSplit.Panel2)
                    GetNonCalPopulatedControl(LogChan2, m_Cal2, Cal2LoggerCtrl)
                End If
            End If

            ' Local labels with the calibration name, a Live suffix for calibration 1 when
            ' m_IsLive is set and an asterisk when dirty; inside this method they hide the
            ' status-strip fields of the same names.
            Dim Cal1Lbl As Label = New Label()
            Dim Cal2Lbl As Label = New Label()
            If m_IsLive Then
                Cal1Lbl.Text = (m_Cal1.ConfigName + " (Live)" + CType(IIf(m_Cal1Dirty, "*", ""), String))
            Else
                Cal1Lbl.Text = (m_Cal1.ConfigName + CType(IIf(m_Cal1Dirty, "*", ""), String))
            End If
            Cal2Lbl.Text = (m_Cal2.ConfigName + CType(IIf(m_Cal2Dirty, "*", ""), String))
            Cal1Lbl.Dock = DockStyle.Top
            Cal2Lbl.Dock = DockStyle.Top
            DiffCtrlSplit.Panel1.Controls.Add(Cal1Lbl)
            DiffCtrlSplit.Panel2.Controls.Add(Cal2Lbl)
            UpdateButtonsLabels()
        End If
    End Sub


    ''' <summary>
    ''' Saves calibration 1 under a name chosen in a dialog that suggests its config name. Failures
    ''' are logged and reported in a message box; the dirty flag stays set after a save.
    ''' </summary>
    Public Sub ToolStripButton1Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dlgSave As SaveFileDialog = (New SaveFileDialog())
        Try
            dlgSave.Filter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
            dlgSave.OverwritePrompt = True
            dlgSave.FileName = m_Cal1.ConfigName
            If (dlgSave.ShowDialog = DialogResult.OK) Then
                m_Cal1.SaveConfig(dlgSave.FileName)
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            MessageBox.Show("Failed to save calibraton", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same save path for calibration 2, suggesting its config name.
    ''' </summary>
    Public Sub ToolStripButton2Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dlgSave As SaveFileDialog = (New SaveFileDialog())
        Try
            dlgSave.Filter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
            dlgSave.OverwritePrompt = True
            dlgSave.FileName = m_Cal2.ConfigName
            If (dlgSave.ShowDialog = DialogResult.OK) Then
                m_Cal2.SaveConfig(dlgSave.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show("Failed to save calibraton", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' When the form was created without calibrations, asks for two files with CalCompareLoad,
    ''' loads each as a FlashConfig and builds the tree; cancelling closes the form. The apply
    ''' commands are disabled in this mode, leaving Save merge as the way to write a merge. The
    ''' splitters are laid out last in both cases.
    ''' </summary>
    Public Sub CalCompareShown(sender As Object, e As EventArgs)
        If Not m_CalsLoaded Then
            'No calibrations loaded from other than diff between live and file
            applyAndExitToolStripMenuItem.Enabled = False
            ApplyMergeCmd.Enabled = False
            Dim dlgLoad As New CalCompareLoad
            If dlgLoad.ShowDialog() = Windows.Forms.DialogResult.OK Then
                m_Cal1 = New FlashConfig(dlgLoad.Cal1FileName, Me)
                m_Cal2 = New FlashConfig(dlgLoad.Cal2FileName, Me)

                LoadDiffTrees(m_Cal1, m_Cal2)
            Else
                Close()
            End If
        End If
        CalCompareResizeEnd(sender, e)
    End Sub

    ''' <summary>
    ''' The tree area gets a quarter of the main height and each editor panel half of its own split;
    ''' integer division, so a height of 803 gives 200.
    ''' </summary>
    Public Sub CalCompareResizeEnd(sender As Object, e As EventArgs)
        DiffMainSplit.SplitterDistance = DiffMainSplit.Height \ 4
        DiffCtrlSplit.SplitterDistance = DiffCtrlSplit.Height \ 2
    End Sub

    Public Sub CalCompareFormClosing(sender As Object, e As FormClosingEventArgs)
    End Sub


    ''' <summary>
    ''' Clearing every mark makes NodeCount equal to the number of nodes, so a merge is flagged and
    ''' every item keeps calibration 1's value.
    ''' </summary>
    Public Sub DeselectAllToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        NodeDeChecker(DiffTree.Nodes)
        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' Re-checks every node, so NodeCount drops to zero and the merge flag clears.
    ''' </summary>
    Public Sub SelectAllToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        NodeChecker(DiffTree.Nodes)
        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' After clearing everything the selected node is checked again: for a folder, AfterCheck then
    ''' checks its children; for a leaf, it also checks the parent. A selected node is required.
    ''' </summary>
    Public Sub DeselectOthersToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        NodeDeChecker(DiffTree.Nodes)
        DiffTree.SelectedNode.Checked = True
        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' A right-click selects the node under the cursor, so context menu commands such as Deselect
    ''' others act on that node.
    ''' </summary>
    Public Sub DiffTreeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs)
        If e.Button = MouseButtons.Right Then
            DiffTree.SelectedNode = e.Node
        End If

        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' Keeps folder and child marks consistent. A folder passes its state to every child. Checking
    ''' a child also checks its folder, with the handler detached around that assignment so the
    ''' folder's own AfterCheck does not run and check all its other children. Unchecking a child
    ''' leaves the folder checked; MergeCal handles such partly checked folders.
    ''' </summary>
    Public Sub DiffTreeAfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        If e.Node.Nodes.Count <> 0 Then
            For Each orNode As TreeNode In e.Node.Nodes
                orNode.Checked = e.Node.Checked
            Next

        ElseIf e.Node.Checked AndAlso Not e.Node.Parent.Checked Then
            RemoveHandler DiffTree.AfterCheck, AddressOf DiffTreeAfterCheck
            e.Node.Parent.Checked = True
            AddHandler DiffTree.AfterCheck, AddressOf DiffTreeAfterCheck
        End If

        UpdateButtonsLabels()
    End Sub


    ''' <summary>
    ''' Counts unchecked nodes in the top two levels, folders included. Two folders with three
    ''' children each and one child unchecked give 8 nodes, 7 checked, result 1. Zero means every
    ''' item is taken from calibration 2.
    ''' </summary>
    Private Function NodeCount() As Integer
        Dim allCtrCnt As Integer
        Dim chkCtrCnt As Integer
        For Each orNode As TreeNode In DiffTree.Nodes
            allCtrCnt += 1
            For Each InNode As TreeNode In orNode.Nodes
                allCtrCnt += 1
            Next
        Next
        For Each orNode As TreeNode In DiffTree.Nodes
            If orNode.Checked Then chkCtrCnt += 1
            For Each InNode As TreeNode In orNode.Nodes
                If InNode.Checked Then chkCtrCnt += 1
            Next
        Next
        NodeCount = (allCtrCnt - chkCtrCnt)
    End Function


    ''' <summary>
    ''' With nothing unchecked, OutputCal becomes calibration 2 as it is and the dialog closes with
    ''' OK. Otherwise the user confirms, picks a file, and the merge is built on calibration 1,
    ''' saved and returned as OutputCal. The last folder used is kept through GetSetting and
    ''' SaveSetting.
    ''' </summary>
    Public Sub ApplyMergeCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        If NodeCount() <> 0 Then
            If IxbedorMessageFrm.Show(Me, "Merging Calibration", "You must create a new name for this merged calibration", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = System.Windows.Forms.DialogResult.Yes Then
                Dim fileDisplay As New SaveFileDialog

                fileDisplay.Filter = "Ixbedor Calibration files (*.sic)|*.sic"
                fileDisplay.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
                If fileDisplay.ShowDialog() = DialogResult.OK Then
                    'Save settings
                    SaveSetting("ZalvaTia", "Directories", "CalDir", System.IO.Path.GetDirectoryName(fileDisplay.FileName))
                    Dim MergeList As New List(Of Object)
                    ' OutputCal is the same object as m_Cal1, so the rename and the merge change
                    ' the left-hand calibration itself.
                    m_OutputCal = m_Cal1
                    ' Names longer than 12 characters are cut to their first 11; names of 12 or
                    ' fewer are kept. A 13-character name becomes 11 characters, a 12-character
                    ' one stays 12.
                    m_OutputCal.ConfigName = System.IO.Path.GetFileNameWithoutExtension(fileDisplay.FileName).Substring(0, CInt(IIf(System.IO.Path.GetFileNameWithoutExtension(fileDisplay.FileName).Length > 12, 11, System.IO.Path.GetFileNameWithoutExtension(fileDisplay.FileName).Length)))
                    ' The header goes in first, ahead of the items MergeCal adds, and
                    ' UpdateFromPartialCfg receives the whole list.
                    MergeList.Add(m_OutputCal.m_Hdr)


                    MergeCal(MergeList)

                    m_OutputCal.UpdateFromPartialCfg(MergeList)

                    m_OutputCal.SaveConfig(fileDisplay.FileName)
                    ' Setting DialogResult on a modally shown form closes it and hands the result
                    ' to the caller.
                    DialogResult = DialogResult.OK
                End If
            End If
        Else
            ' With every node checked, calibration 2 is returned unchanged and nothing is saved
            ' here.
            m_OutputCal = m_Cal2
            DialogResult = DialogResult.OK
        End If
    End Sub


    ''' <summary>
    ''' Adds calibration 2 items to MergeList only under checked folders; an unchecked folder adds
    ''' nothing. Inputs and Calibration add only checked children, found by name. CAN Rx, CAN Tx and
    ''' Logger add one entry for every index of calibration 2's collection: calibration 2's item
    ''' when a checked child has that index, otherwise calibration 1's, including indexes with no
    ''' child.
    ''' </summary>
    Private Sub MergeCal(ByVal MergeList As List(Of Object))
        For Each MyNode As TreeNode In DiffTree.Nodes
            If MyNode.Checked Then
                If MyNode.Text.Contains("Input") Then
                    For Each InNode As TreeNode In MyNode.Nodes
                        If InNode.Checked Then
                            For Each fInput As Input In m_Cal2.m_Inputs
                                If fInput.Name = InNode.Name Then
                                    MergeList.Add(fInput)
                                    Exit For
                                End If
                            Next
                        End If

                    Next
                ElseIf MyNode.Text.Contains("Calibration") Then

                    ' Each checked name is searched in every typed collection, so a name present
                    ' in more than one collection adds several items.
                    For Each InNode As TreeNode In MyNode.Nodes
                        If InNode.Checked Then
                            ' Only the first match in each of the three scalar collections is
                            ' added.
                            For Each config8 As Configureable8Bit In m_Cal2.m_Confs8bit
                                If config8.Name = InNode.Name Then
                                    MergeList.Add(config8)
                                    Exit For
                                End If
                            Next
                            For Each config16 As Configureable16Bit In m_Cal2.m_Confs16bit
                                If config16.Name = InNode.Name Then
                                    MergeList.Add(config16)
                                    Exit For
                                End If
                            Next
                            For Each config32 As Configureable32Bit In m_Cal2.m_Confs32bit
                                If config32.Name = InNode.Name Then
                                    MergeList.Add(config32)
                                    Exit For
                                End If
                            Next
                            ' Unlike the three loops above, the float, table, gear table, gear map
                            ' and 3D map loops do not stop at the first match. Every item with that
                            ' name is added.
                            For Each configFloat As ConfigureableFloat In m_Cal2.m_ConfsFloat
                                If configFloat.Name = InNode.Name Then
                                    MergeList.Add(configFloat)
                                End If
                            Next
                            For Each interpTbl As InterpolationTable In m_Cal2.m_InterpTables
                                If interpTbl.Name = InNode.Name Then
                                    MergeList.Add(interpTbl)
                                End If
                            Next
                            For Each gearTbl As GearTable In m_Cal2.m_GearTables
                                If gearTbl.Name = InNode.Name Then
                                    MergeList.Add(gearTbl)
                                End If
                            Next

                            For Each gearmap As GearMap In m_Cal2.m_GearMaps

                                If gearmap.Name = InNode.Name Then
                                    MergeList.Add(gearmap)
                                End If
                            Next
                            For Each map3d As _3DMap In m_Cal2.m_3DMaps
                                If map3d.Name = InNode.Name Then
                                    MergeList.Add(map3d)
                                End If
                            Next

                        End If
                    Next
                ElseIf MyNode.Text.Contains("CAN Rx") Then

                    ' The loop runs over calibration 2's count and reads calibration 1 at the same
                    ' index, so both need at least that many CAN inputs.
                    For LoopCnt As Integer = 0 To (m_Cal2.m_CANInputs.Count - 1)
                        Dim Found As Boolean = False
                        For Each InNode As TreeNode In MyNode.Nodes
                            ' The index comes from the last two characters of the child's name: 05
                            ' gives index 4.
                            Dim index As Integer = (Integer.Parse(InNode.Name.Substring(InNode.Name.Length - 2)) - 1)
                            If (index = LoopCnt) Then
                                Found = True
                                If InNode.Checked Then
                                    MergeList.Add(m_Cal2.m_CANInputs.Item(LoopCnt))
                                    Exit For
                                Else
                                    MergeList.Add(m_Cal1.m_CANInputs.Item(LoopCnt))
                                    Exit For
                                End If
                            End If
                        Next
                        If Not Found Then
                            MergeList.Add(m_Cal1.m_CANInputs.Item(LoopCnt))
                        End If
                    Next
                ElseIf MyNode.Text.Contains("CAN Tx") Then
                    ' Same per-index choice for CAN outputs, with a checked child selecting
                    ' calibration 2's message.
                    For LoopCnt As Integer = 0 To (m_Cal2.m_CANOutputs.Count - 1)
                        Dim Found As Boolean = False
                        For Each InNode As TreeNode In MyNode.Nodes
                            Dim index As Integer = (Integer.Parse(InNode.Name.Substring(InNode.Name.Length - 2)) - 1)
                            If (index = LoopCnt) Then
                                Found = True
                                If InNode.Checked Then
                                    MergeList.Add(m_Cal2.m_CANOutputs.Item(LoopCnt))
                                    Exit For
                                Else
                                    MergeList.Add(m_Cal1.m_CANOutputs.Item(LoopCnt))
                                    Exit For
                                End If
                            End If
                        Next
                        If Not Found Then
                            MergeList.Add(m_Cal1.m_CANOutputs.Item(LoopCnt))
                        End If
                    Next
                ElseIf MyNode.Text.Contains("Logger") Then
                    ' Same per-index choice for logger channels.
                    For LoopCnt As Integer = 0 To (m_Cal2.m_LoggerChans.Count - 1)
                        Dim Found As Boolean = False
                        For Each InNode As TreeNode In MyNode.Nodes
                            Dim index As Integer = (Integer.Parse(InNode.Name.Substring(InNode.Name.Length - 2)) - 1)
                            If (index = LoopCnt) Then
                                Found = True
                                If InNode.Checked Then
                                    MergeList.Add(m_Cal2.m_LoggerChans.Item(LoopCnt))
                                    Exit For
                                Else
                                    MergeList.Add(m_Cal1.m_LoggerChans.Item(LoopCnt))
                                    Exit For
                                End If
                            End If
                        Next
                        If Not Found Then
                            MergeList.Add(m_Cal1.m_LoggerChans.Item(LoopCnt))
                        End If
                    Next
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Builds and saves the merge in the same way as ApplyMergeCmdClick but without the
    ''' confirmation and without closing the form. m_Cal1 is renamed and merged in place, so a
    ''' second save starts from the merged calibration.
    ''' </summary>
    Public Sub SaveMergeClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileDisplay As New SaveFileDialog

        fileDisplay.Filter = "Ixbedor Calibration files (*.sic)|*.sic"
        fileDisplay.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
        If fileDisplay.ShowDialog() = DialogResult.OK Then
            'Save settings
            SaveSetting("ZalvaTia", "Directories", "CalDir", System.IO.Path.GetDirectoryName(fileDisplay.FileName))
            Dim MergeList As New List(Of Object)
            m_OutputCal = m_Cal1
            m_OutputCal.ConfigName = System.IO.Path.GetFileNameWithoutExtension(fileDisplay.FileName).Substring(0, CInt(IIf(System.IO.Path.GetFileNameWithoutExtension(fileDisplay.FileName).Length > 12, 11, System.IO.Path.GetFileNameWithoutExtension(fileDisplay.FileName).Length)))
            MergeList.Add(m_OutputCal.m_Hdr)

            MergeCal(MergeList)

            m_OutputCal.UpdateFromPartialCfg(MergeList)

            m_OutputCal.SaveConfig(fileDisplay.FileName)
        End If
    End Sub


    ''' <summary>
    ''' Cancel closes the modal form; OutputCal keeps whatever it last held.
    ''' </summary>
    Public Sub ExitToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        DialogResult = DialogResult.Cancel
    End Sub


    Public Sub FileToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub


    Public Sub OpenCalibration2ToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
End Class
