Imports System.IO
Imports System.Reflection
Imports BrightIdeasSoftware
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages
Imports DorriRo
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The CAN parameter list and its dialogs, DBC files, CAN logs to CSV, the Data View and the
''' dashboard tabs, run through the program's windows.
''' </summary>
<Collection("CAN analyser")>
Public Class ParametersDashboardTests

    ''' <summary>Runs Act once on the next modal dialog of type T that shows.</summary>
    Private Shared Function OnDialog(Of T As Form)(ByVal Act As Action(Of T)) As IDisposable
        Dim Done As Boolean
        Return Every(Sub()
                         Dim F As T = If(Done, Nothing, Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Modal))
                         If F IsNot Nothing Then Done = True : Act(F)
                     End Sub)
    End Function

    ''' <summary>Answers the program's message boxes with the results Left holds, in turn.</summary>
    Private Shared Function AnswerInTurn(ByVal Left As Queue(Of DialogResult)) As IDisposable
        Return Every(Sub()
                         For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "IxbedorMessageFrm" AndAlso x.Modal).ToArray()
                             F.DialogResult = Left.Dequeue()
                         Next
                     End Sub)
    End Function

    Private Shared Function Param(ByVal Name As String) As CANParameter
        Return CANProcessorMessages.Instance.GetCANParameterByName(Name)
    End Function

    ''' <summary>Fills the parameter dialog for ID 0x200 and presses OK after More.</summary>
    Private Shared Sub Describe(ByVal D As CANMessageDescribe, ByVal Name As String, ByVal Start As String, ByVal More As Action)
        Find(Of TextBox)(D, "CPNameTxt").Text = Name
        Find(Of ComboBox)(D, "CPMsgIDCmb").Text = "200"
        Find(Of TextBox)(D, "CPStartBitTxt").Text = Start
        Find(Of TextBox)(D, "CPLenTxt").Text = "8"
        More?.Invoke()
        Find(Of Button)(D, "OKCmd").PerformClick()
    End Sub

    Private Shared Function Log(ByVal Rx As CANRxWindow, ByVal Time As UInteger, ByVal Id As UInteger, ByVal ParamArray Data As Byte()) As iFaceCANMsg
        Dim Msg As New iFaceCANMsg With {.ID = Id, .MsgType = iFaceCANMsgType.IFACE_CAN_MSG_STD, .DataLength = CByte(Data.Length), .Data = New Byte(7) {}, .Recieve = True}
        Data.CopyTo(Msg.Data, 0)
        Rx.NewCANData(Msg, Time)
        Return Msg
    End Function

    ''' <summary>
    ''' A parameter and one multiplexed by reference to it are added, decode their frame, move to a
    ''' new message ID with Change Group ID, which names their message, and come back with the
    ''' layout.
    ''' </summary>
    <Fact>
    Public Sub ParametersAreAddedMultiplexedRegroupedAndKeptInTheLayout()
        Dim Main As MainForm = StartTests.StartOffline()
        Dim Sel As CANMsgSelect = Main.MainDock.Contents.OfType(Of CANMsgSelect)().Single()
        CANProcessorMessages.Instance.m_CANParameters.Clear()
        Sel.ClearMessageDetails()
        Using OnDialog(Of CANMessageDescribe)(Sub(D) Describe(D, "Mode", "40", Nothing))
            Sel.AddMessageClick(Nothing, EventArgs.Empty)
        End Using
        Using OnDialog(Of CANMessageDescribe)(Sub(D) Describe(D, "ModeVal", "48",
            Sub()
                Find(Of CheckBox)(D, "MultiplexedChk").Checked = True
                Find(Of CheckBox)(D, "ExtIDChk").Checked = True ' lists the parameters of the ID
                Find(Of CheckBox)(D, "ExtIDChk").Checked = False
                Find(Of ComboBox)(D, "CPMUXParamCmb").SelectedItem = "Mode"
                Find(Of TextBox)(D, "CPMUXValueTxt").Text = "2"
            End Sub))
            Sel.AddMessageClick(Nothing, EventArgs.Empty)
        End Using
        Dim ModeVal As CANParameter = Param("ModeVal")
        Assert.Equal({40, 8}, {ModeVal.MUXStartBit, ModeVal.MUXLength})
        Assert.True(ModeVal.CheckMultiplexState(New Byte() {0, 0, 0, 0, 0, 2, 33, 0}))
        Assert.Equal(33.0, ModeVal.CalculateOutputValue(New Byte() {0, 0, 0, 0, 0, 2, 33, 0}))
        Assert.False(ModeVal.CheckMultiplexState(New Byte() {0, 0, 0, 0, 0, 1, 33, 0}))

        Find(Of CheckBox)(Sel, "chkShowMessageDetails").Checked = True
        Dim Group As OLVGroup = CType(Find(Of ListView)(Sel, "folv").Groups.Cast(Of ListViewGroup).Single().Tag, OLVGroup)
        Assert.Equal("11 bit 0x200", Group.Header)
        Using Dialog = OnDialog(Of CANAddrChange)(Sub(D)
                                              Assert.Equal({"", ""}, {Find(Of TextBox)(D, "txtMessageNodeName").Text, Find(Of TextBox)(D, "txtMessageName").Text})
                                              Find(Of TextBox)(D, "txtMessageNodeName").Text = "ECU"
                                              Find(Of TextBox)(D, "txtMessageName").Text = "Engine"
                                              Find(Of TextBox)(D, "NewIDTxt").Text = "300"
                                              Find(Of Button)(D, "OKCmd").PerformClick()
                                          End Sub), Answers = Answer(DialogResult.No)
            GetType(CANMsgSelect).GetMethod("GroupClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Sel, {Nothing, New GroupTaskClickedEventArgs(Group)})
        End Using
        Assert.Equal(&H300UI, Param("ModeVal").MsgID)
        Assert.Contains(Find(Of ListView)(Sel, "folv").Groups.Cast(Of ListViewGroup), Function(g) g.Header.StartsWith("ECU Engine 11 bit 0x300"))

        Main.Close()
        Dim Again As MainForm = StartTests.StartOffline()
        Assert.Equal("ECU:Engine:768:0", Again.MainDock.Contents.OfType(Of CANMsgSelect)().Single().GetMessageDetailsString())
        Assert.Equal({&H300UI, 40UI, 8UI, 2UI}, {Param("ModeVal").MsgID, CUInt(Param("ModeVal").MUXStartBit), CUInt(Param("ModeVal").MUXLength), CUInt(Param("ModeVal").MUXIndex)})
        Again.Close()
    End Sub

    ''' <summary>
    ''' Deleting a multiplexer index whose multiplexed parameter stays asks again, and No keeps it.
    ''' </summary>
    <Fact>
    Public Sub DeletingAMultiplexIndexAloneAsksAgain()
        Dim Sel As New CANMsgSelect("")
        Sel.Show()
        CANProcessorMessages.Instance.m_CANParameters.Clear()
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "Mode", .MsgID = &H200})
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "ModeVal", .MsgID = &H200, .Multiplexed = True, .MUXParameterRef = "Mode"})
        Sel.LoadList()
        Dim List As ObjectListView = Find(Of ObjectListView)(Sel, "folv")
        List.SelectedObjects = {Param("Mode")}
        Dim Answers As New Queue(Of DialogResult)({DialogResult.Yes, DialogResult.No})
        Using AnswerInTurn(Answers)
            Sel.TsDeleteCmdClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Empty(Answers)
        Assert.NotNull(Param("Mode"))
        List.SelectedObjects = {Param("Mode"), Param("ModeVal")}
        Using AnswerInTurn(New Queue(Of DialogResult)({DialogResult.Yes}))
            Sel.TsDeleteCmdClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Empty(CANProcessorMessages.Instance.m_CANParameters)
        Sel.Close()
    End Sub

    ''' <summary>
    ''' A multiplexer index renamed and moved to another ID in one edit, with Yes to both updates,
    ''' takes its multiplexed parameter along.
    ''' </summary>
    <Fact>
    Public Sub RenamingAMultiplexIndexUpdatesItsLinks()
        Dim Sel As New CANMsgSelect("")
        Sel.Show()
        CANProcessorMessages.Instance.m_CANParameters.Clear()
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "Mode", .MsgID = &H200, .Len = 8})
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "ModeVal", .MsgID = &H200, .Multiplexed = True, .MUXParameterRef = "Mode"})
        Sel.LoadList()
        ' A gain that is not a number changes nothing: the dialog stays open with a message and the
        ' links keep the old name.
        Dim Boxes As New List(Of String)
        Using Answers = Answer(DialogResult.Yes), Shut = Every(Sub()
                                                                   For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(b) b.GetType.Name = "MessageBoxForm" AndAlso b.Visible).ToArray()
                                                                       Boxes.Add(F.Text)
                                                                       F.DialogResult = DialogResult.OK
                                                                   Next
                                                               End Sub)
            Dim Edit As New CANMessageDescribe(Param("Mode"))
            Find(Of TextBox)(Edit, "CPNameTxt").Text = "Gear"
            Find(Of TextBox)(Edit, "CPGainTxt").Text = "x"
            Edit.OKCmdClick(Nothing, EventArgs.Empty)
            Assert.Equal(DialogResult.None, Edit.DialogResult)
            Edit.CancelCmdClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Contains("Error", Boxes)
        Assert.Equal("Mode", Param("ModeVal").MUXParameterRef)
        Find(Of ObjectListView)(Sel, "folv").SelectedObjects = {Param("Mode")}
        Using Answers = Answer(DialogResult.Yes), Dialog = OnDialog(Of CANMessageDescribe)(Sub(D) Describe(D, "Gear", "0", Sub() Find(Of ComboBox)(D, "CPMsgIDCmb").Text = "300"))
            Sel.TVDoubleClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Equal({"Gear", "768"}, {Param("ModeVal").MUXParameterRef, Param("ModeVal").MsgID.ToString()})
        Sel.Close()
    End Sub

    ''' <summary>
    ''' Import DBC File reads two messages, one extended; with a parameter added by hand, whose
    ''' message has no stored detail, Export DBC File writes them all, and importing that file
    ''' gives the same parameters.
    ''' </summary>
    <Fact>
    Public Sub DbcFileIsWrittenAsItWasRead()
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "dbc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        File.WriteAllText(Path.Combine(Dir, "in.dbc"), "BO_ 512 Engine: 8 ECU" & vbCrLf &
            " SG_ Rpm : 0|16@1+ (0.25,0) [0|8000] ""rpm"" ECU" & vbCrLf &
            " SG_ Throttle : 31|16@0+ (0.1,0) [0|100] ""%"" ECU" & vbCrLf &
            " SG_ Gear : 0|4@0+ (1,0) [0|15] """" ECU" & vbCrLf & vbCrLf &
            "BO_ 2566848513 Body: 8 Body" & vbCrLf &
            " SG_ Temp : 8|8@1- (1,-40) [-40|215] ""degC"" Body" & vbCrLf)
        SaveSetting("ZalvaTia", "Directories", "DBCInpDir", Dir)
        SaveSetting("ZalvaTia", "Directories", "DBCDir", Dir)
        Dim Sel As New CANMsgSelect("")
        Sel.Show()
        Dim Click = Sub(Name As String, FileName As String)
                        Using Files = CalFileTests.Pick({Path.Combine(Dir, FileName)}), Answers = Answer(DialogResult.Yes)
                            Find(Of ToolStrip)(Sel, "toolStrip1").Items(Name).PerformClick()
                        End Using
                    End Sub
        Dim Params = Function() String.Join(";", CANProcessorMessages.Instance.m_CANParameters.OrderBy(Function(p) p.Name).Select(
            Function(p) String.Join(",", p.Name, p.MsgID, p.ExtenedID, p.Position, p.Len, p.Type, p.Signed, p.Gain, p.Offset, p.Min, p.Max, p.Unit)))
        Click("tsImpDBC", "in.dbc")
        Assert.Equal("Gear,512,False,7,4,BIG_ENDIAN,False,1,0,0,15,;Rpm,512,False,0,16,LITTLE_ENDIAN,False,0.25,0,0,8000,rpm;Temp,419364865,True,8,8,LITTLE_ENDIAN,True,1,-40,-40,215,degC;" &
                     "Throttle,512,False,24,16,BIG_ENDIAN,False,0.1,0,0,100,%", Params())
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "Coolant", .MsgID = &H100, .Type = EndianType.LITTLE_ENDIAN, .Len = 8, .Gain = 1, .Max = 255, .Unit = "C"})
        Dim Before As String = Params()
        Click("ExportDBCcmd", "out.dbc")
        Assert.True(File.Exists(Path.Combine(Dir, "out.dbc")))
        Click("tsImpDBC", "out.dbc")
        Assert.Equal(Before, Params())
        Sel.Close() ' Dir stays: Mono's file dialogs open next in the last folder used
    End Sub

    ''' <summary>
    ''' A log recorded by the CAN receive window becomes a CSV with a column per parameter, each
    ''' row at its frame's time in seconds.
    ''' </summary>
    <Fact>
    Public Sub RecordedLogConvertsToCsvWithTheParameters()
        Dim Params As New List(Of CANParameter) From {
            New CANParameter With {.Name = "Rpm", .MsgID = &H200, .Type = EndianType.LITTLE_ENDIAN, .Len = 16, .Gain = 0.25},
            New CANParameter With {.Name = "Temp", .MsgID = &H201, .Type = EndianType.LITTLE_ENDIAN, .Len = 8, .Signed = True, .Gain = 1, .Offset = -40}}
        CANProcessorMessages.Instance.m_CANParameters.Clear()
        Params.ForEach(AddressOf CANProcessorMessages.Instance.AddNewCANParameter)
        Dim Rx As New CANRxWindow()
        Rx.TsRecCANClick(Nothing, EventArgs.Empty)
        Log(Rx, 1500, &H200, &H40, &H1F)
        Log(Rx, 1600, &H201, &HFE)
        Log(Rx, 1700, &H7FF, 1)
        Using Answer(DialogResult.No)
            Rx.TsStopCANClick(Nothing, EventArgs.Empty)
        End Using
        Dim Csv As String = Path.GetTempFileName()
        Using Creator As New CSVCreator()
            Creator.LoadCANParams(Params)
            Creator.CurrentFile = CStr(GetType(CANRxWindow).GetField("m_CurrentFile", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Rx))
            Assert.True(Creator.WriteCSV(Csv, Params))
        End Using
        Assert.Equal({"Time s,Rpm,Temp", "1.5,2000,", "1.6,2000,-42"}, File.ReadAllLines(Csv).Skip(1))
        Rx.Dispose()
    End Sub

    ''' <summary>
    ''' A CSV opens in the Data View; with two lanes added, the second beside the third, a trace
    ''' dragged into the third lane is drawn there alone, the cursor reads its time and value, and
    ''' the traces come back through the template string.
    ''' </summary>
    <Fact>
    Public Sub DataViewDrawsDraggedTraceAndKeepsItsTemplate()
        SaveSetting("ZalvaTia", "Dataview", "LastLayout", "")
        Dim Csv As String = Path.GetTempFileName()
        File.WriteAllLines(Csv, {"Ixbedor iFace CAN log", "Time s,Rpm,Temp", "1,1000,20", "2,2000,30", "3,3000,40"})
        Dim View As New DataView() With {.Location = New Point(100, 100)}
        View.Show()
        View.OpenFile(Csv, False)
        View.TsAddLaneClick(Nothing, EventArgs.Empty)
        View.TsAddLaneClick(Nothing, EventArgs.Empty)
        Dim Graph As ZedGraph.ZedGraphControl = Find(Of ZedGraph.ZedGraphControl)(View, "ZG1")
        Dim Lane As ZedGraph.GraphPane = Graph.MasterPane.PaneList(2)
        Dim Y As Integer = CInt(Lane.Chart.Rect.Top + Lane.Chart.Rect.Height / 2)
        ' A drop gives its point in screen coordinates.
        Dim Drop As Point = Graph.PointToScreen(New Point(CInt(Lane.Chart.Rect.Left + Lane.Chart.Rect.Width / 2), Y))
        View.ZG1DragDrop(Graph, New DragEventArgs(New DataObject(New ListViewItem("Rpm")), 0, Drop.X, Drop.Y, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal({"", "", "Rpm"}, Graph.MasterPane.PaneList.Select(Function(p) String.Join(" ", p.CurveList.Skip(1).Select(Function(c) c.Label.Text))))
        Assert.Equal(3, Lane.CurveList(1).Points.Count)

        ' The cursor's time is read from the first lane's axis.
        Dim X As Single = Graph.MasterPane.PaneList(0).GeneralTransform(2.0, 0, ZedGraph.CoordType.AxisXYScale).X
        View.ZG1MouseMove(Graph, New MouseEventArgs(MouseButtons.None, 0, CInt(X), Y, 0))
        Assert.Matches("^Time 00:00:0(1\.99|2\.00)\d$", Find(Of StatusStrip)(View, "statusStrip1").Items(0).Text)
        Assert.Equal(2000.0, Find(Of ListView)(View, "OLV").Items.Cast(Of OLVListItem).Select(Function(i) CType(i.RowObject, DataViewType)).First(Function(t) t.Name = "Rpm").LiveValue)

        ' Saved and restored where the decimal separator is a comma, the X range is kept.
        Graph.GraphPane.XAxis.Scale.Min = 1.5
        Graph.GraphPane.XAxis.Scale.Max = 2.5
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim Template As String = CStr(GetType(DataView).GetMethod("GetPersistString", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(View, Nothing))
        ' With the same traces also saved as the last layout, the restored window draws them once.
        SaveSetting("ZalvaTia", "Dataview", "LastLayout", Template.Substring(Template.IndexOf("Rvs6,") + 5))
        Dim Restored As New DataView(Template)
        Threading.Thread.CurrentThread.CurrentCulture = Culture
        SaveSetting("ZalvaTia", "Dataview", "LastLayout", "")
        Dim Traces = Find(Of ZedGraph.ZedGraphControl)(Restored, "ZG1").MasterPane.PaneList(2).CurveList.Skip(1)
        Assert.Equal({"Rpm"}, Traces.Select(Function(c) c.Label.Text))
        Dim Axis As ZedGraph.Scale = Find(Of ZedGraph.ZedGraphControl)(Restored, "ZG1").MasterPane.PaneList(2).XAxis.Scale
        Assert.Equal({1.5, 2.5}, {Axis.Min, Axis.Max})
        Assert.Equal(Lane.CurveList(1).Color, Traces.First().Color)

        ' A middle-button drag, the first lane holding no trace, stops at the last sample.
        Graph.GraphPane.XAxis.Scale.Max = 5
        View.ZG1MouseMoveEvent(Graph, New MouseEventArgs(MouseButtons.Middle, 0, 0, Y, 0))
        View.ZG1MouseMoveEvent(Graph, New MouseEventArgs(MouseButtons.Middle, 0, 0, Y, 0))
        Assert.Equal(3.0, Graph.GraphPane.XAxis.Scale.Max)
        ' So does a zoom out with the minus key about the cursor at time 2.
        Graph.GraphPane.XAxis.Scale.Min = 1.05
        Graph.GraphPane.XAxis.Scale.Max = 2.95
        Cursor.Position = Graph.PointToScreen(New Point(CInt(Graph.GraphPane.GeneralTransform(2.0, 0, ZedGraph.CoordType.AxisXYScale).X), Y))
        View.ZG1KeyUp(Graph, New KeyEventArgs(Keys.Subtract))
        Assert.Equal({1.0, 3.0}, {Graph.GraphPane.XAxis.Scale.Min, Graph.GraphPane.XAxis.Scale.Max})

        ' A right-click in the gap between two lanes, outside every lane, offers no trace to
        ' remove, and adding one from there changes no lane.
        Dim Menu As New ContextMenuStrip()
        Dim Gap As New Point(CInt(Lane.Rect.Left + Lane.Rect.Width / 2), CInt((Graph.MasterPane.PaneList(1).Rect.Bottom + Lane.Rect.Top) / 2))
        Assert.Null(Graph.MasterPane.FindPane(Gap))
        Cursor.Position = Graph.PointToScreen(Gap)
        GetType(DataView).GetMethod("ContextMenuBuilder", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(View, {Graph, Menu, Gap, ZedGraph.ZedGraphControl.ContextMenuObjectState.Background})
        Dim Items = Menu.Items.OfType(Of ToolStripMenuItem)()
        Assert.Empty(Items.Single(Function(i) i.Text = "Remove Trace").DropDownItems)
        Items.Single(Function(i) i.Text = "Add Trace").DropDownItems(0).PerformClick()
        Assert.Equal({"", "", "Rpm"}, Graph.MasterPane.PaneList.Select(Function(p) String.Join(" ", p.CurveList.Skip(1).Select(Function(c) c.Label.Text))))
        View.Dispose()
        Restored.Dispose()
    End Sub

    ''' <summary>
    ''' A logger file of analogue (0xCA) and CAN (0xCD) records is exported to CSV through its DBC
    ''' map; a record with a wrong checksum is left out.
    ''' </summary>
    <Fact>
    Public Sub LoggerFileExportsToCsvThroughItsMap()
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "clf-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        File.WriteAllText(Path.Combine(Dir, "map.dbc"), "BO_ 256 Engine: 8 ECU" & vbCrLf & " SG_ Rpm : 0|16@1+ (0.25,0) [0|8000] ""rpm"" ECU" & vbCrLf)
        Dim Rec = Function(Cmd As Byte, Flags As Byte, Body As Byte()) As Byte()
                      Dim R(15) As Byte
                      R(0) = Cmd : R(1) = Flags
                      Body.CopyTo(R, 2)
                      BitConverter.GetBytes(CUShort(Enumerable.Range(0, 7).Sum(Function(i) CInt(BitConverter.ToUInt16(R, i * 2))) And &HFFFF)).CopyTo(R, 14)
                      Return R
                  End Function
        Dim Analogue = Function(Ms As Integer) Rec(&HCA, &H4, BitConverter.GetBytes(Ms).Concat(BitConverter.GetBytes(CUShort(7))).Concat(New Byte() {0, 0, 25, 0, 0, 0}).ToArray())
        Dim Bad As Byte() = Rec(&HCD, 0, New Byte() {0, 1, 0, 0, &HFF, &HFF})
        Bad(14) = Bad(14) Xor CByte(1)
        File.WriteAllBytes(Path.Combine(Dir, "log.clf"), {Analogue(1000), Rec(&HCD, 0, New Byte() {0, 1, 0, 0, &H40, &H1F}), Bad, Analogue(1100), Analogue(1200)}.SelectMany(Function(r) r).ToArray())

        SaveSetting("ZalvaTia", "CANLOG", "MapFile", Path.Combine(Dir, "map.dbc"))
        Using Export As New CANLoggerExport With {.LoggerBinFile = Path.Combine(Dir, "log.clf")}
            Export.Show()
            Assert.True(PumpUntil(Function() Find(Of TextBox)(Export, "MapFileTxt").Text <> ""))
            Using W As New StreamWriter(Path.Combine(Dir, "out.csv"))
                GetType(CANLoggerExport).GetMethod("MakeCSVThread", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Export, {W})
            End Using
        End Using
        Assert.Equal({"Time ms, User1, User2, User3, User4, Rpm", "1, 7, 0, 2.5, 0, 2000", "1.1, 7, 0, 2.5, 0, 2000", "1.2, 7, 0, 2.5, 0, 2000"}, File.ReadAllLines(Path.Combine(Dir, "out.csv")))
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>
    ''' A dashboard tab gets a number gauge, a bar graph, a dial, a time graph and a note; with
    ''' frames arriving they show the decoded values, a colour scheme edit reaches every gauge, and
    ''' the renamed tab comes back with the layout and closes.
    ''' </summary>
    <Fact>
    Public Sub DashboardTabShowsLiveValuesAndIsKeptInTheLayout()
        Dim Main As MainForm = StartTests.StartOffline(Fresh:=True)
        CANProcessorMessages.Instance.m_CANParameters.Clear()
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "Rpm", .MsgID = &H200, .Type = EndianType.LITTLE_ENDIAN, .Len = 16, .Gain = 0.25,
                                                                                 .Max = 8000, .MaxViewable = 8000, .Filter = 1, .Format = "F0", .Unit = "rpm"})
        CANProcessorMessages.Instance.AddNewCANParameter(New CANParameter With {.Name = "Speed", .MsgID = &H201, .Type = EndianType.LITTLE_ENDIAN, .Len = 8, .Gain = 1, .MaxViewable = 255})
        Dim Named = Function(Name As String) OnDialog(Of TabName)(Sub(D)
                                                                      Find(Of TextBox)(D, "NewTabNameTxt").Text = Name
                                                                      Find(Of Button)(D, "OKCmd").PerformClick()
                                                                  End Sub)
        Using Named("Engine")
            Main.TsAddTabCmdClick(Nothing, EventArgs.Empty)
        End Using
        Dim Tab As TabForm = Main.MainDock.Contents.OfType(Of TabForm)().Single()
        Dim Menu = Sub(Item As String) Tab.ContextMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Item).PerformClick()
        For Each Item As String In {"Add Number Gauge", "Add Bar Graph", "Add Dial"}
            Using OnDialog(Of CANParamLookup)(Sub(D)
                                                  PumpUntil(Function() Find(Of ListBox)(D, "CANParamLst").Items.Count > 0) ' filled when shown
                                                  Find(Of ListBox)(D, "CANParamLst").SelectedItem = "Rpm"
                                                  Find(Of Button)(D, "OKCmd").PerformClick()
                                              End Sub)
                Menu(Item)
            End Using
        Next
        Using OnDialog(Of TabForm_TimeGraphEdit)(Sub(D)
                                                      Find(Of CheckedListBox)(D, "lstParamsChk").SetItemChecked(0, True)
                                                      Find(Of CheckedListBox)(D, "lstParamsChk").SetItemChecked(1, True)
                                                      Find(Of Button)(D, "OKCmd").PerformClick()
                                                  End Sub)
            Menu("Add Time Graph")
        End Using
        Menu("Notes")
        Tab.Controls.OfType(Of LiveNotes.LiveNotes)().Single().Notes = "idle check"
        Dim Gauges = Tab.Controls.OfType(Of SimpleTextControl.SimpleTxtCtrl)().ToArray()
        Assert.Equal({"TXT_CTRL", "BAR_CTRL", "GAU_CTRL"}, Gauges.Select(Function(g) g.CtlType.ToString()))

        Using Analyser As New StandInAnalyser()
            Analyser.Connect(CANWrapper.enumBaud.BAUD_500k)
            Analyser.Send(StandInAnalyser.Heartbeat(1000))
            Dim Graph As TimeGraphControl.TimeGraph = Tab.Controls.OfType(Of TimeGraphControl.TimeGraph)().Single()
            Assert.True(PumpUntil(Function()
                                      Analyser.Send(StandInAnalyser.Frame(&H200, False, &HFF, &HFF))
                                      Return Graph.GraphSeriesList(0).LastValueY > 8000
                                  End Function))
            Assert.True(PumpUntil(Function() ' the frame repeats as on a bus: a gauge takes frames once the tab's timer has updated it
                                      Analyser.Send(StandInAnalyser.Frame(&H200, False, &H40, &H1F))
                                      Return Gauges.All(Function(g) g.ValueText = " 2000 rpm")
                                  End Function))
            Dim Points = Find(Of Arction.WinForms.Charting.LightningChartUltimate)(Graph, Graph.GraphTitle).ViewXY.PointLineSeries(0).Points
            Assert.True(PumpUntil(Function() Graph.GraphSeriesList(0).LastValueY = 2000 AndAlso Points.Any(Function(p) p.Y = 2000)))
            Assert.DoesNotContain(Points, Function(p) p.Y > 8000) ' a value past the viewable range is drawn as a break
        End Using

        CType(Gauges(0).ContextMenuStrip.Items.Find("propertiesToolStripMenuItem", True).Single(), ToolStripMenuItem).PerformClick()
        Dim Props As Properties = Main.MainDock.Contents.OfType(Of Properties)().Single()
        Dim Scheme As SimpleTextControl.ColourScheme = CType(Props.PropObject, SimpleTextControl.ColourScheme)
        Dim Was As Color = Scheme.BackColour
        Scheme.BackColour = Color.Yellow
        Props.PropGridPropertyValueChanged(Nothing, Nothing)
        Assert.All(Gauges, Sub(g) Assert.Equal(Color.Yellow, g.GetColourScheme().BackColour))
        Scheme.BackColour = Was
        Props.PropGridPropertyValueChanged(Nothing, Nothing)
        Props.Close()

        Using Named("Engine Data")
            Menu("Rename Tab")
        End Using
        CANProcessorMessages.Instance.m_CANParameters.Remove(Param("Speed"))
        Main.Close()
        Dim Again As MainForm = StartTests.StartOffline()
        Tab = Again.MainDock.Contents.OfType(Of TabForm)().Single()
        Assert.Equal("Engine Data", Tab.Text)
        Assert.Equal({"SimpleTxtCtrl", "SimpleTxtCtrl", "SimpleTxtCtrl", "TimeGraph", "LiveNotes"}, Tab.Controls.Cast(Of Control).Select(Function(c) c.GetType.Name))
        Dim Note As LiveNotes.LiveNotes = Tab.Controls.OfType(Of LiveNotes.LiveNotes)().Single()
        Assert.Equal({"idle check", "60"}, {Note.Notes, Note.Controls(0).Height.ToString()})
        Assert.True(PumpUntil(Function() Tab.Controls.OfType(Of TimeGraphControl.TimeGraph)().Single().NumActiveParameters = 1)) ' Speed's series is left out
        ' A colour saved as a custom colour, not a named one, is read back as that colour.
        Dim Saved As New Xml.XmlDocument()
        Saved.LoadXml("<Tab><ControlV2><Type>LiveNotes.LiveNotes</Type><BackColor>Color [A=255, R=10, G=20, B=30]</BackColor></ControlV2></Tab>")
        Assert.True(Tab.LoadControlsFromXML(Saved.DocumentElement))
        Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), Tab.Controls.OfType(Of LiveNotes.LiveNotes)().Last().BackColor.ToArgb())
        Menu("Close Tab")
        Assert.Empty(Again.MainDock.Contents.OfType(Of TabForm)())
        Again.Close()
    End Sub

End Class
