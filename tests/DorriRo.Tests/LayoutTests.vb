Imports System.IO
Imports System.Reflection
Imports CalnoLin
Imports DorriRo
Imports ICSharpCode.SharpZipLib.Zip
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The main window's layout, favourite, appearance and Help jobs. Handlers behind a file dialog are
''' tested through the method that the dialog's path goes to.
''' </summary>
<Collection("CAN analyser")>
Public Class LayoutTests

    Private Shared Function Start() As MainForm
        ' Clears the shared parameter store first, so parameters left by earlier tests do not leak
        ' in.
        CANProcessorMessages.Instance.m_CANParameters.Clear()
        Return StartTests.StartOffline(Fresh:=True)
    End Function

    ''' <summary>Calls a method, or reads a property or field, that the main form keeps to itself.</summary>
    Private Shared Function Inner(ByVal Main As MainForm, ByVal Name As String, ParamArray Args As Object()) As Object
        ' Only non-public instance members are searched, so public members are not found here.
        Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim Method As MethodInfo = GetType(MainForm).GetMethod(Name, Flags)
        ' A method is looked for first, then a property, then a field; Args is used only for a
        ' method.
        If Method IsNot Nothing Then Return Method.Invoke(Main, Args)
        Dim Prop As PropertyInfo = GetType(MainForm).GetProperty(Name, Flags)
        Return If(Prop IsNot Nothing, Prop.GetValue(Main), GetType(MainForm).GetField(Name, Flags).GetValue(Main))
    End Function

    Private Shared Function Windows(ByVal Main As MainForm) As String()
        ' Tab forms are listed as "Tab " plus their caption, other windows by type name, sorted so
        ' the asserts do not depend on docking order.
        Return Main.MainDock.Contents.Cast(Of DockContent).Select(Function(c) If(TypeOf c Is TabForm, "Tab " & c.Text, c.GetType.Name)).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>A parameter and a tab, saved as File > Save Layout does.</summary>
    Private Shared Function SaveLayout(ByVal Main As MainForm) As String
        ' L.Speed at 0x123 is the value the reopen tests read back.
        CANProcessorMessages.Instance.AddNewCANParameter(New CANProcessorMessages.CANParameter With {.Name = "L.Speed", .MsgID = &H123, .Len = 16, .Gain = 1, .Format = "", .Unit = ""})
        Call New TabForm With {.Text = "Engine Data"}.Show(Main.MainDock, DockState.Document)
        ' A fresh GUID folder, so Directory.GetFiles later sees only this save.
        Dim Slf As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "Test.slf")
        Directory.CreateDirectory(Path.GetDirectoryName(Slf))
        ' The dock XML is written to Slf first, then SaveProjectAsXML writes the same path; the
        ' saved file ends up as a zip with a single entry.
        Main.MainDock.SaveAsXml(Slf)
        Assert.True(CBool(Inner(Main, "SaveProjectAsXML", Slf)))
        Return Slf
    End Function

    Private Shared Sub NewLayout(ByVal Main As MainForm)
        Using Answer(DialogResult.Yes)
            ' Calls the New handler directly, with its confirmation answered Yes.
            Main.TsNewCmdClick(Nothing, EventArgs.Empty)
        End Using
    End Sub

    Private Shared Function Shown(Of T As Form)() As T
        ' The first visible open form of type T, or Nothing when none is shown.
        Return Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
    End Function

    <Fact>
    Public Sub NewLayoutKeepsTheCANWindowsAndOpensACalibration()
        Dim Main As MainForm = Start()
        Call New TabForm With {.Text = "Old"}.Show(Main.MainDock, DockState.Document)
        CANProcessorMessages.Instance.AddNewCANParameter(New CANProcessorMessages.CANParameter With {.Name = "L.Old"})
        NewLayout(Main)
        ' After New, only the three CAN windows stay, and the parameters are cleared.
        Assert.Equal({"CANMsgSelect", "CANRxWindow", "ConfigReader"}, Windows(Main))
        Assert.Empty(CANProcessorMessages.Instance.m_CANParameters)
        Main.Close()
    End Sub

    <Fact>
    Public Sub SavedLayoutIsOneZippedEntryAndReopensFromRecent()
        Dim Main As MainForm = Start()
        Dim Slf As String = SaveLayout(Main)
        Using Zip As New ZipFile(Slf)
            Assert.Equal({"Layout.spf"}, Zip.Cast(Of ZipEntry).Select(Function(z) z.Name))
        End Using
        ' Clears the layout, so whatever appears next can only have come from the file.
        NewLayout(Main)

        ' Open Layout adds the file to Recent; its item opens it.
        CType(Inner(Main, "m_MRU"), MRU).AddToMRU(Slf)
        ' The calibration window it opens can't find DiagCodes.txt beside the test's ZenroZa: it says so.
        Using Answer(DialogResult.OK)
            ' Single throws unless exactly one Recent item carries the "MRU:" tag for this path.
            CType(Inner(Main, "recentToolStripMenuItem"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).Single(Function(i) CStr(i.Tag) = "MRU:" & Slf).PerformClick()
        End Using
        Assert.Equal({"CANMsgSelect", "CANRxWindow", "ConfigReader", "Tab Engine Data"}, Windows(Main))
        Assert.Equal(&H123UI, CANProcessorMessages.Instance.GetCANParameterByName("L.Speed").MsgID)
        ' The folder holds only Test.slf, so saving leaves no other file beside it.
        Assert.Equal({"Test.slf"}, Directory.GetFiles(Path.GetDirectoryName(Slf)).Select(AddressOf Path.GetFileName))
        ' A recent file moved away since is reported, not thrown out of the menu.
        Dim Seen As New List(Of String)
        CType(Inner(Main, "m_MRU"), MRU).AddToMRU(Slf & ".moved")
        ' An empty pick list with Seen collects the texts of the message boxes shown meanwhile.
        Using CalFileTests.Pick({}, Seen:=Seen)
            CType(Inner(Main, "recentToolStripMenuItem"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).Single(Function(i) CStr(i.Tag) = "MRU:" & Slf & ".moved").PerformClick()
        End Using
        ' Exactly one message: the missing file is reported once.
        Assert.Equal({"Error Loading previous layout"}, Seen)
        Main.Close()
        Directory.Delete(Path.GetDirectoryName(Slf), True)
    End Sub

    <Fact>
    Public Sub OriginalLayoutIsReadFromPlainXml()
        Dim Main As MainForm = Start()
        ' The same path with the .spf extension; the zip itself stays at .slf.
        Dim Spf As String = Path.ChangeExtension(SaveLayout(Main), ".spf")
        ' Copies the zip's single entry out as a plain XML file beside it.
        Using Zip As New ZipFile(Path.ChangeExtension(Spf, ".slf")), Entry As Stream = Zip.GetInputStream(Zip.GetEntry("Layout.spf")), Plain As FileStream = File.Create(Spf)
            Entry.CopyTo(Plain)
        End Using
        NewLayout(Main)
        ' Reads the plain XML directly, with no zip involved.
        Inner(Main, "LoadProjectFromXML", Spf)
        Assert.Equal(&H123UI, CANProcessorMessages.Instance.GetCANParameterByName("L.Speed").MsgID)
        Main.Close()
        Directory.Delete(Path.GetDirectoryName(Spf), True)
    End Sub

    <Fact>
    Public Sub FavouritesAreAddedSwitchedAndDeleted()
        Dim Main As MainForm = Start()
        ' A random 8-character name, so favourites left in the program folder by other runs never
        ' clash.
        Dim Name As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim AddFavourite = Sub(Fav As String, Item As String)
                               ' While the item is clicked, every poll fills and confirms the
                               ' favourite dialog whenever one is visible.
                               Using Every(Sub()
                                               Dim F As FavouriteLayoutEdit = Shown(Of FavouriteLayoutEdit)()
                                               If F Is Nothing Then Return
                                               Find(Of Control)(F, "txtLayoutName").Text = Fav
                                               Find(Of Button)(F, "OKCmd").PerformClick()
                                           End Sub)
                                   CType(Inner(Main, Item), ToolStripMenuItem).PerformClick()
                               End Using
                           End Sub
        Call New TabForm With {.Text = "First"}.Show(Main.MainDock, DockState.Document)
        AddFavourite(Name & "a", "AddNewFavouriteToolStripMenuItem")
        NewLayout(Main)
        ' The second favourite is made after New, so only the first one holds the First tab.
        AddFavourite(Name & "b", "AddNewFavouriteToolStripMenuItem")
        Dim Favourites As ToolStripComboBox = CType(Inner(Main, "LayoutFavouritesComboBox"), ToolStripComboBox)
        ' The combo shows the favourite added last.
        Assert.Equal(Name & "b", Favourites.Text)
        ' Renamed to its own name, the overwrite confirmed: the favourite keeps its file.
        Using Answer(DialogResult.OK)
            AddFavourite(Name & "b", "RenameCurrentFavouriteToolStripMenuItem")
        End Using
        Assert.True(File.Exists(Path.Combine(ProgramDir, "LayoutFavourites", Name & "b.slf")))

        Using Answer(DialogResult.OK)
            ' Selecting a favourite loads it; the message box shown during the load is answered
            ' OK.
            Favourites.SelectedItem = Name & "a"
        End Using
        ' The First tab comes back with favourite a.
        Assert.Contains("Tab First", Windows(Main))

        Dim Delete As ToolStripMenuItem = CType(Inner(Main, "DeleteExistingToolStripMenuItem"), ToolStripMenuItem)
        Using Answer(DialogResult.OK)
            For Each Fav As String In {Name & "a", Name & "b"}
                ' Each favourite is deleted through its own item in the Delete menu, found by
                ' text.
                Delete.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = Fav).PerformClick()
            Next
        End Using
        Assert.DoesNotContain(Name & "a", Favourites.Items.Cast(Of String))
        Assert.False(File.Exists(Path.Combine(ProgramDir, "LayoutFavourites", Name & "b.slf")))
        ' A damaged favourite is reported, not thrown out of the list.
        Dim Seen As New List(Of String)
        File.WriteAllText(Path.Combine(ProgramDir, "LayoutFavourites", Name & "c.slf"), "not a layout")
        ' The list is refreshed after the damaged file is written, so that file appears as an
        ' entry.
        Inner(Main, "UpdateFavouriteLayouts", "")
        Using CalFileTests.Pick({}, Seen:=Seen)
            Favourites.SelectedItem = Name & "c"
        End Using
        ' The file is removed before the assert, so it is gone even if the assert fails.
        File.Delete(Path.Combine(ProgramDir, "LayoutFavourites", Name & "c.slf"))
        Assert.Equal({"Error Loading previous layout"}, Seen)
        Main.Close()
    End Sub

    <Fact>
    Public Sub PropertiesEditTheSkinThatTheTabsAreDrawnWith()
        Dim Main As MainForm = Start()
        Using Answer(DialogResult.OK)
            ' Opens a calibration window, whose message box is answered OK, so there is a document
            ' pane with tabs to draw.
            Main.TsCfgCmdClick(Nothing, EventArgs.Empty)
        End Using
        Main.PropertiesToolStripMenuItemClick(Nothing, EventArgs.Empty)
        Dim Props As Properties = Shown(Of Properties)()
        Dim Strip As DockPanelGradient = CType(Props.PropObject, DockPanelSkin).DockPaneStripSkin.DocumentGradient.DockStripGradient
        Strip.StartColor = Color.Red
        Strip.EndColor = Color.Red
        ' The skin change reaches the dock only through this handler, called as the property grid
        ' would.
        Props.PropGridPropertyValueChanged(Nothing, Nothing)

        Dim Tabs As Control = Main.MainDock.Panes.Single(Function(p) p.DockState = DockState.Document).Controls.OfType(Of DockPaneStripBase).Single()
        Using Drawn As New Bitmap(Tabs.Width, Tabs.Height)
            Tabs.DrawToBitmap(Drawn, New Rectangle(Point.Empty, Tabs.Size))
            ' A pixel near the right edge, halfway down the tab strip, must now show the red
            ' gradient.
            Assert.Equal(Color.Red.ToArgb, Drawn.GetPixel(Tabs.Width - 2, Tabs.Height \ 2).ToArgb)
        End Using
        Props.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersion()
        Dim Main As MainForm = Start()
        Dim Texts As String = Nothing
        Using Every(Sub()
                        Dim F As About = Shown(Of About)()
                        If F Is Nothing Then Return
                        ' Collects every control text of the About form, joined with "|", then
                        ' closes the form so the click call can return.
                        Texts = String.Join("|", F.Controls.Cast(Of Control).Select(Function(c) c.Text))
                        F.Close()
                    End Sub)
            Main.AboutToolStripMenuItemClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Contains("Ixbedor iFace", Texts)
        ' The version must be three dot-separated numbers.
        Assert.Matches("Version \d+\.\d+\.\d+", Texts)
        Main.Close()
    End Sub

    <Fact>
    Public Sub CommsMonitorListsCalibrationFramesAndDiagnosticsTheLog()
        Dim Main As MainForm = Start()
        CType(Inner(Main, "commsMonitorToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        ' The monitor and the log window are opened before the calibration window, so they see its
        ' traffic from the start.
        CType(Inner(Main, "DiagnosticsToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Using Answer(DialogResult.OK)
            Main.TsCfgCmdClick(Nothing, EventArgs.Empty)
        End Using
        Dim Monitor As CommsMonitor = Main.MainDock.Contents.OfType(Of CommsMonitor).Single()
        Dim Diag As Diagnostics = Main.MainDock.Contents.OfType(Of Diagnostics).Single()

        ' A new calibration window talks to ID 0, so the unit answers on ID 1: its calibration size.
        Main.MainDock.Contents.OfType(Of ConfigReader).Last().NewCANData(New iFaceCANMsg With {.ID = 1, .DataLength = 8, .Data = {&HA1, 0, 16, 0, 0, 0, 0, 0}}, 0)
        Dim Coms As ListView = Find(Of ListView)(Monitor, "ComsLst")
        ' Pumps window messages until the monitor lists both the read request and the reply.
        Assert.True(PumpUntil(Function() Coms.Items.Count = 2))
        Assert.Equal({"Config Reads required 4", "Rx: CalSize 16"}, Coms.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))

        ' A warning logged through DebugLog must show up as the log list's first row, with the
        ' text in column 4.
        ZalviRio.DebugLog.Instance.LogEvent("Tests", "LayoutTests", "T.diagnostics", ZalviRio.DebugLog.enumDebugEventType.Warning)
        Dim Log As ListView = Find(Of ListView)(Diag, "LogLst")
        Assert.True(PumpUntil(Function() Log.VirtualListSize > 0 AndAlso Log.Items(0).SubItems(4).Text = "T.diagnostics"))
        Main.Close()
    End Sub

    <Fact>
    Public Sub AnUnknownActivationCodeIsRefusedAndActivatesNothing()
        Dim Main As MainForm = Start()
        ' The five activation settings read as one comma-joined string, each "False" by default,
        ' so any change shows in a single compare.
        Dim Flags = Function() String.Join(",", {"SuperUser", "WGC", "APS", "Dash", "Production"}.Select(Function(f) GetSetting("ZalvaTia", "Activation", f, "False")))
        Dim Before As String = Flags()
        Dim Refusal As String = Nothing, StillOpen As Boolean
        Using Every(Sub()
                        Dim Box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(b) b.GetType.Name = "MessageBoxForm")
                        Dim F As ActivateFrm = Shown(Of ActivateFrm)()
                        If Box IsNot Nothing Then
                            Refusal = Box.Text
                            Box.Close()
                        ElseIf F IsNot Nothing AndAlso Refusal Is Nothing AndAlso Find(Of Control)(F, "CodeTxt").Text = "" Then
                            Find(Of Control)(F, "CodeTxt").Text = "not-a-code"
                            ' BeginInvoke runs the OK click after this poll returns, so the
                            ' message box it opens is not shown from inside the poller.
                            F.BeginInvoke(Sub() Find(Of Button)(F, "OKCmd").PerformClick())
                        ElseIf F IsNot Nothing AndAlso Refusal IsNot Nothing Then
                            ' The form is still open after the refusal, so a bad code does not
                            ' close the dialog.
                            StillOpen = True
                            F.Close()
                        End If
                    End Sub)
            Main.ActivateToolStripMenuItemClick(Nothing, EventArgs.Empty)
        End Using
        Assert.Equal("Activation Error", Refusal)
        Assert.True(StillOpen)
        ' The settings are unchanged, so the bad code activated nothing.
        Assert.Equal(Before, Flags())
        Main.Close()
    End Sub
End Class
