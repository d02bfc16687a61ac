Imports System.IO
Imports System.Threading
Imports CalnoLin
Imports DorriRo
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The licence-gated tools, created directly behind the activation check as the main window
''' creates them, with the unit played through the analyser stand-in.
''' </summary>
<Collection("CAN analyser")>
Public Class ProductionToolsTests

    ''' <summary>
    ''' Searches depth-first through every nested control for a ToolStrip item with the given key.
    ''' If a ToolStrip lacks the key, the search goes on into its children and then into later
    ''' siblings. Nothing comes back only when no strip at any depth holds the name.
    ''' </summary>
    Private Shared Function Item(ByVal Owner As Control, ByVal Name As String) As ToolStripItem
        For Each C As Control In Owner.Controls
            Dim Found As ToolStripItem = If(TypeOf C Is ToolStrip, CType(C, ToolStrip).Items(Name), Nothing)
            If Found Is Nothing Then Found = Item(C, Name)
            If Found IsNot Nothing Then Return Found
        Next
        Return Nothing
    End Function

    ''' <summary>Answers the standard message boxes (Mono's MessageBoxForm) and runs Act on a dialog of type D once.</summary>
    Private Shared Function Answer(Of D As Form)(ByVal Result As DialogResult, Optional ByVal Act As Action(Of D) = Nothing, Optional ByVal Seen As List(Of String) = Nothing) As IDisposable
        ' The callback copies OpenForms to an array first, because setting DialogResult closes a
        ' modal box and would change the collection while it is being walked. Message boxes are
        ' matched by the type name "MessageBoxForm". The caption of each one answered is added to
        ' Seen.
        Return Every(Sub()
                         For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray()
                             If F.GetType.Name = "MessageBoxForm" AndAlso F.Visible Then
                                 Seen?.Add(F.Text)
                                 F.DialogResult = Result
                             ElseIf TypeOf F Is D AndAlso F.Visible AndAlso Act IsNot Nothing Then
                                 ' Act is copied and then cleared before it is called, so it runs
                                 ' at most once, even if the dialog stays visible on a later pass.
                                 Dim A As Action(Of D) = Act
                                 Act = Nothing
                                 A(CType(F, D))
                             End If
                         Next
                     End Sub)
    End Function

    ''' <summary>The data of every frame the program sent to ID (0xCF packets in tx).</summary>
    Private Shared Function SentTo(ByVal Analyser As StandInAnalyser, ByVal ID As Integer) As List(Of Byte())
        ' A transmitted packet is kept only if byte 0 is 0xCF and StandInAnalyser.Sum of bytes
        ' 0-17 equals byte 18. Bytes 6-9 hold the ID, and bytes 10-17 are returned as the data.
        ' For example, on a little-endian machine ID 0x602 is matched by 02 06 00 00 at offsets
        ' 6-9.
        Return Analyser.Packets().Where(Function(p) p(0) = &HCF AndAlso StandInAnalyser.Sum(p.Take(18)) = p(18) AndAlso BitConverter.ToInt32(p, 6) = ID).Select(Function(p) p.Skip(10).Take(8).ToArray()).ToList()
    End Function

    Private Shared Function Connected(ByVal Analyser As StandInAnalyser) As StandInAnalyser
        Analyser.Connect(CANWrapper.enumBaud.BAUD_500k)
        Return Analyser
    End Function

    ''' <summary>
    ''' The handle that Feed returns. The feeding thread reads Stopped before each cycle. Dispose
    ''' then sleeps 200 ms, twice the 100 ms cycle, so the cycle in progress can finish before the
    ''' test goes on.
    ''' </summary>
    Private NotInheritable Class Feeder
        Implements IDisposable
        Public Stopped As Boolean
        Public Sub Dispose() Implements IDisposable.Dispose
            Stopped = True
            Thread.Sleep(200)
        End Sub
    End Class

    ''' <summary>Keeps the analyser answering, with the unit's frames, every 100 ms until disposed.</summary>
    Private Shared Function Feed(ByVal Analyser As StandInAnalyser, ByVal Frames As Func(Of Byte()())) As IDisposable
        ' Ms starts at 1000 and gains 100 before each send, so the heartbeats carry 1100, 1200,
        ' 1300 and so on.
        Dim F As New Feeder, Ms As UInteger = 1000
        Dim T As New Thread(Sub()
                                Do Until F.Stopped
                                    Ms += 100UI
                                    ' Frames is called again on every cycle, so a test that
                                    ' changes its data (Words, Bar) is heard on the next send. The
                                    ' heartbeat always goes first in each batch.
                                    Analyser.Send(Frames().Prepend(StandInAnalyser.Heartbeat(Ms)).ToArray())
                                    Thread.Sleep(100)
                                Loop
                            End Sub) With {.IsBackground = True}
        T.Start()
        Return F
    End Function

    ''' <summary>
    ''' A V9 controller (version 0xA1) sends its table of 148 words on 0x601; with its ID picked it
    ''' is shown, an edit goes out word by word to its receive ID, and Save Calibration commands it.
    ''' </summary>
    <Fact>
    Public Sub WasteGateControllerShowsTheUnitAndSendsEdits()
        Dim Main As MainForm = StartTests.StartOffline(Fresh:=True)
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            Dim Wgc As New BoostControlSetup
            Wgc.Show(Main.MainDock, DockState.Document)
            Item(Wgc, "CANConIDcmb").Text = "601"
            ' 148 words (indices 0-147): word 47 is the demand filter, word 79 the receive ID and
            ' word 80 the serial. Word 147 holds their sum: 10 + 0x602 (1538) + 1234 = 2782.
            Dim Words(147) As Short
            Words(47) = 10 : Words(79) = &H602 : Words(80) = 1234 : Words(147) = CShort(10 + &H602 + 1234)
            ' Each frame carries the word index (bytes 0-1), then the word (bytes 2-3), then FE
            ' 5A, the version A1 and 0. For word 80 that is 50 00 D2 04 FE 5A A1 00.
            Using Feed(Analyser, Function() Words.Select(Function(w, i) StandInAnalyser.Frame(&H601, False, BitConverter.GetBytes(CShort(i)).Concat(BitConverter.GetBytes(w)).Concat(New Byte() {&HFE, &H5A, &HA1, 0}).ToArray())).ToArray())
                Dim Demand As TextBox = Find(Of TextBox)(Wgc, "DemFiltTxt")
                ' The serial shows zero-padded to five digits and the receive ID in hex, both
                ' taken from the words above.
                Assert.True(PumpUntil(Function() Demand.Text = "10"))
                Assert.Equal("Serial: 01234", Item(Wgc, "SerialLbl").Text)
                Assert.Equal("0x602", Find(Of TextBox)(Wgc, "CANCfgRxTxt").Text)

                Demand.Text = "15"
                ' Return in the text box sends the edit. The expected frame repeats the layout:
                ' index 47, value 15, FE 5A, and zeros where the version was.
                Wgc.ControlKeyPress(Demand, New KeyPressEventArgs(ChrW(Keys.Return)))
                Assert.True(PumpUntil(Function() SentTo(Analyser, &H602).Any(Function(d) d.SequenceEqual(New Byte() {47, 0, 15, 0, &HFE, &H5A, 0, 0}))))
                ' Save Calibration asks for confirmation; Yes lets the command frame (last byte
                ' 0x20) go out to the receive ID.
                Using Answer(Of Form)(DialogResult.Yes)
                    Wgc.SaveCalibCmdClick(Nothing, Nothing)
                End Using
                Assert.Contains(SentTo(Analyser, &H602), Function(d) d.SequenceEqual(New Byte() {0, 0, 0, 0, &HFE, &H5A, 0, &H20}))
            End Using
            Wgc.Close()
        End Using
        Main.Close()
    End Sub

    ''' <summary>With no controller, a .wcc as the program saves it opens into a V9 table.</summary>
    <Fact>
    Public Sub WccOpensOffline()
        Dim Wcc As String = Path.GetTempFileName()
        ' Builds the five tables as <Name>7,7,…</Name>, each with 22 sevens, so any cell read back
        ' should be "7".
        Dim Tables As String = String.Concat({"ValveDutyIn", "ValveDutyOut", "InputPWM", "VBattAdjustment", "ValveAutoMap"}.Select(Function(t) String.Format("<{0}>{1}</{0}>", t, String.Join(",", Enumerable.Repeat(7, 22)))))
        File.WriteAllText(Wcc, "<WGC_CONFIG>" & Tables & "<InputDutyFilterGain>42</InputDutyFilterGain><MaxTempToRun>111</MaxTempToRun></WGC_CONFIG>")
        Dim Wgc As New BoostControlSetup
        Wgc.Show()
        ' LoadWcc is not public, so it is reached by reflection. It must return True for a file in
        ' this form.
        Assert.True(CBool(GetType(BoostControlSetup).GetMethod("LoadWcc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Wgc, {Wcc})))
        Assert.Equal("42", Find(Of TextBox)(Wgc, "DemFiltTxt").Text)
        Assert.Equal("111", Find(Of TextBox)(Wgc, "MaxTempTxt").Text)
        ' Searches BCUTab2 at any depth, then takes the first group box captioned "Valve In Duty"
        ' and checks its first text box.
        Dim ValveIn As GroupBox = Wgc.Controls.Find("BCUTab2", True)(0).Controls.OfType(Of GroupBox).First(Function(g) g.Text = "Valve In Duty")
        Assert.Equal("7", ValveIn.Controls.OfType(Of TextBox).First().Text)
        Wgc.Close()
        File.Delete(Wcc)
    End Sub

    ''' <summary>
    ''' APSConfig decodes 0x798 and 0x7A0 into its readings list: 150 shows as 7.50, 138 as 13.8, 65
    ''' as 25, and byte 7 of 0x7A0 (42) as serial "0042" in row 9. The handler is attached by hand
    ''' because the window reads frames through NewCANData.
    ''' </summary>
    <Fact>
    Public Sub ApsConfigurationShowsTheUnitsReadings()
        Dim Main As MainForm = StartTests.StartOffline(Fresh:=True)
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            Dim Aps As New APSConfig
            AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Aps.NewCANData
            Aps.Show(Main.MainDock, DockState.Document)
            Using Feed(Analyser, Function() {StandInAnalyser.Frame(&H798, False, 150, 138, 0, 65, 1, 0, &H10, &H40), StandInAnalyser.Frame(&H7A0, False, &H15, 0, 0, 0, 0, 0, 0, 42)})
                Dim Readings As ListView = Find(Of ListView)(Aps, "ReadingsLst")
                ' Waits for both the decoded serial and the comms label, so the remaining rows
                ' have been filled before they are compared.
                Assert.True(PumpUntil(Function() Readings.Items(9).SubItems(1).Text = "0042" AndAlso Item(Aps, "CommsLbl").Text = "Comms OK"))
                Assert.Equal({"7.50", "13.8", "25", "02:33:36", "PMAX", "CANCTL"}, {0, 1, 2, 4, 6, 7}.Select(Function(i) Readings.Items(i).SubItems(1).Text))
            End Using
            Aps.Close()
        End Using
        Main.Close()
    End Sub

    ''' <summary>Only dashes (type 1) are listed; Configure opens a calibration window connecting to it.</summary>
    <Fact>
    Public Sub DashConfigurationListsDashesAndConnectsToOne()
        Dim Main As MainForm = StartTests.StartOffline(Fresh:=True)
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            Dim Dash As New DashSetup
            Dash.Show(Main.MainDock, DockState.Document)
            ' The announcement is a fixed five-byte prefix with the unit kind at index 6. Kind 1
            ' on 0x101 must be listed; kind 2 on 0x301 must not.
            Dim Announce = Function(Kind As Byte) New Byte() {&H53, &H68, &H69, &H66, &H74, 0, Kind, 0}
            Using Feed(Analyser, Function() {StandInAnalyser.Frame(&H101, False, Announce(1)), StandInAnalyser.Frame(&H301, False, Announce(2))})
                Dim Dashes As ListBox = Find(Of ListBox)(Dash, "DashLst")
                Assert.True(PumpUntil(Function() Dashes.Items.Count = 1))
                Assert.Equal("DDU (0x0101)", Dashes.Items(0))
                Dashes.SelectedIndex = 0
                ' The calibration window can't find DiagCodes.txt beside the test's ZenroZa: it says so.
                Using Ui.Answer(DialogResult.OK)
                    Item(Dash, "ConfigureCmd").PerformClick()
                    ' Configure must lead to at least one frame to 0x100 while the message box is
                    ' being answered.
                    Assert.True(PumpUntil(Function() SentTo(Analyser, &H100).Count > 0))
                End Using
            End Using
            ' Single throws unless exactly one ConfigReader captioned after the dash is docked.
            Dim Calib As DockContent = Main.MainDock.Contents.OfType(Of ConfigReader).Single(Function(c) c.Text = "DDU (0x0101)")
            Calib.Close()
            Dash.Close()
        End Using
        Main.Close()
    End Sub

    ''' <summary>
    ''' Setup Options are kept for the next window; a run of the CAN fail test against a unit that
    ''' reports CAN failure passes, and its CSV log is zipped into the log folder.
    ''' </summary>
    <Fact>
    Public Sub ApsProductionTestKeepsItsOptionsAndLogsARun()
        ' The "N" format gives 32 hex digits with no hyphens, so each run gets its own log folder.
        Dim LogDir As String = Path.Combine(Path.GetTempPath(), "aps-" & Guid.NewGuid().ToString("N"))
        Dim Main As MainForm = StartTests.StartOffline(Fresh:=True)
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            Dim First As New APSProdTest
            First.Show(Main.MainDock, DockState.Document)
            ' The first window's options dialog gets a log folder and a 12 s fill time and is
            ' confirmed with OK.
            Using Answer(Of APSProdSettings)(DialogResult.OK, Sub(D)
                                                                  D.LogDirectory = LogDir
                                                                  D.MaxFillTime = 12
                                                                  Find(Of Button)(D, "OKCmd").PerformClick()
                                                              End Sub)
                First.OptionsCmdClick(Nothing, Nothing)
            End Using
            ' The first window is closed before the second opens, so the second one can only see
            ' the options through what was kept.
            First.Close()

            Dim Aps As New APSProdTest
            Aps.Show(Main.MainDock, DockState.Document)
            Dim Kept As Decimal
            ' The second dialog is only read and closed without OK, so Kept must be the 12 stored
            ' by the first window.
            Using Answer(Of APSProdSettings)(DialogResult.OK, Sub(D)
                                                                  Kept = D.MaxFillTime
                                                                  D.Close()
                                                              End Sub)
                Aps.OptionsCmdClick(Nothing, Nothing)
            End Using
            Assert.Equal(12D, Kept)

            ' Only Test07Chk (i = 7) stays checked, so the run covers the CAN fail test alone.
            For i As Integer = 1 To 10
                Find(Of CheckBox)(Aps, "Test" & i.ToString("00") & "Chk").Checked = (i = 7)
            Next
            ' 0 bar, 13.8 V, 25 °C, status CANFAIL and CANCTLOFF; serial 42.
            Using Feed(Analyser, Function() {StandInAnalyser.Frame(&H798, False, 0, 138, 0, 65, 0, 1, 0, &H28), StandInAnalyser.Frame(&H7A0, False, &H15, 0, 0, 0, 0, 0, 0, 42), StandInAnalyser.Frame(&H797, False, 0, 50, 0, 0, 0, 0, 0, 0)})
                Assert.True(PumpUntil(Function() Find(Of Label)(Aps, "SerialNumLbl").Text = "S/N: 0042"))
                Using Answer(Of Form)(DialogResult.Yes)
                    Aps.RunCmdClick(Nothing, Nothing)
                    ' The run may take a while, so the wait for the zipped log is raised to 20000
                    ' ms.
                    Assert.True(PumpUntil(Function() File.Exists(Path.Combine(LogDir, "APS_0042.zip")), 20000))
                End Using
                Assert.Equal("Testing Passed", Find(Of Label)(Aps, "ShowStatusLbl").Text)
                ' The run must have sent a 0x799 frame whose byte 0 is 0x80.
                Assert.Contains(SentTo(Analyser, &H799), Function(d) d(0) = &H80)
            End Using
            Using Zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(Path.Combine(LogDir, "APS_0042.zip"))
                ' The split accepts both CRLF and LF and drops blank lines, so index 3 is the
                ' fourth non-empty line.
                Dim Csv As String() = New StreamReader(Zip.GetInputStream(Zip.GetEntry("APS_0042.csv"))).ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Assert.Equal("APS Serial Number 42", Csv(3))
                ' The logged row must carry 13.8 V and 25 °C from the frame fed above, among its
                ' other columns.
                Assert.Contains(Csv, Function(l) l.EndsWith(",0,13.8,0,25,36,0,40,0.5,7"))
            End Using
            Aps.Close()
        End Using
        Main.Close()
        Directory.Delete(LogDir, True)
    End Sub

    ''' <summary>
    ''' A signal list saved as a .sof is what SignoffSetup shows and Signoff decodes; a run sends the
    ''' control frames and logs the signals to a CSV in the log folder until it is stopped.
    ''' </summary>
    <Fact>
    Public Sub SignoffLoadsItsSignalsAndLogsARun()
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "sof-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        ' Both signals sit in the same 0x300 frame as 16-bit fields, at bits 0 and 16.
        Dim Signals As New ArrayList From {New SignOffData With {.Name = "Demand", .ID = &H300, .Startbit = 0, .Length = 16, .Gain = 1, .LoggerStyle = SignOffData.LoggerStyle_t.DemandLive},
                                           New SignOffData With {.Name = "Feedback", .ID = &H300, .Startbit = 16, .Length = 16, .Gain = 1, .LoggerStyle = SignOffData.LoggerStyle_t.FeedbackLive}}
        ' The helper type is looked up through the assembly of SignOffData and its Serialise
        ' method is invoked by reflection, with no instance.
        GetType(SignOffData).Assembly.GetType("DorriRo.SignOffHelper").GetMethod("Serialise").Invoke(Nothing, {Signals, Path.Combine(Dir, "bench.sof")})
        ' What SignoffSetup's save and Signoff's folder browser store.
        SaveSetting("ZalvaTia", "Directories", "Signoff", Path.Combine(Dir, "bench.sof"))
        SaveSetting("ZalvaTia", "Directories", "SignoffLogs", Dir)

        Dim Setup As New SignoffSetup
        Setup.Show()
        Dim Rows As ListView = Find(Of ListView)(Setup, "SetupExList")
        Assert.True(PumpUntil(Function() Rows.Items.Count = 2))
        ' Row 1 is Feedback: ID in hex, start bit 16, length 16, gain 1, then its logger style.
        Assert.Equal({"Feedback", "0x300", "16", "16", "1", "False", "False", "", "F0", "Feedback"}, Rows.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        ' A save over the file with an ID that is not hex writes nothing; both signals are read below.
        Rows.Items(1).SubItems(1).Text = "0x3G0"
        Using CalFileTests.Pick({Path.Combine(Dir, "bench.sof")})
            Item(Setup, "TsSaveCmd").PerformClick()
        End Using
        Setup.Close()

        Dim Main As MainForm = StartTests.StartOffline(Fresh:=True)
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            Dim Sign As New Signoff
            Sign.Show(Main.MainDock, DockState.Document)
            Find(Of TextBox)(Sign, "SNumTxt").Text = "SN1"
            ' Bytes 0-1 give Demand 100 and bytes 2-3 Feedback 95. The CSV row should end with
            ' CalcError 5 (100 − 95), then 100, then 95.
            Using Unit As IDisposable = Feed(Analyser, Function() {StandInAnalyser.Frame(&H300, False, 100, 0, 95, 0, 0, 0, 0, 0)}), Boxes As IDisposable = Ui.Answer(DialogResult.Yes)
                Item(Sign, "RunCmd").PerformClick()
                ' The label keeps a trailing space after the value.
                Assert.True(PumpUntil(Function() Find(Of Label)(Sign, "DemandLbl").Text = "Demand: 100 " AndAlso SentTo(Analyser, &H200).Count > 0))
                ' Lets a few more rows reach the log before Stop.
                Thread.Sleep(300)
                Item(Sign, "StopCmd").PerformClick()
            End Using
            ' Single requires exactly one log named after the serial to be created in the folder.
            Dim Csv As String() = File.ReadAllLines(Directory.GetFiles(Dir, "SN1_*.csv").Single())
            Assert.Contains("Time,CalcError,Demand,Feedback", Csv)
            Assert.Contains(Csv, Function(l) l.EndsWith(",5,100,95"))
            Sign.Close()
        End Using
        Main.Close()
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>
    ''' Without a serial number, Run only shows a message and stays enabled.
    ''' </summary>
    <Fact>
    Public Sub SignoffRunsNothingWithoutASerialNumber()
        Dim Sign As New Signoff
        Sign.Show()
        Dim Seen As New List(Of String)
        Using Ui.Answer(DialogResult.OK, Seen)
            Item(Sign, "RunCmd").PerformClick()
        End Using
        Assert.Contains(Seen, Function(s) s.Contains("You have no serial number entered!"))
        Assert.True(Item(Sign, "RunCmd").Enabled)
        Sign.Close()
    End Sub

    ''' <summary>
    ''' The lap simulator with a log's rows (time in seconds, gear) as its browse button leaves them.
    ''' </summary>
    Private Shared Function LapSimulator(ByVal ParamArray Rows As String()()) As ShiftSim
        ' The browse step is skipped: the rows and the file flag are put into private fields by
        ' reflection, and the combo boxes are filled the way a loaded log would fill them. Each
        ' row is {time, gear}, and time style 1 reads fractional seconds.
        Dim Sim As New ShiftSim With {.Text = "Lap Simulator"}
        Sim.Show()
        Dim Fields As String() = {"Time", "Gear"}
        GetType(ShiftSim).GetField("m_SimData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Sim, Rows.ToList())
        GetType(ShiftSim).GetField("m_HasFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Sim, True)
        For Each Cmb As String In {"TimeFieldCmb", "GearFieldCmb"}
            Find(Of ComboBox)(Sim, Cmb).Items.AddRange(Fields)
        Next
        Find(Of ComboBox)(Sim, "GearFieldCmb").SelectedIndex = 1
        Find(Of ComboBox)(Sim, "TimeFieldCmb").SelectedIndex = 0
        Find(Of ComboBox)(Sim, "TimeStyleCmb").Items.AddRange({"Seconds", "Seconds.Milliseconds"})
        Find(Of ComboBox)(Sim, "TimeStyleCmb").SelectedIndex = 1
        Return Sim
    End Function

    ''' <summary>
    ''' The lap simulator replays a log's gear column as paddle pulses on 0x750 (byte 0 low for an
    ''' upshift, byte 1 low for a downshift).
    ''' </summary>
    <Fact>
    Public Sub LapSimulatorReplaysGearChangesAsPaddles()
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            ' Gear goes 1→2 at 0.3 s (an upshift) and 2→1 at 0.6 s (a downshift). The downshift
            ' pulse must come after the upshift pulse among the 0x750 frames.
            Dim Sim As ShiftSim = LapSimulator({"0.0", "1"}, {"0.3", "2"}, {"0.6", "1"}, {"0.9", "1"})
            Using Feed(Analyser, Function() New Byte()() {})
                Item(Sim, "tsPlaycmd").PerformClick()
                ' Pumped without pauses: each tick reads the pulse when the window handles it.
                Dim Watch As Stopwatch = Stopwatch.StartNew()
                ' The loop ends when the repeat counter reaches "0" or after 10 s, whichever comes
                ' first.
                Do Until Find(Of TextBox)(Sim, "RepeatCntTxt").Text = "0" OrElse Watch.ElapsedMilliseconds > 10000
                    Application.DoEvents()
                Loop
                Item(Sim, "tsStopCmd").PerformClick()
            End Using
            Dim Paddles As List(Of Byte()) = SentTo(Analyser, &H750)
            Dim Up As Integer = Paddles.FindIndex(Function(d) d(0) = 0 AndAlso d(1) = &HFF)
            Assert.True(Up >= 0 AndAlso Paddles.FindIndex(Up, Function(d) d(0) = &HFF AndAlso d(1) = 0) > Up)
            Sim.Close()

            ' With whole seconds, the upshift logged at 1 s is not sent in the first half second.
            Sim = LapSimulator({"0", "1"}, {"1", "2"}, {"2", "2"})
            ' Style 0 reads the times as whole seconds, so the upshift is due at 1 s.
            Find(Of ComboBox)(Sim, "TimeStyleCmb").SelectedIndex = 0
            ' Frames from the first run are still in the log, so only those after Before are
            ' checked.
            Dim Before As Integer = SentTo(Analyser, &H750).Count
            Using Feed(Analyser, Function() New Byte()() {})
                Item(Sim, "tsPlaycmd").PerformClick()
                Dim Watch As Stopwatch = Stopwatch.StartNew()
                Do Until Watch.ElapsedMilliseconds > 500
                    Application.DoEvents()
                Loop
                Assert.DoesNotContain(SentTo(Analyser, &H750).Skip(Before), Function(d) d(0) = 0)
                Do Until Find(Of TextBox)(Sim, "RepeatCntTxt").Text = "0" OrElse Watch.ElapsedMilliseconds > 10000
                    Application.DoEvents()
                Loop
                Item(Sim, "tsStopCmd").PerformClick()
            End Using
            Assert.Contains(SentTo(Analyser, &H750).Skip(Before), Function(d) d(0) = 0 AndAlso d(1) = &HFF)
            Sim.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Shifts closer than the 50 ms paddle hold bring a warning; No ends the run with nothing sent,
    ''' and Play can be pressed again.
    ''' </summary>
    <Fact>
    Public Sub LapSimulatorAnsweredNoSendsNothing()
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            ' Gears 2 and 3 are 30 ms apart (0.3 s to 0.33 s), under the 50 ms hold, which brings
            ' the warning.
            Dim Sim As ShiftSim = LapSimulator({"0.0", "1"}, {"0.3", "2"}, {"0.33", "3"}, {"0.9", "3"})
            Dim Seen As New List(Of String)
            Using Feeding = Feed(Analyser, Function() New Byte()() {}), Answers = Answer(Of Form)(DialogResult.No, Nothing, Seen)
                Item(Sim, "tsPlaycmd").PerformClick()
                Assert.True(PumpUntil(Function() Seen.Count = 1 AndAlso Item(Sim, "tsPlaycmd").Enabled))
                ' Waits a further 500 ms so any frame sent late would still be caught by the
                ' checks below.
                PumpUntil(Function() False, 500)
            End Using
            ' Exactly one box was answered, and its caption was "Warning".
            Assert.Equal({"Warning"}, Seen)
            Assert.Empty(SentTo(Analyser, &H750))
            Sim.Close()
        End Using
    End Sub

    ''' <summary>Charge holds the compressor demand (0x799 byte 0) on until the unit reports 7.5 bar.</summary>
    <Fact>
    Public Sub DutySimulatorChargesToPressure()
        Using Analyser As StandInAnalyser = Connected(New StandInAnalyser())
            Dim Duty As New DutySim
            AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Duty.NewCANData
            Duty.Show()
            Dim Bar As Double = 0
            Using Feed(Analyser, Function()
                                     ' Pressure rises 0.5 bar per 100 ms cycle once any 0x799
                                     ' frame with byte 0 = 1 has been sent. The check covers every
                                     ' frame sent so far, so the pressure keeps rising after that.
                                     If SentTo(Analyser, &H799).Any(Function(d) d(0) = 1) Then Bar += 0.5
                                     ' Pressure is sent in 0.05 bar steps and capped at 10 bar
                                     ' (200). For example, 7.5 bar is sent as 150.
                                     Return {StandInAnalyser.Frame(&H798, False, CByte(Math.Min(Bar, 10) / 0.05), 138, 0, 65, 0, 0, 0, 0)}
                                 End Function)
                ' No wait follows the click, so the checks below rely on the click returning only
                ' after charging ends.
                Find(Of Button)(Duty, "ChargeCmd").PerformClick()
            End Using
            Assert.True(Duty.m_SysPressure >= 7.5)
            Assert.Equal("State: Idle", Find(Of Label)(Duty, "StateLbl").Text)
            ' The handler is detached before Dispose, so CAN traffic no longer reaches the
            ' disposed window.
            RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Duty.NewCANData
            Duty.Dispose()
        End Using
    End Sub
End Class
