Imports System.IO
Imports System.Text
Imports DorriRo
Imports ZenroZa
Imports K = DorriRo.Tests.ZenrozaImage.Kind

''' <summary>
''' Calibration files offline, as the user works them in the calibration window and the File menu:
''' load, edit, save, compare and merge, history, and extraction from firmware. Files are made by
''' ZenrozaImage; the file dialogs are answered as a user would (see Pick).
''' </summary>
<Collection("CAN analyser")>
Public Class CalFileTests
    Implements IDisposable

    ''' <summary>
    ''' xunit makes a new instance for each test, so each test gets its own folder, which Dispose
    ''' deletes with everything in it.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "calfile-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Nine characters, unique per instance; the history file in CalHistory is named after it, so
    ''' Dispose removes only this test's file.
    ''' </summary>
    Private ReadOnly Serial As String = "H" & Guid.NewGuid().ToString("N").Substring(0, 8)

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' ZenroZa reads DiagCodes.txt from its own folder, which xunit's shadow copy moves.
        Dim Codes As String = Path.Combine(Path.GetDirectoryName(GetType(FlashConfig).Assembly.Location), "DiagCodes.txt")
        ' Copied only when absent: File.Copy without overwrite would throw on a copy an earlier
        ' test already made.
        If Not File.Exists(Codes) Then File.Copy(Path.Combine(ProgramDir, "DiagCodes.txt"), Codes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A snapshot in reverse order, since closing changes OpenForms; setting DialogResult on a
        ' modal form ends its ShowDialog, while other forms are closed outright.
        For Each F As Form In Application.OpenForms.Cast(Of Form).Reverse().ToArray()
            If F.Modal Then F.DialogResult = DialogResult.Cancel Else F.Close()
        Next
        Directory.Delete(Dir, True)
        File.Delete(Path.Combine(ProgramDir, "CalHistory", "TestBox_" & Serial & ".sch"))
        File.Delete(Path.Combine(ProgramDir, "LastLayout.lyf")) ' the calibration windows closed with the program stay out of the next start
    End Sub

    ''' <summary>
    ''' The sample image with this test's serial, plus a list option "Mode" (type 82: Forward,
    ''' Backward; set to Backward) on the first tab and what More adds, written to Name.sic.
    ''' </summary>
    Private Function Sic(ByVal Name As String, Optional ByVal HeaderVersion As Integer = 14, Optional ByVal More As Action(Of ZenrozaImage) = Nothing) As String
        Dim Img As ZenrozaImage = ZenrozaImage.Sample()
        Img.Serial = Serial
        Dim Mode As Byte() = Img.Add(K.Conf16, "Mode")
        ZenrozaImage.W(Mode, 0, 1) : ZenrozaImage.W(Mode, 26, 82) : ZenrozaImage.W(Mode, 36, &H101)
        ' More runs after Mode is set up and before Build, so whatever it adds is part of the
        ' built bytes.
        More?.Invoke(Img)
        Dim Bytes As Byte() = Img.Build()
        ' Applied to the built bytes, after Build; AnOlderLayoutOrAnotherProductIsRefused passes 6
        ' here to make a file the program refuses to load.
        ZenrozaImage.W(Bytes, 74, HeaderVersion)
        Dim FileName As String = Path.Combine(Dir, Name & ".sic")
        File.WriteAllBytes(FileName, Bytes)
        Return FileName
    End Function

    Friend Shared Function All(ByVal C As Control) As IEnumerable(Of Control)
        ' Depth first: each child, then all of its descendants, then the next child; the query is
        ' lazy and walks the tree again on each enumeration.
        Return C.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function

    Private Shared Function Button(ByVal F As Control, ByVal Text As String) As Button
        ' Ampersands are stripped so a mnemonic caption such as &Cancel matches Cancel; First
        ' throws if no button matches.
        Return All(F).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Text)
    End Function

    ''' <summary>
    ''' Answers the file dialogs that open from now on, in turn, with Paths: in Mono's open or save
    ''' dialog it types the next path as the file name and presses Open or Save; in the stand-in's
    ''' host (FileDialogExtenders) it waits for that path in the path box, runs Check on the host,
    ''' then presses OK, or Cancel when OK is disabled. Message boxes are closed and their captions
    ''' added to Seen.
    ''' </summary>
    Friend Shared Function Pick(ByVal Paths As String(), Optional ByVal Check As Action(Of Form) = Nothing, Optional ByVal Seen As List(Of String) = Nothing) As IDisposable
        ' Paths are used once each, in order; Last keeps the path most recently typed, so the host
        ' step below can tell its own dialog.
        Dim Queue As New Queue(Of String)(Paths)
        Dim Last As String = Nothing
        Return Every(Sub()
                         Dim Modals As Form() = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                         For Each F As Form In Modals
                             If F.GetType.Name = "MessageBoxForm" Then
                                 Seen?.Add(F.Text)
                                 F.DialogResult = DialogResult.OK
                             ElseIf F.GetType.Name = "DialogForm" AndAlso Queue.Count > 0 Then
                                 Last = Queue.Dequeue()
                                 ' The file name box is taken as the first combo box of DropDown
                                 ' style in the dialog.
                                 All(F).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Last
                                 Dim Go As Button = All(F).OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save")
                                 ' BeginInvoke posts the click so it runs after this callback
                                 ' returns, not inside it.
                                 F.BeginInvoke(New Action(AddressOf Go.PerformClick))
                             End If
                         Next
                         ' While any file dialog is still up, hosts are left for a later round, so
                         ' Check runs only after the inner dialog is gone.
                         If Modals.Any(Function(f) f.GetType.Name = "DialogForm") Then Return
                         For Each F As Form In Modals
                             ' A host counts only when it has a FileDialogControlBase and its
                             ' first text box shows Last; Last is cleared after, so each path
                             ' answers one host at most.
                             If All(F).OfType(Of FileDialogExtenders.FileDialogControlBase).Any() AndAlso F.Controls.OfType(Of TextBox).First().Text = Last Then
                                 Check?.Invoke(F)
                                 Dim OK As Button = F.AcceptButton
                                 ' OK when enabled, else Cancel: a file of another product keeps
                                 ' OK disabled, which is why
                                 ' AnOlderLayoutOrAnotherProductIsRefused gets
                                 ' DialogResult.Cancel.
                                 F.BeginInvoke(New Action(AddressOf If(OK.Enabled, OK, Button(F, "Cancel")).PerformClick))
                                 Last = Nothing
                             End If
                         Next
                     End Sub, 100)
    End Function

    ''' <summary>A calibration window as the toolbar opens it, in the program started offline.</summary>
    Private Shared Function Window() As ConfigReader
        Dim Main As MainForm = StartTests.StartOffline()
        Main.TsCfgCmdClick(Nothing, EventArgs.Empty)
        ' Last takes the newest calibration window among the dock's contents, expected to be the
        ' one the toolbar click just opened.
        Return Main.MainDock.Contents.OfType(Of ConfigReader).Last()
    End Function

    Private Shared Function Status(ByVal Reader As ConfigReader) As String
        Return Find(Of StatusStrip)(Reader, "SSLoggerLbl").Items("TsStatusLbl").Text
    End Function

    Private Shared Function Setting(ByVal Reader As ConfigReader, ByVal Name As String) As ConfigText.ConfigTxt
        ' Single over all tabs: a name that is missing or shown twice throws instead of picking a
        ' wrong control.
        Return All(Find(Of TabControl)(Reader, "CfgTabs")).OfType(Of ConfigText.ConfigTxt).Single(Function(c) c.ParamName = Name)
    End Function

    <Fact>
    Public Sub LoadPreviewsTheFileAndOpensItForOfflineEditing()
        Dim Reader As ConfigReader = Window()
        Dim Preview As String = ""
        ' Check runs while the host is still open, before OK, so the preview is read from its
        ' controls, each control's text joined with a bar.
        Using Pick({Sic("a")}, Sub(Host) Preview = String.Join("|", All(Host).Select(Function(c) c.Text)))
            Reader.LoadCalCmdClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Contains("|Product Name: TestBox", Preview)
        Assert.Contains("|SW Version: 1.0|", Preview)
        Assert.Equal("Offline Edit Mode", Status(Reader))
        Assert.Equal(Serial, Reader.FlashCfg.SerialNumber)
        Assert.Equal("1 Main", Find(Of TabControl)(Reader, "CfgTabs").TabPages(0).Text)
        Assert.Equal("12.5", Setting(Reader, "Boost").ParamValue)
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub AnOlderLayoutOrAnotherProductIsRefused()
        Dim Seen As New List(Of String)
        ' The files are for TestBox, as the preview in the test above shows, so this dialog sees
        ' another product.
        Dim Dlg As New IxbedorOpenDlg With {.ConnectedProd = "OtherBox"}
        ' Both files are written when the array is built; the old one, with header version 6, is
        ' loaded by name below.
        Using Pick({Sic("a"), Sic("old", 6)}, Seen:=Seen)
            ' Open stays disabled for a file of another product, so the dialog can only be cancelled.
            Assert.Equal(DialogResult.Cancel, Dlg.ShowDialog())
            Dim Reader As ConfigReader = Window()
            Assert.Throws(Of Exception)(Sub() Reader.LoadCalFromFilename(Path.Combine(Dir, "old.sic")))
        End Using
        ' One caption only: the refused product raised no message box, and the old file raised
        ' exactly one.
        Assert.Equal({"Loading Error"}, Seen)
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub EditsInTheTabsReachTheCalibration()
        Dim Reader As ConfigReader = Window()
        Reader.LoadCalFromFilename(Sic("a"))
        ' Typing a value and Enter, then picking from a list, as ConfigTxt reports them.
        Dim Boost As ConfigText.ConfigTxt = Setting(Reader, "Boost")
        Dim Box As TextBox = All(Boost).OfType(Of TextBox).First()
        Box.Text = "13.0"
        ' The text is set first; the keypresses then go through ConfigTxt's own handler, and Enter
        ' (character 13) makes the value reach the calibration.
        Boost.ParamTxtKeyPress(Box, New KeyPressEventArgs("0"c))
        Boost.ParamTxtKeyPress(Box, New KeyPressEventArgs(ChrW(13)))
        Dim Mode As ConfigText.ConfigTxt = Setting(Reader, "Mode")
        ' Clicked first, as a user opens the list, then index 0, Forward, replaces the file's
        ' Backward.
        Mode.ParamCmbMouseClick(Nothing, EventArgs.Empty)
        All(Mode).OfType(Of ComboBox).First().SelectedIndex = 0
        Assert.Equal("13.0", Reader.FlashCfg.GetValueFromName("Boost"))
        Assert.Equal("Forward", Reader.FlashCfg.GetValueFromName("Mode"))
        Assert.Equal("Forward", All(Mode).OfType(Of ComboBox).First().Text)
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub TableSwitchedToFullSizeTakesItsMargins()
        ' As the comparison shows an input's table: its dimensions set first, then full size.
        Dim Tbl As New ConfigText.InterpTable With {.xDimension = 10, .yDimension = 2}
        Tbl.FullSize = True
        ' For 10 × 2 that is 391 by 71 pixels.
        Assert.Equal(New Size(10 * 35 + 41, 2 * 25 + 21), Tbl.Size)
    End Sub

    <Fact>
    Public Sub TableCellTakesOnlyANumberOnEnter()
        Dim Tbl As New ConfigText.InterpTable With {.xDimension = 3, .yDimension = 2, .Values = {{"0", "5"}, {"1", "6"}, {"2", "7"}}}
        ' A click on the value cell of column 1, then a lone minus sign and Enter.
        Tbl.InterpTableMouseDown(Tbl, New MouseEventArgs(MouseButtons.Left, 1, 100 + 38 + 5, 15 + 5, 0))
        ' The click at x = 143, y = 20 lands in Values(1, 1), which starts as "6"; a lone minus is
        ' not a number, so Enter keeps 6.
        Tbl.InterpTableKeyPress(Tbl, New KeyPressEventArgs("-"c))
        Tbl.InterpTableKeyPress(Tbl, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("6", Tbl.Values(1, 1))
        Tbl.InterpTableKeyPress(Tbl, New KeyPressEventArgs("-"c))
        Tbl.InterpTableKeyPress(Tbl, New KeyPressEventArgs("2"c))
        Tbl.InterpTableKeyPress(Tbl, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("-2", Tbl.Values(1, 1))
    End Sub

    <Fact>
    Public Sub GainOnA2DTableKeepsEachCellsDecimals()
        Dim Tbl As New ConfigText.InterpTable With {.xDimension = 3, .yDimension = 3, .xFormat = "F0", .yFormat = "F1", .zFormat = "F2",
            .Values = {{"", "1.0", "2.0"}, {"10", "1.00", "1.50"}, {"20", "2.00", "2.50"}}}
        ' A drag from the y axis cell of row 1 to the body cell at (2,2), then a gain of 2.
        Tbl.InterpTableMouseDown(Tbl, New MouseEventArgs(MouseButtons.Left, 1, 100 + 5, 15 + 5, 0))
        ' The move with the left button held extends the selection from the first press to x =
        ' 181, y = 35.
        Tbl.InterpTableMouseMove(Tbl, New MouseEventArgs(MouseButtons.Left, 0, 100 + 2 * 38 + 5, 2 * 15 + 5, 0))
        ' The gain arrives as Enter in a ToolStripTextBox named Multiply holding 2.
        Tbl.HandleEnterKey(New ToolStripTextBox With {.Name = "Multiply", .Text = "2"}, New KeyPressEventArgs(ChrW(13)))
        ' Cast reads Values in order of the first index: at index 0 the "" stays and 1.0, 2.0
        ' become 2.0, 4.0 with one decimal; at indices 1 and 2 the first cells 10 and 20 stay and
        ' the rest double with two decimals, 1.50 becoming 3.00.
        Assert.Equal({"", "2.0", "4.0", "10", "2.00", "3.00", "20", "4.00", "5.00"}, Tbl.Values.Cast(Of String))
    End Sub

    <Fact>
    Public Sub LoggerRowEditReachesTheChannelItShows()
        ' After Log1, a channel with no name and no source, which gets no row, then Log3 on V16.
        Dim Reader As ConfigReader = Window()
        ' The unnamed channel sits between Log1 and Log3, so Log3 is channel index 2 though it
        ' shows in only the second row.
        Reader.LoadCalFromFilename(Sic("a", More:=Sub(Img)
                                                      Img.Add(K.Logger, "")
                                                      ZenrozaImage.W(Img.Add(K.Logger, "Log3"), 16, &H202)
                                                  End Sub))
        Dim Page As TabPage = Find(Of TabPage)(Reader, "Logger")
        CType(Page.Parent, TabControl).SelectedTab = Page
        Dim Row As ListViewItem = Find(Of ListView)(Reader, "Loggerexlst").Items.Cast(Of ListViewItem).Single(Function(r) r.SubItems(1).Text = "Log3")
        ' The row text counts the unnamed channel: Log3 is Channel 3.
        Assert.Equal("Channel 3", Row.Text)
        ' A click on its Trigger cell.
        Assert.True(PumpUntil(Function() Row.SubItems(3).Bounds.Width > 0))
        Dim Cell As Rectangle = Row.SubItems(3).Bounds
        ' OnMouseUp is protected, so it is reached by reflection, three pixels inside the Trigger
        ' cell.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Row.ListView, {New MouseEventArgs(MouseButtons.Left, 1, Cell.X + 3, Cell.Y + 3, 0)})
        ' Index 2, not the row's index 1, proves the edit reached the channel the row shows.
        Assert.True(Reader.FlashCfg.m_LoggerChans(2).Trigger)
        Assert.Equal({"Log1", "", "Log3"}, Reader.FlashCfg.m_LoggerChans.Select(Function(c) c.Name))
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub AFileOpenedFromTheShellLaterOpensInTheRunningProgram()
        Window()
        Dim Args As New ObjectModel.ReadOnlyCollection(Of String)({Sic("later-on")})
        ' OpenAgain is private; the arguments carry the file path as a later instance's command
        ' line, with bringToForeground False.
        GetType(MainForm).GetMethod("OpenAgain", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(DefaultMainForm(), {Nothing, New Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs(Args, False)})
        Assert.Contains(Serial, DefaultMainForm().MainDock.Contents.OfType(Of ConfigReader).Select(Function(c) c.FlashCfg?.SerialNumber))
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub NamesAndSerialsAreKeptShort()
        Dim Reader As ConfigReader = Window()
        Reader.LoadCalFromFilename(Sic("a"))
        Find(Of TextBox)(Reader, "CalNameTxt").Text = "ANameLongerThanFifteen"
        Reader.CalNameTxtKeyUp(Nothing, New KeyEventArgs(Keys.Enter))
        ' The 22-character name is cut to its first 15.
        Assert.Equal("ANameLongerThan", Reader.FlashCfg.ConfigName)
        DefaultMainForm().Close()

        Dim Seen As New List(Of String)
        Dim Sn As New SerialNumber With {.SerialNumber = "ABCDEFGHIJKL"}
        Using Answer(DialogResult.OK, Seen)
            Sn.OKCmdClick(Nothing, EventArgs.Empty)
        End Using
        ' Twelve characters are refused with one message, and DialogResult None keeps the dialog
        ' from closing.
        Assert.Contains("Serial number is too long", Seen.Single())
        Assert.Equal(DialogResult.None, Sn.DialogResult)
    End Sub

    <Fact>
    Public Sub SavedFileLoadsBackWithTheEditsAndNotes()
        Dim Reader As ConfigReader = Window()
        Reader.LoadCalFromFilename(Sic("a"))
        Reader.FlashCfg.UpdateConfigurableFromName("13.0", "Boost")
        ' A change the unit acknowledged is flagged unsaved; Save (no file yet) and Save As, cancelled, leave it so.
        Dim Needed As Reflection.FieldInfo = GetType(ConfigReader).GetField("m_SaveFileNeeded", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Needed.SetValue(Reader, True)
        ' Every modal that opens, from Save first and then Save As, is cancelled, so neither
        ' writes a file.
        Using Every(Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.DialogResult = DialogResult.Cancel))
            Reader.SaveCalibCmdClick(Nothing, EventArgs.Empty)
            Reader.SaveAsCmdClick(Nothing, EventArgs.Empty)
        End Using
        Assert.True(CBool(Needed.GetValue(Reader)))
        Dim Saved As String = Path.Combine(Dir, "saved.sic")
        ' Check sets the notes on the save host's IxbedorSaveDlg before OK is pressed.
        Using Pick({Saved}, Sub(Host) All(Host).OfType(Of IxbedorSaveDlg).Single().CalNotes = "Edited offline")
            Reader.SaveAsCmdClick(Nothing, EventArgs.Empty)
        End Using
        Assert.False(CBool(Needed.GetValue(Reader)))
        Dim Again As New FlashConfig(Saved, Nothing)
        Assert.Equal("13.0", Again.GetValueFromName("Boost"))
        Assert.StartsWith("Edited offline", Again.CalibrationNotes.CalNotes)
        Assert.Equal("saved", Again.ConfigName)
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub OptionListIsExportedAsText()
        Dim Reader As ConfigReader = Window()
        Reader.LoadCalFromFilename(Sic("a"))
        Dim Txt As String = Path.Combine(Dir, "options.txt")
        ' What Ctrl+Shift+click on Save runs; a test can't hold the keys.
        Using Pick({Txt})
            GetType(ConfigReader).GetMethod("ExportTxtCalList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Reader, Nothing)
        End Using
        Dim Lines As String() = File.ReadAllLines(Txt)
        ' A tab's name comes first, without the number its tab shows ("1 Main"); its options
        ' follow, each after a tab character.
        Assert.Equal("Main", Lines(0))
        Assert.Contains(vbTab & "Mode", Lines)
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub CompareShowsTheDifferencesAndSavesWhatWasShown()
        Window() ' the program's calibration window loads the list texts that the values show with
        Dim Other As String = Sic("b")
        Dim Cal2 As New FlashConfig(Other, Nothing)
        Cal2.UpdateConfigurableFromName("13.0", "Boost")
        Cal2.UpdateConfigurableFromName("0", "Mode")
        Cal2.m_GearTables(0).m_GearTable.GearTable(1) = 5
        Cal2.m_GearMaps(0).m_GearMap.GearTable(1) = 7
        ' Calibration 1 is a fresh file a; calibration 2 differs in Boost, in Mode (index 0,
        ' Forward), and in one gear table and one gear map entry, giving the four nodes checked
        ' below.
        Dim Cmp As New CalCompare(New FlashConfig(Sic("a"), Nothing), Cal2, False)
        Cmp.Show()
        Dim Tree As TreeView = Find(Of TreeView)(Cmp, "DiffTree")
        Assert.Equal({"Calibration"}, Tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal({"Boost", "Mode", "GT", "GM"}, Tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' Unchecked, Mode keeps calibration 1's value in the merge.
        Tree.Nodes(0).Nodes(1).Checked = False
        Dim Merge As String = Path.Combine(Dir, "merge.sic"), Two As String = Path.Combine(Dir, "two.sic")
        ' Merge answers the merge save, Two the save of calibration 2.
        Using Pick({Merge, Two})
            Cmp.SaveMergeClick(Nothing, EventArgs.Empty)
            Cmp.ToolStripButton2Click(Nothing, EventArgs.Empty)
        End Using
        Dim Merged As New FlashConfig(Merge, Nothing), Saved2 As New FlashConfig(Two, Nothing)
        ' Checked differences take calibration 2's values: Boost 13.0 and gear values 5 and 7.
        Assert.Equal({"13.0", "Backward"}, {Merged.GetValueFromName("Boost"), Merged.GetValueFromName("Mode")})
        Assert.Equal({5S, 7S}, {Merged.m_GearTables(0).m_GearTable.GearTable(1), Merged.m_GearMaps(0).m_GearMap.GearTable(1)})
        Assert.Equal({"13.0", "Forward"}, {Saved2.GetValueFromName("Boost"), Saved2.GetValueFromName("Mode")})
        Cmp.Close()

        ' Both files must be picked before the comparison opens.
        Dim Load As New CalCompareLoad
        Load.OKCmdClick(Nothing, EventArgs.Empty)
        Assert.Equal(DialogResult.None, Load.DialogResult)
        DefaultMainForm().Close()
    End Sub

    <Fact>
    Public Sub HistoryEntriesAreComparedSavedAndImported()
        Dim Cfg As New FlashConfig(Sic("a"), Nothing)
        Dim Changed As New FlashConfig(Sic("a"), Nothing)
        Changed.UpdateConfigurableFromName("13.0", "Boost")
        ' Minutes back from now, so entries made with larger numbers are older.
        Dim Entry = Function(Minutes As Integer, Bytes As Byte()) New FlashConfig.SaveConfigHistoryEntry With {.DateTimeOffset = Now.AddMinutes(-Minutes), .Description = "At " & Minutes, .UserName = "u", .MachineName = "m", .CalibrationData = Bytes}
        Dim Sch As String = Cfg.GetSaveHistoryFilePath(""), Two As String = Path.Combine(Dir, "two.sch"), Import As String = Path.Combine(Dir, "import.sch")
        ' The unit's history has two entries; the file to import has those and a third.
        Cfg.SaveConfigChangeToHistoryFile(Entry(30, Changed.FlashCfgBytes))
        ' Trace: entries at 30 (Boost 13.0) and 20 minutes go into the unit's history, which is
        ' copied to two.sch; the 10-minute entry makes the three-entry import.sch; two.sch then
        ' puts the unit's history back to two entries.
        Cfg.SaveConfigChangeToHistoryFile(Entry(20, Cfg.FlashCfgBytes))
        File.Copy(Sch, Two)
        Cfg.SaveConfigChangeToHistoryFile(Entry(10, Cfg.FlashCfgBytes))
        File.Copy(Sch, Import)
        File.Copy(Two, Sch, True)

        Dim List As New CalibrationHistoryList
        List.Show()
        Dim Rows As ListView = Find(Of ListView)(List, "folvModuleList")
        Rows.Items.Cast(Of ListViewItem).Single(Function(r) r.SubItems(1).Text = Serial).Selected = True
        Dim Seen As New List(Of String)
        Dim History As Form = Nothing
        Dim Tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        ' The timer finds the history window once; History guards against a second catch, and
        ' BeginInvoke runs the jobs from the window's own message loop after this tick.
        AddHandler Tmr.Tick, Sub()
                                 Dim H As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is CalibrationHistory)
                                 If H Is Nothing OrElse History IsNot Nothing Then Return
                                 History = H
                                 Tmr.Stop()
                                 H.BeginInvoke(New Action(Sub() HistoryJobs(H, Import, Seen)))
                             End Sub
        Tmr.Start()
        ' The assertion below relies on the jobs having run, and the window having closed, by the
        ' time this call returns.
        List.TVDoubleClick(Nothing, EventArgs.Empty)
        Assert.Equal({"2 entries", "Compare: Calibration", "Boost 13.0", "3 entries"}, Seen)
        List.Close()
    End Sub

    ''' <summary>In the history window: compares both entries, saves the older one, imports a file.</summary>
    Private Sub HistoryJobs(ByVal H As Form, ByVal Import As String, ByVal Seen As List(Of String))
        Dim Rows As ListView = Find(Of ListView)(H, "exlvCalibrationHistory")
        Dim Tools As ToolStrip = Find(Of ToolStrip)(H, "ToolStrip1")
        Seen.Add(Rows.VirtualListSize & " entries")
        Rows.SelectedIndices.Add(0) : Rows.SelectedIndices.Add(1)
        Dim Compared As New System.Windows.Forms.Timer With {.Interval = 100}
        ' The comparison window is caught by its own timer, its first tree node recorded, and then
        ' cancelled.
        AddHandler Compared.Tick, Sub()
                                      Dim C As CalCompare = Application.OpenForms.OfType(Of CalCompare).FirstOrDefault()
                                      If C Is Nothing Then Return
                                      Compared.Stop()
                                      Seen.Add("Compare: " & Find(Of TreeView)(C, "DiffTree").Nodes(0).Text)
                                      C.DialogResult = DialogResult.Cancel
                                  End Sub
        Compared.Start()
        Tools.Items("tsbCompare").PerformClick()
        ' Row 1 is the 30-minute entry made from Changed, as the Boost 13.0 read back from the
        ' saved file shows.
        Rows.SelectedIndices.Clear() : Rows.SelectedIndices.Add(1)
        Dim Saved As String = Path.Combine(Dir, "entry.sic")
        Using Pick({Saved, Import})
            Tools.Items("tsbSaveCalibrationToFile").PerformClick()
            Seen.Add("Boost " & New FlashConfig(Saved, Nothing).GetValueFromName("Boost"))
            Tools.Items("tsbImportHistory").PerformClick()
        End Using
        ' Three, not five: the two imported entries already in the history are not added again.
        Seen.Add(Rows.VirtualListSize & " entries")
        H.Close()
    End Sub

    ''' <summary>Motorola S3 records of Data at Address, 32 bytes a record.</summary>
    Private Shared Function SRecords(ByVal Address As Integer, ByVal Data As Byte()) As String
        Dim Text As New StringBuilder("S0030000FC" & vbCrLf)
        For i As Integer = 0 To Data.Length - 1 Step 32
            Dim Rec As New List(Of Byte) From {0}
            ' Reverse turns BitConverter's little-endian bytes into the big-endian address the
            ' record needs, on a little-endian machine.
            Rec.AddRange(BitConverter.GetBytes(Address + i).Reverse())
            Rec.AddRange(Data.Skip(i).Take(32))
            ' The count includes its own placeholder slot, which equals address plus data plus the
            ' checksum still to come: 1 + 4 + 32 = 37, or 25 hex, for a full record.
            Rec(0) = CByte(Rec.Count)
            ' The checksum is the ones' complement of the low byte of the sum of count, address
            ' and data.
            Rec.Add(CByte((Not Rec.Sum(Function(b) CInt(b))) And &HFF))
            Text.AppendLine("S3" & BitConverter.ToString(Rec.ToArray()).Replace("-", ""))
        Next
        Return Text.ToString()
    End Function

    <Fact>
    Public Sub CalibrationIsExtractedFromFirmwareAndLoads()
        Dim Code As Byte() = Enumerable.Range(0, 64).Select(Function(i) CByte(i)).ToArray()
        Dim Fw As String = Path.Combine(Dir, "fw.suf"), Extracted As String = Path.Combine(Dir, "extracted.sic")
        ' The calibration file sits at 8000 hex, between two code blocks at 1000 and 20000 hex.
        File.WriteAllText(Fw, SRecords(&H1000, Code) & SRecords(&H8000, File.ReadAllBytes(Sic("a"))) & SRecords(&H20000, Code))
        Dim Reader As ConfigReader = Window()
        Using Pick({Fw, Extracted})
            ' The firmware path answers the open dialog and the extracted path the save.
            DefaultMainForm().ExtractCalibrationFromFirmwareToolStripMenuItemClick(Nothing, EventArgs.Empty)
        End Using
        Reader.LoadCalFromFilename(Extracted)
        Assert.Equal(Serial, Reader.FlashCfg.SerialNumber)
        Assert.Equal("Offline Edit Mode", Status(Reader))
        DefaultMainForm().Close()

        ' A record whose checksum is wrong is left out, so the calibration it held is not found.
        Dim Bad As String = File.ReadAllText(Fw).Replace("S325000080004978", "S325000080004979")
        Dim SRec As New FirmwareReader.SRecReader
        SRec.ReadAndParseFile(New StreamReader(New MemoryStream(Encoding.ASCII.GetBytes(Bad))))
        Assert.Null(SRec.FwFlashCfg)
    End Sub
End Class
