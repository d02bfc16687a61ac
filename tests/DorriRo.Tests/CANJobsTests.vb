Imports System.IO
Imports System.Reflection
Imports CalnoLin
Imports DorriRo

''' <summary>
''' The jobs run with an analyser (the FTD2XX_NET stand-in) from the program's start: connect and
''' change comms, the CAN monitor, recording, transmitting and the OBD-II viewer.
''' </summary>
<Collection("CAN analyser")>
Public Class CANJobsTests

    ''' <summary>A control or field the program keeps to itself (WithEvents fields have a leading "_").</summary>
    Private Shared Function Pv(ByVal Owner As Object, ByVal Name As String) As Object
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim T As Type = Owner.GetType()
        Do Until T.GetField("_" & Name, Flags) IsNot Nothing OrElse T.GetField(Name, Flags) IsNot Nothing
            T = T.BaseType
        Loop
        Return If(T.GetField("_" & Name, Flags), T.GetField(Name, Flags)).GetValue(Owner)
    End Function

    ''' <summary>Heartbeat reply 0xC2 from analyser firmware 1.Minor.</summary>
    Private Shared Function Beat(ByVal Ms As UInteger, ByVal Minor As Byte) As Byte()
        Dim Body(12) As Byte
        Body(0) = 1
        Body(1) = Minor
        BitConverter.GetBytes(Ms).CopyTo(Body, 5)
        Return StandInAnalyser.Packet(&HC2, Body)
    End Function

    ''' <summary>Pumps until Condition holds, answering the program's heartbeats meanwhile.</summary>
    Private Shared Function PumpAlive(ByVal A As StandInAnalyser, ByVal Condition As Func(Of Boolean), Optional ByVal Minor As Byte = 8, Optional ByVal Ms As Integer = 10000) As Boolean
        Dim Watch As Stopwatch = Stopwatch.StartNew()
        Dim Last As Long = -1000
        Return PumpUntil(Function()
                             If Watch.ElapsedMilliseconds - Last >= 200 Then
                                 Last = Watch.ElapsedMilliseconds
                                 A.Send(Beat(CUInt(5000 + Last), Minor))
                             End If
                             Return Condition()
                         End Function, Ms)
    End Function

    ''' <summary>The 0xCF send packet for a frame, with the interval the analyser repeats it at.</summary>
    Private Shared Function SendPacket(ByVal ID As Integer, ByVal Interval As UInteger, ByVal ParamArray Data As Byte()) As Byte()
        Dim P(18) As Byte
        P(0) = &HCF
        P(1) = 8
        BitConverter.GetBytes(Interval).CopyTo(P, 2)
        BitConverter.GetBytes(ID).CopyTo(P, 6)
        Data.CopyTo(P, 10)
        P(18) = StandInAnalyser.Sum(P.Take(18))
        Return P
    End Function

    ''' <summary>Runs Act on the program's modal dialog of the named type whenever it shows.</summary>
    Private Shared Function OnDialog(ByVal TypeName As String, ByVal Act As Action(Of Form)) As IDisposable
        Return Every(Sub()
                         For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray()
                             If F.GetType.Name = TypeName AndAlso F.Modal AndAlso F.Visible Then Act(F)
                         Next
                     End Sub)
    End Function

    ''' <summary>Edits a cell as the user does: a click on it, then, unless it is a check cell, the text and Enter.</summary>
    Private Shared Sub EditCell(ByVal Row As ListViewItem, ByVal Col As Integer, Optional ByVal Text As String = Nothing)
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim List As ListView = Row.ListView
        Dim Cell As Rectangle = Row.SubItems(Col).Bounds
        List.Focus() ' as the press before the click does: an editor still focused leaves
        GetType(Control).GetMethod("OnMouseUp", Flags).Invoke(List, {New MouseEventArgs(MouseButtons.Left, 1, Cell.X + 3, Cell.Y + 3, 0)})
        If Text Is Nothing Then Return
        Dim Editor As Control = If(CType(List.Columns(Col), ExListBox.EXControls.EXEditableColumnHeader).MyControl, List.Controls.OfType(Of TextBox)().First())
        Editor.Text = Text
        GetType(Control).GetMethod("OnKeyDown", Flags).Invoke(Editor, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>Starts the program with the analyser plugged in; it connects at the saved rate.</summary>
    Private Shared Function Start(ByVal A As StandInAnalyser, Optional ByVal Minor As Byte = 8, Optional ByVal KeepLayout As Boolean = False) As MainForm
        If Not KeepLayout Then File.Delete(Path.Combine(ProgramDir, "LastLayout.lyf"))
        Dim Main As MainForm = DefaultMainForm()
        Main.Show()
        Assert.True(PumpAlive(A, Function() Main.MainDock.Contents.Count >= 2 AndAlso CANWrapper.Instance.Firmware = "1." & Minor, Minor))
        Return Main
    End Function

    Private Shared Function Window(Of T)(ByVal Main As MainForm) As T
        Return Main.MainDock.Contents.OfType(Of T)().Last()
    End Function

    <Fact>
    Public Sub ConnectsAtStartChangesCommsAndReconnects()
        Using A As New StandInAnalyser(), Ok As IDisposable = Answer(DialogResult.OK)
            Dim Main As MainForm = Start(A, 7)
            Dim Status = Function(Name As String) CType(Pv(Main, Name), ToolStripItem).Text

            ' File > Change Comms: the device under its group, at 250k.
            Using OnDialog("CANSelection", Sub(F)
                                               Dim Tree As TreeView = CType(Pv(F, "CANAnalyserTV"), TreeView)
                                               Tree.SelectedNode = Tree.Nodes(0).Nodes(0)
                                               CType(Pv(F, "BaudCmb"), ComboBox).Text = "250kBit/s"
                                               CType(F, CANSelection).OKCmdClick(Nothing, Nothing)
                                           End Sub)
                Main.CANConnectcmdClick(Nothing, Nothing)
            End Using
            Assert.Equal(250000, CANWrapper.Instance.BaudRate)
            ' The heartbeat carries the analyser's code for 250k.
            Assert.True(PumpAlive(A, Function() A.Packets().Any(Function(p) p(0) = &HCE AndAlso p(1) = 15) AndAlso Status("tsBaudRateLbl") = "Baud: 250kBit/s", 7))
            Assert.Equal("Firmware: 1.7", Status("tsFirmLbl"))
            Assert.Equal("Ixbedor CAN Analyser STANDIN1", Status("tsConnNameLbl"))

            ' Unplugged, then plugged in again: the program finds it and connects.
            Directory.Delete(A.Folder, True)
            Assert.True(PumpUntil(Function() Status("tsConnNameLbl") = "Hardware has been disconnected!!"))
            Directory.CreateDirectory(A.Folder)
            Assert.True(PumpAlive(A, Function() CANWrapper.Instance.AnalyserAlive AndAlso Status("tsConnNameLbl") = "Ixbedor CAN Analyser STANDIN1", 7, 15000))
            Assert.Equal(250000, CANWrapper.Instance.BaudRate)
            Main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub MonitorListsFramesClearsAndResetsTheAnalyser()
        Using A As New StandInAnalyser(), Ok As IDisposable = Answer(DialogResult.OK)
            Dim Main As MainForm = Start(A)
            Main.CANMessagesToolStripMenuItemClick(Nothing, Nothing)
            Dim Rx As CANRxWindow = Window(Of CANRxWindow)(Main)
            Dim List As ListView = CType(Pv(Rx, "CANlv"), ListView)
            Rx.ToolStripButton1Click(Nothing, Nothing)

            A.Send(StandInAnalyser.Frame(&H123, False, 1, 2, 3), StandInAnalyser.Frame(&H18FF0010UI, True, &HAA), StandInAnalyser.Frame(&H123, False, 1, 2, 3))
            Assert.True(PumpAlive(A, Function() List.VirtualListSize = 2 AndAlso List.Items(0).SubItems(7).Text = "2"))
            Assert.Equal({"123", "3", "Rx", "Standard", "01-02-03"}, List.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(5).Select(Function(s) s.Text))
            Assert.Equal({"18FF0010", "1", "Rx", "Extended", "AA"}, List.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Take(5).Select(Function(s) s.Text))

            Rx.ToolStripButton1Click(Nothing, Nothing)
            Assert.True(PumpAlive(A, Function() List.VirtualListSize = 0))
            ' Reset goes out as bit 0 of the next heartbeat's command byte.
            Rx.TsCANResetClick(Nothing, Nothing)
            Assert.True(PumpAlive(A, Function() A.Packets().Any(Function(p) p(0) = &HCE AndAlso p(8) = 1)))
            Main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RecordWritesTheFramesToTheNextLog()
        Using A As New StandInAnalyser(), No As IDisposable = Answer(DialogResult.No)
            Dim Main As MainForm = Start(A)
            Main.CANMessagesToolStripMenuItemClick(Nothing, Nothing)
            Dim Rx As CANRxWindow = Window(Of CANRxWindow)(Main)
            Dim Logs As String = Path.Combine(ProgramDir, "Logs")
            ' A folder that already holds log 1000 goes on from the highest number.
            Directory.CreateDirectory(Logs)
            If Not File.Exists(Path.Combine(Logs, "Log_1000.txt")) Then File.WriteAllText(Path.Combine(Logs, "Log_1000.txt"), "")
            Dim Last As Integer = If(Directory.Exists(Logs), Directory.GetFiles(Logs, "Log_*.txt").Select(Function(f) CInt(Path.GetFileNameWithoutExtension(f).Substring(4))).DefaultIfEmpty(-1).Max(), -1)

            Rx.TsRecCANClick(Nothing, Nothing)
            ' Handlers run in the order they were added, so this one sees the frame after the log.
            Dim Logged As Boolean
            Dim OnFrame As CANWrapper.CANMessageRcvdEventHandler = Sub(m, t) Logged = Logged OrElse m.ID = &H1ABCDE
            AddHandler CANWrapper.Instance.CANMessageRcvd, OnFrame
            A.Send(StandInAnalyser.Frame(&H321, False, &HA, &HB), StandInAnalyser.Frame(&H1ABCDE, True, 1))
            Assert.True(PumpAlive(A, Function() Logged))
            RemoveHandler CANWrapper.Instance.CANMessageRcvd, OnFrame
            Rx.TsStopCANClick(Nothing, Nothing)

            Dim Lines As String() = File.ReadAllLines(Path.Combine(Logs, "Log_" & (Last + 1).ToString("D4") & ".txt"))
            Assert.Equal("Adapter: Ixbedor CAN Analyser STANDIN1", Lines(1))
            Assert.StartsWith("00000321 | Rx  | STD  | 2   |                   0A-0B | ", Lines(5))
            Assert.StartsWith("001ABCDE | Rx  | EXT  | 1   |                      01 | ", Lines(6))
            Assert.StartsWith("Ended: ", Lines.Last())
            Main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TransmitTableSendsItsMessagesAndIsSavedInTheLayout()
        Using A As New StandInAnalyser(), Ok As IDisposable = Answer(DialogResult.OK)
            Dim Main As MainForm = Start(A)
            Dim TsCANTransmit As ToolStripButton = CType(Pv(Main, "TsCANTransmit"), ToolStripButton)
            TsCANTransmit.PerformClick()
            Dim Tx As CANTransmit = Window(Of CANTransmit)(Main)
            CType(Pv(Tx, "tsbAddMessage"), ToolStripButton).PerformClick()
            Dim Row As ListViewItem = CType(Pv(Tx, "CANTransmitExlv"), ListView).Items(0)
            ' Enable on the new Once message, still at ID 0, is refused: no frame goes out, a stop at most (bit 31 of the interval).
            EditCell(Row, 8)
            Assert.DoesNotContain(A.Packets(), Function(p) p(0) = &HCF AndAlso p(5) < &H80)

            ' The row's data control (ByteDataTextControl) opens the editor: one byte in hex, the next in decimal.
            Dim Data As Control = CType(Row.SubItems(5), ExListBox.EXControls.EXControlListViewSubItem).MyControl
            Using OnDialog("CANTransmit_Edit", Sub(F)
                                                   CType(Pv(F, "txtHexByteValue1"), TextBox).Text = "12"
                                                   CType(Pv(F, "txtDecByteValue2"), TextBox).Text = "52"
                                                   CType(Pv(F, "OKCmd"), Button).PerformClick()
                                               End Sub)
                Dim Link As LinkLabel = CType(Pv(Data, "llEdit"), LinkLabel)
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})
            End Using
            ' A description with a comma and a colon; the ID, repeat every 100 ms, then enabled.
            EditCell(Row, 1, "Gear 2: up, fast")
            EditCell(Row, 2, "1A0")
            EditCell(Row, 6, "Repeat")
            EditCell(Row, 7, "100")
            EditCell(Row, 8)
            Assert.True(PumpAlive(A, Function() A.SentHas(SendPacket(&H1A0, 100, &H12, &H34))))
            ' A byte typed in the row's data control goes out at once.
            CType(Pv(Data, "txtHexByteValue3"), TextBox).Text = "56"
            Assert.True(PumpAlive(A, Function() A.SentHas(SendPacket(&H1A0, 100, &H12, &H34, &H56))))
            ' Disable All stops it: bit 31 of the interval.
            CType(Pv(Tx, "tsbDisableAll"), ToolStripButton).PerformClick()
            Assert.True(PumpAlive(A, Function() A.SentHas(SendPacket(&H1A0, &H80000064UI, &H12, &H34, &H56))))
            ' Unplugged, the rows give way to the note; plugged in again, they come back.
            Dim Rows As ListView = CType(Pv(Tx, "CANTransmitExlv"), ListView)
            Directory.Delete(A.Folder, True)
            Assert.True(PumpUntil(Function() Rows.Items.Count = 0, 15000))
            Directory.CreateDirectory(A.Folder)
            Assert.True(PumpAlive(A, Function() Rows.Items.Count = 1, 8, 20000))

            ' Below firmware 1.8 the simple sender opens instead.
            Assert.True(PumpAlive(A, Function() CANWrapper.Instance.Firmware = "1.7", 7))
            TsCANTransmit.PerformClick()
            Dim Simple As Simple_CAN_Send = Window(Of Simple_CAN_Send)(Main)
            CType(Pv(Simple, "CANIDTxt"), TextBox).Text = "0x2B0"
            CType(Pv(Simple, "Data1Txt"), TextBox).Text = "AA"
            Simple.TsSendMsgClick(Nothing, Nothing)
            Assert.True(A.SentHas(SendPacket(&H2B0, 0, &HAA)))

            Main.Close()
            Dim Layout As String = File.ReadAllText(Path.Combine(ProgramDir, "LastLayout.lyf"))
            Assert.Contains("cantransmit,New Message 1:Gear 2%3A up%2C fast:416:0:8:18|52|86|0|0|0|0|0:1:100:0:0:0", Layout)
            Assert.Contains("cansimpsend,0x2B0,8,AA,00,00,00,00,00,00,00,False", Layout)
            ' Started again, the layout gives the table back.
            Main = Start(A, KeepLayout:=True)
            Assert.Equal("Gear 2: up, fast", CType(Pv(Window(Of CANTransmit)(Main), "m_lstTransmitMessages"), List(Of CANTransmit.TransmitMessage))(0).Description)
            Main.Close()
        End Using
    End Sub

    ''' <summary>A silent analyser (no heartbeat answers) is flagged and gets nothing; a bad byte is refused.</summary>
    <Fact>
    Public Sub SilentAnalyserAndBadByteSendNothing()
        Using A As New StandInAnalyser(), Ok As IDisposable = Answer(DialogResult.OK)
            Dim Main As MainForm = Start(A, 7)
            Dim Simple As New Simple_CAN_Send()
            Simple.Show(Main.MainDock)
            CType(Pv(Simple, "CANIDTxt"), TextBox).Text = "0x2B0"
            Dim Conn As ToolStripItem = CType(Pv(Main, "tsConnNameLbl"), ToolStripItem)
            Assert.True(PumpUntil(Function() Not CANWrapper.Instance.AnalyserAlive AndAlso Conn.Tag IsNot Nothing))
            Dim Count As Integer = A.Sent().Length
            Simple.TsSendMsgClick(Nothing, Nothing)
            Assert.Equal(Count, A.Sent().Length)

            Assert.True(PumpAlive(A, Function() CANWrapper.Instance.AnalyserAlive, 7))
            CType(Pv(Simple, "Data3Txt"), TextBox).Text = "G1"
            Simple.TsSendMsgClick(Nothing, Nothing)
            Assert.True(CType(Pv(Simple, "WarnTsLabel"), ToolStripItem).Visible)
            Assert.DoesNotContain(A.Packets(), Function(p) p(0) = &HCF)
            Main.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OBD2ViewerFromTheLayoutPollsAndShowsTheAnswers()
        Using A As New StandInAnalyser(), Ok As IDisposable = Answer(DialogResult.OK)
            Dim Main As MainForm = Start(A)
            Main.OBD2ViewerToolStripMenuItemClick(Nothing, Nothing)
            Main.Close()
            Main = Start(A, KeepLayout:=True)
            Dim Obd As OBD2Viewer = Window(Of OBD2Viewer)(Main)
            Dim List As ListView = CType(Pv(Obd, "OBDList"), ListView)
            Assert.Equal({"04", "05", "0C", "0D", "0E", "0F", "10", "11", "5B"}, List.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

            ' Plays the engine: answers each mode-01 request on 0x7DF from 0x7E8.
            Dim Answered As Integer = 0
            Dim Engine = Function()
                             Dim Requests As Byte()() = A.Packets().Where(Function(p) p(0) = &HCF AndAlso BitConverter.ToInt32(p, 6) = &H7DF AndAlso p(11) = 1).ToArray()
                             For Each R As Byte() In Requests.Skip(Answered)
                                 A.Send(StandInAnalyser.Frame(&H7E8, False, 4, &H41, R(12), If(R(12) = &HC, CByte(&H1A), CByte(&H80)), &HF8, 0, 0, 0))
                             Next
                             Answered = Requests.Length
                             Return True
                         End Function
            Obd.RunStopTsClick(Nothing, Nothing)
            Assert.True(PumpAlive(A, Function() Engine() AndAlso List.Items(2).SubItems(1).Text = "1726" AndAlso List.Items(0).SubItems(1).Text = "50.20"))
            Assert.Equal({"0C", "1726", "RPM", "Engine RPM"}, List.Items(2).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            Assert.Equal("88", List.Items(1).SubItems(1).Text)
            Obd.RunStopTsClick(Nothing, Nothing)
            Main.Close()
        End Using
    End Sub
End Class
