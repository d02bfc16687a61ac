Imports System.IO
Imports CalnoLin
Imports DorriRo

''' <summary>
''' One controller on the bus, behind the stand-in analyser: it announces itself on &H101, answers
''' the calibration window's requests on &H100 from its image (read, live poll, protected write),
''' its boot loader's lines, and the SD logger commands that the heartbeat carries. It serves from
''' a Windows Forms timer, so it answers inside modal dialogs too.
''' </summary>
Friend Class ScriptedUnit
    Implements IDisposable

    ''' <summary>
    ''' Serve parses the bytes the program sent through this analyser and hands every reply back
    ''' through it; the constructor connects it at 1000k before the timer starts.
    ''' </summary>
    Public ReadOnly Analyser As New StandInAnalyser()
    ''' <summary>
    ''' The unit's calibration bytes. Reads are served from them and commits write the queued words
    ''' into them, so tests watch Word to see an edit arrive.
    ''' </summary>
    Public Image As Byte()
    ''' <summary>
    ''' When True, the periodic announcement and SD listing stop and &amp;HCF frames get no answer
    ''' at all. Heartbeat command records are still handled.
    ''' </summary>
    Public Silent As Boolean
    ''' <summary>
    ''' Count of boot lines refused before one is taken. Each non-"hi" line decrements it and gets
    ''' "nok" while it is still zero or more; Noks = 1 gives "nok" to the first line (0) and "ok" to
    ''' the resend (-1).
    ''' </summary>
    Public Noks As Integer
    ''' <summary>
    ''' Every non-"hi" boot line received, resent lines included, in arrival order.
    ''' </summary>
    Public ReadOnly Lines As New List(Of String)
    ''' <summary>
    ''' File number to content. It is listed every eighth tick in 512-byte blocks, cleared by
    ''' command flag 8, and flag &amp;H10 with index i sends file i + 1.
    ''' </summary>
    Public ReadOnly SD As New Dictionary(Of Integer, Byte())
    ''' <summary>
    ''' Magic is D(7) of the last &amp;HA1 request, echoed as the final byte of each announcement;
    ''' Flags accumulates every command flag seen.
    ''' </summary>
    Private Magic, Flags As Byte
    ''' <summary>
    ''' TxPos counts the sent bytes already parsed, so each record is handled once. BootRx stays -1
    ''' until a boot handshake, and BootTx is the ID whose frames form boot lines.
    ''' </summary>
    Private TxPos, BootRx, BootTx, Beats As Integer
    ''' <summary>
    ''' Collects boot-line fragments across frames until one ends in a line feed.
    ''' </summary>
    Private BootText As String = ""
    ''' <summary>
    ''' Writes queued by &amp;HDA/&amp;HD9 as one Int32 each: low 16 bits are the image offset, high
    ''' 16 bits the word. They are applied only on &amp;HDB.
    ''' </summary>
    Private ReadOnly Pending As New List(Of Integer)
    Private ReadOnly Clock As Global.System.Diagnostics.Stopwatch = Global.System.Diagnostics.Stopwatch.StartNew()
    ''' <summary>
    ''' A Forms timer ticks on the UI thread's message loop, so the unit keeps answering while a
    ''' modal dialog pumps messages.
    ''' </summary>
    Private ReadOnly Tick As New System.Windows.Forms.Timer With {.Interval = 40}

    ''' <summary>
    ''' The description goes into the environment before Connect and is removed again in Dispose.
    ''' Nothing leaves the variable unset.
    ''' </summary>
    Public Sub New(ByVal Image As Byte(), Optional ByVal Description As String = Nothing)
        Me.Image = Image
        ' -1 keeps Answer's boot-line branch off until a handshake arrives.
        BootRx = -1
        Environment.SetEnvironmentVariable("FTD2XX_STANDIN_DESCRIPTION", Description)
        Analyser.Connect(CANWrapper.enumBaud.BAUD_1000k)
        AddHandler Tick.Tick, AddressOf Serve
        Tick.Start()
    End Sub

    ''' <summary>
    ''' Builds a frame through StandInAnalyser.Frame with False as its second argument.
    ''' </summary>
    Private Shared Function F(ByVal ID As UInteger, ByVal ParamArray Data As Byte()) As Byte()
        Return StandInAnalyser.Frame(ID, False, Data)
    End Function

    ''' <summary>
    ''' Little-endian unsigned word at a byte offset. After Boost is set to 13.5, the word at
    ''' Boost's offset reads 135.
    ''' </summary>
    Public ReadOnly Property Word(ByVal Offset As Integer) As Integer
        Get
            Return BitConverter.ToUInt16(Image, Offset)
        End Get
    End Property

    ''' <summary>The heartbeat command flags the program has sent, all or-ed together.</summary>
    Public ReadOnly Property Commands As Byte
        Get
            Return Flags
        End Get
    End Property

    ''' <summary>
    ''' On each tick, queue a heartbeat, add an announcement every eighth tick, then parse new sent
    ''' records, and finally send all replies in one call.
    ''' </summary>
    Private Sub Serve(ByVal sender As Object, ByVal e As EventArgs)
        ' The heartbeat carries 1000 plus the milliseconds since construction.
        Dim Out As New List(Of Byte()) From {StandInAnalyser.Heartbeat(CUInt(1000 + Clock.ElapsedMilliseconds))}
        Beats += 1
        ' Every eighth 40 ms tick, about every 320 ms.
        If Not Silent AndAlso Beats Mod 8 = 0 Then
            Out.Add(F(&H101, &H53, &H68, &H69, &H66, &H74, 0, 0, Magic))
            For Each N As Integer In SD.Keys
                ' Listing frame: &HD1, file number, 0, 8, then the size as an Int32 count of whole
                ' 512-byte blocks. A 1024-byte file lists as 2, and a 511-byte file as 0.
                Out.Add(F(&H101, New Byte() {&HD1, CByte(N), 0, 8}.Concat(BitConverter.GetBytes(SD(N).Length \ 512)).ToArray()))
            Next
        End If
        Dim Tx As Byte() = Analyser.Sent()
        ' Records are 19 bytes long. A partial record at the end stays unparsed until a later
        ' tick, because TxPos only advances past whole records.
        Do While TxPos + 19 <= Tx.Length
            Dim P(18) As Byte
            Array.Copy(Tx, TxPos, P, 0, 19)
            TxPos += 19
            ' An &HCE record carries heartbeat command flags at byte 8 and a file index at byte 9.
            If P(0) = &HCE Then Command(P(8), P(9), Out)
            ' An &HCF record is a bus frame: the ID is bytes 6-9 masked to 29 bits, the length is
            ' byte 1, and the data is bytes 10-17.
            If P(0) = &HCF AndAlso Not Silent Then Answer(BitConverter.ToUInt32(P, 6) And &H1FFFFFFFUI, P(1), P.Skip(10).Take(8).ToArray(), Out)
        Loop
        Analyser.Send(Out.ToArray())
    End Sub

    ''' <summary>
    ''' The branches are tried in order: boot handshake, then boot lines, then the calibration
    ''' requests on &amp;H100.
    ''' </summary>
    Private Sub Answer(ByVal ID As UInteger, ByVal Dlc As Integer, ByVal D As Byte(), ByVal Out As List(Of Byte()))
        ' A handshake is &HB0 on &H100 or the FE 5A .. 80 pattern at bytes 4, 5 and 7 on any ID.
        ' The line ID comes from bytes 4-5 after &HB0 and from bytes 2-3 otherwise.
        If (ID = &H100 AndAlso D(0) = &HB0) OrElse (D(4) = &HFE AndAlso D(5) = &H5A AndAlso D(7) = &H80) Then
            BootRx = CInt(ID)
            BootTx = BitConverter.ToUInt16(D, If(D(0) = &HB0, 4, 2))
            ' The handshake is acknowledged on the ID it arrived on.
            Out.Add(F(ID, Text.Encoding.ASCII.GetBytes("IXBEDOR")))
        ElseIf BootRx >= 0 AndAlso ID = BootTx Then
            ' Only Dlc bytes of each frame count. A line is complete once the text ends in a line
            ' feed, then it is trimmed and reset.
            BootText &= Text.Encoding.ASCII.GetString(D, 0, Dlc)
            If Not BootText.EndsWith(vbLf) Then Return
            Dim Line As String = BootText.TrimEnd()
            BootText = ""
            ' "hi" is a greeting: it is not recorded, leaves Noks alone, and is answered with "hi"
            ' and CR LF. Other lines get "nok" or "ok" and a line feed.
            If Line <> "hi" Then Lines.Add(Line)
            Noks -= If(Line = "hi", 0, 1)
            Out.Add(F(CUInt(BootRx), Text.Encoding.ASCII.GetBytes(If(Line = "hi", "hi" & vbCrLf, If(Noks >= 0, "nok", "ok") & vbLf))))
        ElseIf ID = &H100 Then
            Select Case D(0)
                Case &HA1
                    Magic = D(7)
                    ' The image length goes in bytes 2-3, low byte first, so only its low 16 bits
                    ' are reported.
                    Out.Add(F(&H101, &HA1, 0, CByte(Image.Length And &HFF), CByte(Image.Length >> 8)))
                Case &HAC
                    ' One frame per 4 bytes: Int32 P << 8 Or &HA3 gives A3 and the offset in bytes
                    ' 1-3, then 4 image bytes. At P = 8 the frame is A3 08 00 00 then bytes 8-11;
                    ' a short tail is zero-padded to 8.
                    For P As Integer = 0 To Image.Length - 1 Step 4
                        Out.Add(F(&H101, BitConverter.GetBytes(P << 8 Or &HA3).Concat(Image.Skip(P).Take(4)).Concat(New Byte(3) {}).Take(8).ToArray()))
                    Next
                    ' Sent after every data frame, closing the read.
                    Out.Add(F(&H101, &HA5, 3, 0, 0, 64, 0, 0, 0))
                Case &HAB
                    ' The reply carries 41 at byte 4; the first test waits for address &H100 to
                    ' read "41" after polling.
                    Out.Add(F(&H101, &HAB, 0, 1, 0, 41, 0, 0, 0))
                Case &HDA, &HD9
                    ' Queues the write and echoes bytes 1-5 under &HDA for both request codes.
                    Pending.Add(BitConverter.ToInt32(D, 2))
                    Out.Add(F(&H101, &HDA, D(1), D(2), D(3), D(4), D(5), 0, 0))
                Case &HDB
                    For Each W As Integer In Pending
                        ' Writes the word at its offset, low byte first. For W = &H870010, 135
                        ' lands at offset 16, and masking keeps the top 16 bits right even when W
                        ' is negative.
                        BitConverter.GetBytes(CUShort(W >> 16 And &HFFFF)).CopyTo(Image, W And &HFFFF)
                    Next
                    Pending.Clear()
                    Out.Add(F(&H101, &HDB, 0))
                Case &HDC
                    Out.Add(F(&H101, &HDC, 1))
            End Select
        End If
    End Sub

    ''' <summary>Flags in the heartbeat: 8 erases the SD card, &H10 sends file Index + 1.</summary>
    Private Sub Command(ByVal Flag As Byte, ByVal Index As Byte, ByVal Out As List(Of Byte()))
        ' Flags only accumulate; tests check single bits of Commands.
        Flags = Flags Or Flag
        ' Erasing comes before sending, so 8 and &H10 together look up a file in an already empty
        ' card.
        If (Flag And 8) <> 0 Then SD.Clear()
        If (Flag And &H10) = 0 Then Return
        ' Index is zero-based while SD keys start at 1. A missing key throws KeyNotFoundException.
        Dim Data As Byte() = SD(Index + 1)
        ' Sends 1024-byte parts with word = length << 4 Or sequence mod 16. A 1024-byte file gives
        ' one part with &H4000; an &HFFFF part with no data ends the file.
        For k As Integer = 0 To Data.Length - 1 Step 1024
            Dim Part As Byte() = Data.Skip(k).Take(1024).ToArray()
            Out.Add(Large(CUShort(Part.Length << 4 Or (k \ 1024 And 15)), Part))
        Next
        Out.Add(Large(&HFFFFUS, {}))
    End Sub

    ''' <summary>A 1028-byte SD data packet: &HDB, the count and sequence word, 1024 bytes, sum.</summary>
    Private Shared Function Large(ByVal W As UShort, ByVal Data As Byte()) As Byte()
        ' A part shorter than 1024 bytes leaves its tail zero. The last byte is
        ' StandInAnalyser.Sum over the first 1027.
        Dim P(1027) As Byte
        P(0) = &HDB
        BitConverter.GetBytes(W).CopyTo(P, 1)
        Data.CopyTo(P, 3)
        P(1027) = StandInAnalyser.Sum(P.Take(1027))
        Return P
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer goes first so Serve never runs against a disposed analyser.
        Tick.Dispose()
        Analyser.Dispose()
        Environment.SetEnvironmentVariable("FTD2XX_STANDIN_DESCRIPTION", Nothing)
    End Sub
End Class

''' <summary>
''' The calibration window on a live controller: read, live edit, history and roll back, export of
''' its CAN settings, SD logger and firmware, with the main form started as the program starts it.
''' </summary>
<Collection("CAN analyser")>
Public Class CalibrationLinkTests

    ''' <summary>
    ''' Name is "strip.item": it finds the single ToolStrip with that name anywhere under Parent,
    ''' then the item by key.
    ''' </summary>
    Private Shared Function Item(ByVal Parent As Control, ByVal Name As String) As ToolStripItem
        Return Parent.Controls.Find(Name.Split("."c)(0), True).OfType(Of ToolStrip).Single().Items(Name.Split("."c)(1))
    End Function

    ''' <summary>
    ''' The first open form with that type name shown modally, or Nothing.
    ''' </summary>
    Private Shared Function Modal(ByVal TypeName As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = TypeName AndAlso f.Modal)
    End Function

    ''' <summary>
    ''' A sample image with a serial of its own (and so a history file of its own), with words
    ''' patched: record name, then pairs of offset in the record and word.
    ''' </summary>
    Private Shared Function Unique(ByVal Record As String, ByVal ParamArray Patches As Integer()) As Byte()
        Dim Img As ZenrozaImage = ZenrozaImage.Sample()
        ' A random 8-hex serial gives each test a separate history file, which Done deletes.
        Img.Serial = "L" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim B As Byte() = Img.Build()
        For i As Integer = 0 To Patches.Length - 1 Step 2
            ' Patch offsets are relative to the record's start in the built image.
            ZenrozaImage.W(B, Img.Offsets(Record) + Patches(i), Patches(i + 1))
        Next
        Dim Sum As Integer = 0
        ' Checksum is the 16-bit sum of all little-endian words except word 63 (bytes 126-127),
        ' where it is stored; patches must precede it.
        For i As Integer = 0 To B.Length \ 2 - 1
            If i <> 63 Then Sum = (Sum + BitConverter.ToUInt16(B, i * 2)) And &HFFFF
        Next
        ZenrozaImage.W(B, 126, Sum)
        Return B
    End Function

    ''' <summary>Opens a calibration window from the toolbar and connects it to the announced unit.</summary>
    Private Shared Function Connect(ByVal Main As MainForm, Optional ByVal Read As Boolean = True) As ConfigReader
        ' Under test the libraries run from a shadow copy, away from DiagCodes.txt: OK to its error.
        Using Answer(DialogResult.OK)
            Main.TsCfgCmdClick(Nothing, EventArgs.Empty)
        End Using
        Dim Reader As ConfigReader = Main.MainDock.Contents.OfType(Of ConfigReader).Last()
        Dim Conns As ListBox = Find(Of ListBox)(Reader, "AvailConnsLst")
        ' Waits for the unit's periodic announcement to be listed.
        Assert.True(PumpUntil(Function() Conns.Items.Contains("Configuration (0x0101)")))
        Conns.SelectedItem = "Configuration (0x0101)"
        Reader.AvailConnsLstDoubleClick(Conns, EventArgs.Empty)
        ' Read is False where the load is expected to fail.
        If Read Then Assert.True(PumpUntil(Function() Reader.FlashCfg IsNot Nothing AndAlso Reader.FlashCfg.Live))
        Return Reader
    End Function

    Private Shared Sub Done(ByVal Main As MainForm, ByVal Reader As ConfigReader)
        ' FlashCfg is Nothing after a refused load, so there is no history to delete.
        If Reader.FlashCfg IsNot Nothing Then File.Delete(Reader.FlashCfg.GetSaveHistoryFilePath(""))
        Main.Close()
    End Sub

    <Fact>
    Public Sub ReadsTheAnnouncedUnitPollsItAndLogsTheFrames()
        Dim Main As MainForm = StartTests.StartOffline()
        Using Unit As New ScriptedUnit(Unique(""))
            Main.CommsMonitorToolStripMenuItemClick(Nothing, EventArgs.Empty)
            Dim Reader As ConfigReader = Connect(Main)
            Assert.Equal("12.5", Reader.FlashCfg.GetValueFromName("Boost"))
            ' The live poll's &HAB reply turns address &H100 into 41.
            Assert.True(PumpUntil(Function() Reader.FlashCfg.GetValueFromAddress(&H100) = "41"))
            Assert.Contains("Calibration Read From TestBox", File.ReadAllText(Reader.FlashCfg.GetSaveHistoryFilePath("")))
            Dim Monitor As ListView = Find(Of ListView)(Application.OpenForms.OfType(Of CommsMonitor).Single(), "ComsLst")
            ' The comms monitor must log the &HA1 size reply.
            Assert.True(PumpUntil(Function() Monitor.Items.Cast(Of ListViewItem).Any(Function(i) i.SubItems(1).Text = "Rx: CalSize " & Unit.Image.Length)))
            Done(Main, Reader)
        End Using
    End Sub

    <Fact>
    Public Sub RefusesACalibrationWithABadChecksum()
        Dim Main As MainForm = StartTests.StartOffline()
        Dim Bad As Byte() = Unique("")
        ' Flipping the checksum's low byte makes the sum check fail.
        Bad(126) = CByte(Bad(126) Xor &HFF)
        ' No to FlashConfig's "Continue loading?"
        Using Unit As New ScriptedUnit(Bad), No As IDisposable = Every(Sub() If Modal("MessageBoxForm") IsNot Nothing Then Modal("MessageBoxForm").DialogResult = DialogResult.No)
            Dim Reader As ConfigReader = Connect(Main, False)
            Assert.True(PumpUntil(Function() Find(Of Label)(Reader, "LoadStatusLbl").Text = "Calibration checksumming failed"))
            ' A refused calibration is not kept.
            Assert.Null(Reader.FlashCfg)
            Done(Main, Reader)
        End Using
    End Sub

    ''' <summary>An edit goes out as a protected write; rolling back to the read restores it.</summary>
    <Fact>
    Public Sub EditIsWrittenAndRollBackRestoresTheReadCalibration()
        Dim Main As MainForm = StartTests.StartOffline()
        Using Unit As New ScriptedUnit(Unique(""))
            Dim Reader As ConfigReader = Connect(Main)
            Dim Sample As ZenrozaImage = ZenrozaImage.Sample()
            ' Offsets is read after Build, the same order Unique uses.
            Sample.Build()
            Dim Boost As Integer = Sample.Offsets("Boost")
            Reader.FlashCfg.UpdateConfigurableFromName("13.5", "Boost")
            ' 13.5 reaches the image as 135 only after the queued write is committed.
            Assert.True(PumpUntil(Function() Unit.Word(Boost) = 135))

            Using Every(Sub()
                            Dim History As Form = Modal("CalibrationHistory")
                            ' The Tag marks a dialog as handled, so the repeating handler acts
                            ' once per form.
                            If History IsNot Nothing AndAlso History.Tag Is Nothing Then
                                History.Tag = "rolled back"
                                Dim List As ListView = Find(Of ListView)(History, "exlvCalibrationHistory")
                                List.SelectedIndices.Add(List.VirtualListSize - 1)
                                ' BeginInvoke runs the click from the dialog's own loop after this
                                ' handler returns.
                                History.BeginInvoke(Sub() Item(History, "ToolStrip1.tsbRollBack").PerformClick())
                            End If
                            Dim Compare As Form = Modal("CalCompare")
                            If Compare IsNot Nothing AndAlso Compare.Tag Is Nothing Then
                                Compare.Tag = "applied"
                                Compare.BeginInvoke(Sub() Item(Compare, "ToolStr.ApplyMergeCmd").PerformClick())
                            End If
                        End Sub)
                Item(Reader, "toolStrip1.tsCalibrationHistory").PerformClick()
            End Using
            ' 125 is the word read at connect time (12.5).
            Assert.True(PumpUntil(Function() Unit.Word(Boost) = 125))
            Assert.Contains("Calibration Rolled Back From", File.ReadAllText(Reader.FlashCfg.GetSaveHistoryFilePath("")))
            Done(Main, Reader)
        End Using
    End Sub

    <Fact>
    Public Sub AnEditTheUnitNeverTakesEndsInAnErrorAndAnOfferToSave()
        Dim Main As MainForm = StartTests.StartOffline()
        Using Unit As New ScriptedUnit(Unique(""))
            Dim Reader As ConfigReader = Connect(Main)
            Dim Seen As New List(Of String)
            Using Answer(DialogResult.No, Seen)
                ' Going silent after the read lets the connect succeed while the write goes
                ' unanswered.
                Unit.Silent = True
                Reader.FlashCfg.UpdateConfigurableFromName("13.5", "Boost")
                Assert.True(PumpUntil(Function() Seen.Any(Function(s) s.Contains("Save the current calibration to disk?"))))
            End Using
            Assert.Contains(Seen, Function(s) s.Contains("Sending Calibration Failed, the unit is offline"))
            Done(Main, Reader)
        End Using
    End Sub

    ''' <summary>CANOut1 sent every 100 ms on extended ID 0x200 with Src1 in bits 0-15 and V16 in bits 16-31.</summary>
    <Fact>
    Public Sub ExportAddsTheUnitsCANTransmitSetupAsParameters()
        Dim Main As MainForm = StartTests.StartOffline()
        Using Unit As New ScriptedUnit(Unique("CANOut1", 20, 1, 22, 100, 36, &H100, 40, 2, 44, 16, 48, &HFFFF, 64, &H202, 68, 2, 70, 16, 72, 16, 76, &HFFFF))
            Dim Reader As ConfigReader = Connect(Main)
            ' Yes answers the prompts and the export details window is closed whenever it opens.
            Using A As IDisposable = Answer(DialogResult.Yes), E As IDisposable = Every(Sub() Modal("CANMsgExportDetails")?.Close())
                Reader.TsExpCANTxClick(Nothing, EventArgs.Empty)
            End Using
            Dim Src1 As CANProcessorMessages.CANParameter = CANProcessorMessages.Instance.GetCANParameterByName("Src1")
            Dim V16 As CANProcessorMessages.CANParameter = CANProcessorMessages.Instance.GetCANParameterByName("V16")
            Assert.Equal({&H200UI, 0UI, 16UI}, {CUInt(Src1.MsgID), CUInt(Src1.Position), CUInt(Src1.Len)})
            Assert.Equal({&H200UI, 16UI, 16UI}, {CUInt(V16.MsgID), CUInt(V16.Position), CUInt(V16.Len)})
            Assert.Equal({True, True}, {Src1.ExtenedID, V16.ExtenedID})
            ' The parameters are removed from the shared instance so later tests do not see them.
            CANProcessorMessages.Instance.RemoveCANParameter(Src1)
            CANProcessorMessages.Instance.RemoveCANParameter(V16)
            Done(Main, Reader)
        End Using
    End Sub

    ''' <summary>
    ''' A GCU on USB lists its SD files; Save Single downloads one (Log1 logs V16: 64-byte records,
    ''' time in ms at 2, the value at 6), whose records become CSV lines; Delete All erases them.
    ''' </summary>
    <Fact>
    Public Sub SDLoggerListsDownloadsAndErasesTheCardsFiles()
        Dim Main As MainForm = StartTests.StartOffline()
        Using Unit As New ScriptedUnit(Unique("Log1", 16, &H202), "Ixbedor GCU")
            ' 16 records of 64 bytes each: Int32 time in ms at 2 (1100 + 100 i) and Int16 value at
            ' 6 (100 + i). The last record, i = 15, gives 2600 ms and 115.
            Dim Log As Byte() = New Byte(1023) {}
            For i As Integer = 0 To 15
                BitConverter.GetBytes(1100 + i * 100).CopyTo(Log, i * 64 + 2)
                BitConverter.GetBytes(CShort(100 + i)).CopyTo(Log, i * 64 + 6)
            Next
            Unit.SD(1) = Log
            ' A 512-byte second file, listed as one block.
            Unit.SD(2) = New Byte(511) {}
            Dim Reader As ConfigReader = Connect(Main)
            Dim Files As ListBox = Find(Of ListBox)(Reader, "SDFilesLst")
            Assert.True(PumpUntil(Function() Files.Items.Count = 2))
            ' 1024 bytes list as two blocks, shown as 1.0KB.
            Assert.Equal("SD Log File 001 1.0KB", Files.Items(0))

            Dim Temp As String = Path.Combine(ProgramDir, "TempSDData.Dat")
            ' Deleted first, so the wait below sees only the new download.
            File.Delete(Temp)
            Files.SelectedIndex = 0
            ' Yes to the download, the CSV saved as Csv, and No to opening it in the data view.
            Dim Csv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")
            Dim Seen As New List(Of String)
            Using Answering As IDisposable = Every(Sub()
                                              ' A message box is answered Yes. The save dialog is
                                              ' filled once with Csv and its Save is clicked after
                                              ' the handler returns.
                                              Dim Box As Form = If(Modal("MessageBoxForm"), Modal("DialogForm"))
                                              If Box Is Nothing Then
                                              ElseIf Box.GetType.Name = "MessageBoxForm" Then
                                                  Box.DialogResult = DialogResult.Yes
                                              ElseIf Box.Tag Is Nothing Then
                                                  Box.Tag = Csv
                                                  CalFileTests.All(Box).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Csv
                                                  Box.BeginInvoke(New Action(AddressOf CalFileTests.All(Box).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick))
                                              End If
                                              End Sub), No As IDisposable = Answer(DialogResult.No, Seen)
                Reader.SaveSingleCmdClick(Nothing, EventArgs.Empty)
                ' Done when the 1024-byte download exists and the No to opening the data view has
                ' been given.
                Assert.True(PumpUntil(Function() File.Exists(Temp) AndAlso New FileInfo(Temp).Length = 1024 AndAlso Seen.Count > 0))
                Dim Lines As String() = File.ReadAllLines(Csv)
                File.Delete(Csv)
                Assert.Equal(17, Lines.Length) ' the header and every record, the last one too
                Assert.Equal({"1.100,100", "2.600,115"}, {Lines(1), Lines.Last()})
                ' The CSV's name is not taken for the calibration's file, which Save would write over.
                Assert.Equal("", GetType(ConfigReader).GetField("m_SaveFileName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Reader))
                ' Save Single must have set command flag &H10.
                Assert.Equal(&H10, Unit.Commands And &H10)

                Reader.DeleteAllCmdClick(Nothing, EventArgs.Empty)
                ' Flag 8 empties SD, so the listing has nothing left to announce.
                Assert.True(PumpUntil(Function() (Unit.Commands And 8) <> 0 AndAlso Unit.SD.Count = 0))
                Assert.Empty(Files.Items)
            End Using
            Done(Main, Reader)
        End Using
    End Sub

    ''' <summary>
    ''' Windows > Boot Loader sends a firmware file line by line, past a blank line, resending a
    ''' line the loader refuses; the calibration window's SW Update warns of firmware for another
    ''' product.
    ''' </summary>
    <Fact>
    Public Sub BootLoaderSendsFirmwareLinesAndSWUpdateWarnsOfAnotherProduct()
        Dim Main As MainForm = StartTests.StartOffline()
        Dim Firmware As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".sff")
        File.WriteAllLines(Firmware, {"S00600004844521B", "S1D15C999546F722FD4ACF01D70EA4D3A8D80ADBDD", "", "S9030000FC"})
        ' With Noks = 1 the first line is refused and resent, so the S0 line appears twice and the
        ' blank line never does.
        Using Unit As New ScriptedUnit(Unique("")) With {.Noks = 1}
            Dim Flash = Sub()
                            Dim Loader As Form = Modal("CANBootLoader")
                            If Loader IsNot Nothing AndAlso Loader.Tag Is Nothing Then
                                Loader.Tag = "flashing"
                                Find(Of TextBox)(Loader, "PathTxt").Text = Firmware
                                Loader.BeginInvoke(Sub() Find(Of Button)(Loader, "button2").PerformClick())
                            End If
                        End Sub
            Using A As IDisposable = Answer(DialogResult.Yes), E As IDisposable = Every(Flash)
                Main.BootLoaderToolStripMenuItemClick(Nothing, EventArgs.Empty)
            End Using
            Assert.Equal({"S00600004844521B", "S00600004844521B", "S1D15C999546F722FD4ACF01D70EA4D3A8D80ADBDD", "S9030000FC"}, Unit.Lines)

            ' SW Update: No to saving the calibration and to the product warning.
            Dim Reader As ConfigReader = Connect(Main)
            Dim Seen As New List(Of String)
            Using A As IDisposable = Answer(DialogResult.No, Seen), E As IDisposable = Every(Sub()
                                                          Flash()
                                                          ' After two No answers (saving the calibration and
                                                          ' the product warning) the loader is closed, so
                                                          ' nothing is flashed.
                                                          If Seen.Count = 2 Then Modal("CANBootLoader")?.Close()
                                                      End Sub)
                Reader.TsFlashCmdClick(Nothing, EventArgs.Empty)
            End Using
            Assert.Contains(Seen, Function(s) s.Contains("the current device has a product name of TestBox"))
            ' Still four lines: SW Update sent nothing.
            Assert.Equal(4, Unit.Lines.Count)
            Done(Main, Reader)
        End Using
        ' Deleted only after the unit and every dialog using the file are done.
        File.Delete(Firmware)
    End Sub
End Class
