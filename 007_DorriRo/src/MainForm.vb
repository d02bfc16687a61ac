' Main window of a CAN analyser and calibration tool that hosts every tool window in a dock panel
' and saves and restores their arrangement as layouts. The constructor sets up logging, culture,
' the CAN singletons, the dock panel and which menus are visible. On Shown,
' ShowCANSelectionAndLoad connects to hardware and rebuilds the last layout through the LoadLayout
' callback. A layout file is the dock panel's XML plus an extra element holding CAN parameters,
' tab controls and message-selection details, and it is zipped for .slf files. Closing,
' reconnecting and loading all tear down every docked window and the shared CAN parameter list
' before rebuilding them. A 250 ms timer polls CANWrapper for the status bar and retries the
' connection after a disconnect.
#Region " Option Statements "

Imports System.IO
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel

Imports System.Xml
Imports ICSharpCode.SharpZipLib.Zip


Imports WeifenLuo.WinFormsUI
Imports WeifenLuo.WinFormsUI.Docking


Imports ZenroZa
Imports CalnoLin
Imports FirmwareReader
Imports ZalviRio
Imports ZedGraph
Imports JCS
#End Region


Public Class MainForm




    'Version String
    Private m_oSplashScreen As SplashScreen
    ''' <summary>
    ''' Debug log singleton kept here so closing can log a final event and dispose it.
    ''' </summary>
    Private m_oDebugLog As DebugLog
    ''' <summary>
    ''' Only one diagnostics window is tracked; opening another closes and disposes the previous one
    ''' first.
    ''' </summary>
    Private m_oDiagnostics As Diagnostics
    ''' <summary>
    ''' Remote connection singleton, disposed and cleared when the form closes.
    ''' </summary>
    Private m_oRemoteConnection As CalnoLin.RemoteConnection

    ''' <summary>
    ''' Each tick swaps the title between the plain title and the same title with a beta suffix.
    ''' </summary>
    Private WithEvents m_oFlashTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Phase of the title flash: True shows the plain title, False shows the suffixed one.
    ''' </summary>
    Private m_bFlash As Boolean
    ''' <summary>
    ''' Built once in the constructor from the assembly version and reused by MainForm_Load and the
    ''' flash timer.
    ''' </summary>
    Private m_sFormTitle As String




    ''' <summary>
    ''' Lowest analyser firmware revision that gets the full transmit window. TsCANTransmitClick
    ''' parses the firmware text, so "1.8" or "2.0" opens CANTransmit and "1.7" opens
    ''' Simple_CAN_Send.
    ''' </summary>
    Public Const CANTransmit_SupportRevision As Single = 1.8


#Region "Main Code"

    ''' <summary>
    ''' The field is created where it is declared, so this property returns the same panel from the
    ''' constructor onwards. LoadSkin reads it before InitializeComponent runs.
    ''' </summary>
    Public ReadOnly Property MainDock As SkinDockPanel
        Get
            Return m_mainDock
        End Get
    End Property
    ''' <summary>
    ''' Autosave layout beside the executable. Because the name contains "lyf", SaveProjectAsXML
    ''' leaves this file as plain XML instead of zipping it.
    ''' </summary>
    Private _LAST_LAYOUT As String = Path.GetDirectoryName(Application.ExecutablePath) & "\LastLayout.lyf"
    ''' <summary>
    ''' Cleared on closing after its last save and disconnect, so a second closing pass skips
    ''' SaveandDisconnectCAN.
    ''' </summary>
    Private m_CANWrapping As CANWrapper
    Private m_mainDock As New SkinDockPanel
    ''' <summary>
    ''' Created in MainFormShown over the recent-files menu. Its MRUOpenFile event is routed to
    ''' LoadRecentLayout.
    ''' </summary>
    Private WithEvents m_MRU As MRU
    Private AlreadyOpen As Boolean = False

    ''' <summary>
    ''' Set by DisconnectedAnalyser and cleared by ConnectedAnalyser. CANAliveTmrTick uses it to
    ''' choose between the connected display and the reconnect loop.
    ''' </summary>
    Private m_Disconnected As Boolean
    ''' <summary>
    ''' Substring that the reconnect loop in CANAliveTmrTick looks for in each enumerated device
    ''' name. It is set from the selection dialog or, at disconnect time, from the wrapper's current
    ''' device name.
    ''' </summary>
    Private m_ReconnectName As String

    ''' <summary>
    ''' The order matters: logging is set up first so the start-up event is recorded, the dock panel
    ''' and skin exist before the designer controls, and menu visibility is set only after
    ''' InitializeComponent has created the menu items.
    ''' </summary>
    Public Sub New()

        Dim VersionString() As String = Me.GetType.Assembly.GetName.Version.ToString.Split("."c)
        Dim sCalVersion As String = String.Format("V{0}.{1}.{2}", VersionString(0), VersionString(1), VersionString(2))
        m_sFormTitle = String.Format("Ixbedor iFace {0}", sCalVersion)
        'Create a debug log

        Dim sDebugFileDir As String
        sDebugFileDir = String.Format("{0}\DebugLog", Path.GetDirectoryName(Application.ExecutablePath))
        m_oDebugLog = DebugLog.Instance
        m_oDebugLog.Setup(sDebugFileDir, "DebugLog")
        DebugLog.Instance.LogEvent(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, Me.GetType.Name, String.Format("Ixbedor iFace  {0} Starting Up", sCalVersion), DebugLog.enumDebugEventType.WARNING)
        ' Fixes number parsing and formatting on the UI thread to a "." decimal separator, for
        ' example for Single.TryParse of the firmware text in TsCANTransmitClick.
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-GB")
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo("en-GB")

        ' The singletons are touched here so they exist before any window subscribes to
        ' CANMessageRcvd or reads the parameter list.
        m_oRemoteConnection = RemoteConnection.Instance
        m_CANWrapping = CANWrapper.Instance
        CANProcessorMessages.Instance()
        m_mainDock.BackgroundImageLayout = ImageLayout.Center
        m_mainDock.BackgroundImage = My.Resources.IxbedorLogo
        m_mainDock.Dock = DockStyle.Fill

        ToolStripManager.Renderer = New MyToolStripRenderer()
        m_mainDock.DocumentStyle = DocumentStyle.DockingWindow
        ' The dock panel is added to Controls before the designer controls, so its Fill docking
        ' takes the space left after the menus and status bar are docked.
        Me.Controls.Add(Me.m_mainDock)
        LoadSkin()

        'This is required for the windows forms designer
        InitializeComponent()

        ' These items start hidden. HelpToolStripMenuItemClick reveals the comms monitor and
        ' diagnostics entries only while a modifier key is held.
        commsMonitorToolStripMenuItem.Visible = False
        DiagnosticsToolStripMenuItem.Visible = False
        LeakTestToolStripMenuItem.Visible = False

        ' Runs after InitializeComponent because it sets Visible on designer-created menu items.
        ProductionOptions()
        ' Restores the favourite selected last session. If its file has gone,
        ' UpdateFavouriteLayouts resets the selection to empty.
        UpdateFavouriteLayouts(My.Settings.FavouriteLayoutSelected)
        ' For a single-instance application, the command line of a later launch arrives here
        ' instead of starting a second window.
        AddHandler My.Application.StartupNextInstance, AddressOf OpenAgain
        ' The form starts fully transparent. The splash screen created in MainForm_Load is given
        ' this form.
        Me.Opacity = 0
    End Sub

    ''' <summary>
    ''' Runs after the constructor, so the BackColor set here replaces the ControlLight colour that
    ''' LoadSkin gave the dock panel.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'create the instance of the splash screen
        m_oSplashScreen = New SplashScreen(Me)
        m_oSplashScreen.Show()

        Me.Text = m_sFormTitle

        m_mainDock.BackColor = Color.FromArgb(255, 231, 232, 235)
    End Sub
    ''' <summary>
    ''' Opens one calibration window for each command-line argument that contains ".sic", for
    ''' example "C:\my-cals\cal.sic".
    ''' </summary>
    Private Sub CommandProcessing()
        'this handels the command passd for file association
        For Each Line As String In My.Application.CommandLineArgs
            ' The match is case-sensitive and can fall anywhere in the argument, so "cal.SIC" is
            ' skipped.
            If Line.Contains(".sic") Then
                Dim Calib As New ConfigReader
                Calib.Text = "Calibration"
                ' The window is subscribed to incoming frames before it is shown, and the file is
                ' loaded only after it is docked as a document.
                AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Calib.NewCANData
                Calib.Show(m_mainDock, DockState.Document)
                Calib.LoadCalFromFilename(Line)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same handling as CommandProcessing, but for the arguments of a later launch. Each matching
    ''' argument adds another calibration document beside the windows already open.
    ''' </summary>
    Private Sub OpenAgain(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)
        'this handels the command passd for file association
        For Each Line As String In e.CommandLine
            If Line.Contains(".sic") Then
                Dim Calib As New ConfigReader
                Calib.Text = "Calibration"
                AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Calib.NewCANData
                Calib.Show(m_mainDock, DockState.Document)
                Calib.LoadCalFromFilename(Line)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads ZalvaTia\Activation flags, and only the exact string "True" enables a feature. Items
    ''' are only ever shown here, never hidden. toolStripSeparator2 appears when any of WGC, APS or
    ''' Dash is active.
    ''' </summary>
    Private Sub ProductionOptions()
        'works out which options are activated
        If GetSetting("ZalvaTia", "Activation", "WGC", "False") = "True" Then
            BoostCfgCmd.Visible = True
            boostControllerToolStripMenuItem.Visible = True
            toolStripSeparator2.Visible = True
        End If
        If GetSetting("ZalvaTia", "Activation", "APS", "False") = "True" Then
            aPSConfigurationToolStripMenuItem.Visible = True
            aPSTestingToolStripMenuItem.Visible = True
            toolStripSeparator2.Visible = True
            tsAPSCmd.Visible = True
        End If
        If GetSetting("ZalvaTia", "Activation", "Dash", "False") = "True" Then
            DashCfgCmd.Visible = True
            dashConfigurationToolStripMenuItem.Visible = True
            toolStripSeparator2.Visible = True
        End If
        ' Unlike the other three flags, Production does not show toolStripSeparator2.
        If GetSetting("ZalvaTia", "Activation", "Production", "False") = "True" Then
            productionToolStripMenuItem.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Shutdown order: the recent list is disposed, then the CAN layer saves the layout and
    ''' disconnects, then the remote link closes. The debug log goes last so the "Closed" event is
    ''' still written, with a one-second pause before it is disposed.
    ''' </summary>
    Sub MainFormFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        m_MRU.Dispose()

        'dispose of controls

        If m_CANWrapping IsNot Nothing Then

            Me.SaveandDisconnectCAN()
            m_CANWrapping = Nothing
        End If

        If m_oRemoteConnection IsNot Nothing Then
            m_oRemoteConnection.Dispose()
            m_oRemoteConnection = Nothing
        End If

        If m_oDebugLog IsNot Nothing Then
            DebugLog.Instance.LogEvent(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, Me.GetType.Name, "Ixbedor iFace Closed", DebugLog.enumDebugEventType.WARNING)
            Thread.Sleep(1000)
            m_oDebugLog.Dispose()
            m_oDebugLog = Nothing
        End If

        'If the splash screen is still open, tell it to close
        If Not m_oSplashScreen Is Nothing Then
            m_oSplashScreen.Close()
        End If


    End Sub
    Private Sub SaveandDisconnectCAN()
        ' The analyser handlers are removed first, so a disconnect raised during shutdown does not
        ' set m_Disconnected and start the reconnect loop.
        RemoveHandler m_CANWrapping.CANDisconnected, AddressOf Me.DisconnectedAnalyser
        RemoveHandler m_CANWrapping.CANConnected, AddressOf Me.ConnectedAnalyser
        m_CANWrapping.Unsubscribe()

        ' The loop runs backwards because closing a window removes it from Contents. A forward
        ' index would skip the entry after each one closed.
        For i As Integer = m_mainDock.Contents.Count - 1 To 0 Step -1
            Dim dockForm As DockContent = CType(m_mainDock.Contents(i), DockContent)
            ' Hidden windows are closed before saving so they are left out of LastLayout.lyf.
            If dockForm.IsHidden Then
                ' Detaching from the panel before Close takes the window out of Contents straight
                ' away.
                dockForm.DockPanel = Nothing
                dockForm.Close()
            End If
        Next

        ' The dock panel must write the file first, because SaveProjectAsXML reloads that same
        ' file and appends the project element to it.
        m_mainDock.SaveAsXml(_LAST_LAYOUT)
        SaveProjectAsXML(_LAST_LAYOUT)

        ' With the layout saved, every remaining window is closed, so reconnecting or exiting
        ' starts from an empty panel.
        For i As Integer = m_mainDock.Contents.Count - 1 To 0 Step -1
            Dim dockForm As DockContent = CType(m_mainDock.Contents(i), DockContent)
            dockForm.DockPanel = Nothing
            dockForm.Close()
        Next

        ' The received-message list is cleared only when Disconnect reports success. The parameter
        ' list is cleared in every case.
        If m_CANWrapping.Disconnect() Then
            CANProcessorMessages.CANMsgList.Clear()
        End If
        CANProcessorMessages.Instance.m_CANParameters.Clear()

        ColourScheme.Default.Save()

    End Sub

#Region "File Commands"

    ''' <summary>
    ''' Only brings an already-docked DutySim to the front. When none is docked, it returns without
    ''' creating one.
    ''' </summary>
    Public Sub TSShowDutySimCmdClick(sender As Object, e As EventArgs)
        'This function checks to see if a duty simulator is already open, if it is it moves the focus to that dutsim rather than creating another one
        For Each content As DockContent In m_mainDock.Contents
            If TypeOf content Is DutySim Then
                content.Show()
                Return
            End If
        Next

    End Sub
    ''' <summary>
    ''' Proposes the first free "TabN" name by scanning the open documents once in their current
    ''' order. For example, documents Tab1 then Tab2 give the proposal Tab3.
    ''' </summary>
    Public Sub TsAddTabCmdClick(sender As Object, e As EventArgs) Handles TsAddTabCmd.Click, addTabToolStripMenuItem.Click
        Dim nameform As New TabName
        'Lookup the tab pages
        'self giving a suitable default name
        Dim i As Integer = 1
        Dim NewTabName As String = "Tab" & i

        For Each File As IDockContent In m_mainDock.Documents
            If CType(File, DockContent).Text = NewTabName Then
                i += 1
                NewTabName = "Tab" & i
            End If
        Next

        nameform.NewTabName = NewTabName
        ' The dialog may change the proposed name. Nothing is created unless it returns OK.
        If nameform.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tabRecord As New TabForm
            tabRecord.Text = nameform.NewTabName
            ' The tab's Text is also its key in the saved layout: SaveProjectAsXML names its XML
            ' element after this text, and LoadProjectFromXML matches it back.
            tabRecord.Show(Me.m_mainDock, WeifenLuo.WinFormsUI.Docking.DockState.Document)
        End If
        nameform.Dispose()

    End Sub
#End Region


    ''' <summary>
    ''' Callback for DockPanel.LoadFromXml that builds one window per persisted entry. Exact type
    ''' names are tried first. Persist strings that carry extra state are then matched by substring
    ''' and passed to the window's constructor. Some windows are rebuilt only when the SuperUser
    ''' flag or their feature flag reads exactly "True"; otherwise Nothing is returned and no window
    ''' is created for that entry. Any exception is logged and turned into Nothing.
    ''' </summary>
    Private Function LoadLayout(ByVal PersistString As String) As DockContent
        'this function is used to create instances of the various forms on the screen


        Try
            ' Here I want to load the layout from the file.
            Select Case PersistString
                ' Each case compares against the full type name, including the namespace.
                Case GetType(CANRxWindow).ToString
                    Return New CANRxWindow
                ' Calibration windows are subscribed to CAN frames here, because a window rebuilt
                ' from a layout is not given the handler anywhere else.
                Case GetType(ConfigReader).ToString

                    Dim newform As New ConfigReader
                    newform.Text = "Calibration"
                    AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
                    Return newform

                Case GetType(DutySim).ToString
                    ' The duty simulator is rebuilt only for SuperUser, with no separate feature
                    ' flag.
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" Then
                        Dim newform As New DutySim
                        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
                        Return newform
                    End If
                    Return Nothing
                Case GetType(BoostControlSetup).ToString
                    ' "Or" reads both settings every time; the result is the same as a
                    ' short-circuit test.
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" _
                        Or GetSetting("ZalvaTia", "Activation", "WGC", "False") = "True" Then
                        Return New BoostControlSetup
                    End If
                    Return Nothing
                Case GetType(APSProdTest).ToString
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" _
                        Or GetSetting("ZalvaTia", "Activation", "APS", "False") = "True" Then
                        Return New APSProdTest
                    End If
                    Return Nothing
                Case GetType(DashSetup).ToString
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" _
                       Or GetSetting("ZalvaTia", "Activation", "Dash", "False") = "True" Then
                        Return New DashSetup
                    End If
                    Return Nothing
                Case GetType(ShiftSim).ToString
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" Then
                        Dim newform As New ShiftSim
                        newform.Text = "Lap Simulator"
                        Return newform
                    End If
                    Return Nothing
                Case GetType(APSConfig).ToString
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" _
                        Or GetSetting("ZalvaTia", "Activation", "APS", "False") = "True" Then
                        Dim newform As New APSConfig
                        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
                        Return newform
                    End If
                    Return Nothing
                Case GetType(Signoff).ToString
                    If GetSetting("ZalvaTia", "Activation", "SuperUser", "False") = "True" Then
                        Return New Signoff
                    End If
                    Return Nothing
                Case Else
                    ' The order of these tests decides the window type. A string containing both
                    ' "cantransmit" and "dataview" becomes a CANTransmit, and every test except
                    ' "Tab." ignores case.
                    If PersistString.ToLower.Contains("canmsgselect") Then
                        Dim dummy As DockContent = New CANMsgSelect(PersistString)
                        Return dummy
                    ElseIf PersistString.Contains("Tab.") Then
                        Dim TabForm As New TabForm
                        ' The tab name is everything after the first "." with "__" turned back
                        ' into spaces, so "Tab.My__Tab" gives "My Tab".
                        TabForm.Text = PersistString.Substring(PersistString.IndexOf(".") + 1).Replace("__", " ")
                        Return TabForm
                    ElseIf PersistString.ToLower.Contains("cantransmit") Then
                        Dim canTransmitForm As New CANTransmit(PersistString)
                        Return canTransmitForm
                    ElseIf PersistString.ToLower.Contains("cansimpsend") Then
                        Dim canSimpSend As New Simple_CAN_Send(PersistString)
                        Return canSimpSend
                    ElseIf PersistString.ToLower.Contains("dataview") Then
                        Dim DataView As New DataView(PersistString)
                        Return DataView
                    ElseIf PersistString.ToLower.Contains("obd2") Then
                        Dim OBD2 As New OBD2Viewer(PersistString)
                        Return OBD2
                    End If
                    Return Nothing
            End Select
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Handler for picks from the recent-files list. A recent file is not a favourite, so the
    ''' favourite selection is cleared after loading.
    ''' </summary>
    Private Sub LoadRecentLayout(ByVal sFile As String)

        Try
            LoadProjectFromFile(sFile)
            UpdateFavouriteLayouts("")
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("An error has occured whilst loading this layout, please try and load another layout", "Error Loading previous layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The recent list is created before connecting, so layouts loaded later can add to it.
    ''' </summary>
    Public Sub MainFormShown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        m_MRU = New MRU(Me.recentToolStripMenuItem)
        AddHandler m_MRU.MRUOpenFile, AddressOf LoadRecentLayout

        ShowCANSelectionAndLoad()
        ' DriveInfo needs a drive root, so the Logs path beside the executable is reduced to its
        ' root, for example "C:\".
        Dim hddinfo As New DriveInfo(Path.GetPathRoot(Path.GetDirectoryName(Application.ExecutablePath) & "\Logs"))

        ' 2147483648 bytes is 2 × 1024³, so the warning shows at 2 GiB or less of free space on
        ' that drive.
        If hddinfo.AvailableFreeSpace <= 2147483648 Then
            Me.HDDWarnLbl.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Startup connection rules. With exactly one device whose name contains "ixbedor", it
    ''' connects at the saved baud. With one device that doesn't match, or an empty list, it neither
    ''' connects nor asks. With more than one device it shows the selection dialog. With Nothing it
    ''' offers offline mode. The last layout is restored in every case.
    ''' </summary>
    Private Sub ShowCANSelectionAndLoad()
        ' Nothing and an empty array are different results here: only Nothing leads to the offline
        ' question.
        Dim _ListOfAvailableDevices() As String = m_CANWrapping.EnumerateDevices()

        If _ListOfAvailableDevices IsNot Nothing Then
            If _ListOfAvailableDevices.Length = 1 Then

                If _ListOfAvailableDevices(0).ToLower.Contains("ixbedor") Then
                    ' The saved baud text is compared in lower case. A value outside these five
                    ' cases attaches the handlers below without calling Connect.
                    Select Case My.Settings.LastBaud.ToLower

                        Case "2mbit/s"
                            m_CANWrapping.Connect(_ListOfAvailableDevices(0), CANWrapper.enumBaud.BAUD_2000k)
                        Case "1mbit/s"
                            m_CANWrapping.Connect(_ListOfAvailableDevices(0), CANWrapper.enumBaud.BAUD_1000k)
                        Case "500kbit/s"
                            m_CANWrapping.Connect(_ListOfAvailableDevices(0), CANWrapper.enumBaud.BAUD_500k)
                        Case "250kbit/s"
                            m_CANWrapping.Connect(_ListOfAvailableDevices(0), CANWrapper.enumBaud.BAUD_250k)
                        Case "125kbit/s"
                            m_CANWrapping.Connect(_ListOfAvailableDevices(0), CANWrapper.enumBaud.BAUD_125k)
                    End Select

                    ' The handlers are attached only after a connection attempt, so
                    ' DisconnectedAnalyser and ConnectedAnalyser never run when no device is
                    ' chosen.
                    AddHandler m_CANWrapping.CANDisconnected, AddressOf Me.DisconnectedAnalyser
                    AddHandler m_CANWrapping.CANConnected, AddressOf Me.ConnectedAnalyser
                End If
            ElseIf _ListOfAvailableDevices.Length > 1 Then
                'show list
                Dim _SearchForm As New CANSelection
                ' If the dialog is cancelled, nothing is connected and no handlers are attached.
                If _SearchForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    'Connect to the analyser
                    Select Case _SearchForm.SelectedHWBaud.ToLower

                        Case "2mbit/s"
                            m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_2000k)
                        Case "1mbit/s"
                            m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_1000k)
                        Case "500kbit/s"
                            m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_500k)
                        Case "250kbit/s"
                            m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_250k)
                        Case "125kbit/s"
                            m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_125k)
                    End Select

                    AddHandler m_CANWrapping.CANDisconnected, AddressOf Me.DisconnectedAnalyser
                    AddHandler m_CANWrapping.CANConnected, AddressOf Me.ConnectedAnalyser
                End If
            End If
        Else
            ' Answering Yes means run offline and skips the selection dialog. Any other answer
            ' opens the dialog, where a remote connection can also be picked.
            If Windows.Forms.DialogResult.Yes <> IxbedorMessageFrm.Show(Me, "No analysers detected", "No analysers were detected, do you want to run in offline mode?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE) Then
                Dim _SearchForm As New CANSelection
                If _SearchForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    'Connect to the analyser

                    AddHandler m_CANWrapping.CANDisconnected, AddressOf Me.DisconnectedAnalyser
                    AddHandler m_CANWrapping.CANConnected, AddressOf Me.ConnectedAnalyser

                    ' A remote connection ignores the hardware name and baud and goes through
                    ' ConnectRemoteiFace.
                    If Not _SearchForm.RemoteiFaceConnection Then
                        Select Case _SearchForm.SelectedHWBaud.ToLower

                            Case "2mbit/s"
                                m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_2000k)
                            Case "1mbit/s"
                                m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_1000k)
                            Case "500kbit/s"
                                m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_500k)
                            Case "250kbit/s"
                                m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_250k)
                            Case "125kbit/s"
                                m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_125k)
                        End Select
                    Else
                        m_CANWrapping.ConnectRemoteiFace()
                    End If

                    ' Stored here so the reconnect loop in CANAliveTmrTick can find the same
                    ' hardware again.
                    m_ReconnectName = _SearchForm.SelectedHWName
                End If
            End If
        End If

        ' Restoration runs whatever happened with the connection. When the layout loads, a
        ' calibration window is ensured and the command-line .sic files are opened. With no layout
        ' file, those arguments are not processed.
        Dim _LastLayout As FileInfo = New FileInfo(_LAST_LAYOUT)
        If _LastLayout.Exists Then
            Try
                m_mainDock.LoadFromXml(_LAST_LAYOUT, New DeserializeDockContent(AddressOf LoadLayout))
                DoFlashCalWindowChk()
                CommandProcessing()
            Catch ex As Exception
                DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
                MessageBox.Show("An error occured loading the layout please check the layout and try again. If the issues repeats it may require a new layout to be created", "Error during layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            'load the default layout
            Dim TxForm As New CANMsgSelect("")
            TxForm.Show(Me.m_mainDock, DockState.DockLeft)
            Dim RXForm As New CANRxWindow
            RXForm.Show(Me.m_mainDock, DockState.DockBottom)
            DoFlashCalWindowChk()
        End If
        ' Project data is read even when LoadFromXml threw. LoadProjectFromXML catches its own
        ' errors and matches whatever windows exist.
        If _LastLayout.Exists Then LoadProjectFromXML(_LAST_LAYOUT)
    End Sub
    ''' <summary>
    ''' Reconnects by tearing everything down: the alive timer stops, SaveandDisconnectCAN saves the
    ''' layout and closes every window, then the chosen device is connected and the saved layout is
    ''' rebuilt.
    ''' </summary>
    Public Sub CANConnectcmdClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim _SearchForm As New CANSelection
        ' The timer stays off until ConnectedAnalyser runs, so cancelling the dialog leaves the
        ' status bar frozen.
        CANAliveTmr.Enabled = False
        SaveandDisconnectCAN()

        If _SearchForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Connect to the analyser
            AddHandler m_CANWrapping.CANDisconnected, AddressOf Me.DisconnectedAnalyser
            AddHandler m_CANWrapping.CANConnected, AddressOf Me.ConnectedAnalyser

            If Not _SearchForm.RemoteiFaceConnection Then
                Select Case _SearchForm.SelectedHWBaud.ToLower

                    Case "2mbit/s"
                        m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_2000k)
                    Case "1mbit/s"
                        m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_1000k)
                    Case "500kbit/s"
                        m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_500k)
                    Case "250kbit/s"
                        m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_250k)
                    Case "125kbit/s"
                        m_CANWrapping.Connect(_SearchForm.SelectedHWName, CANWrapper.enumBaud.BAUD_125k)
                End Select
            Else
                m_CANWrapping.ConnectRemoteiFace()
            End If

            m_ReconnectName = _SearchForm.SelectedHWName
        End If
        'Load in the previous windows
        Dim _LastLayout As FileInfo = New FileInfo(_LAST_LAYOUT)
        If _LastLayout.Exists Then
            Try
                m_mainDock.LoadFromXml(_LAST_LAYOUT, New DeserializeDockContent(AddressOf LoadLayout))
                DoFlashCalWindowChk()
            Catch ex As Exception
                DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
                MessageBox.Show("An error occured loading the layout please check the layout and try again. If the issues repeats it may require a new layout to be created", "Error during layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            'load the default layout
            Dim TxForm As New CANMsgSelect("")
            TxForm.Show(Me.m_mainDock, DockState.DockLeft)
            Dim RXForm As New CANRxWindow
            RXForm.Show(Me.m_mainDock, DockState.DockBottom)
        End If
        If _LastLayout.Exists Then LoadProjectFromXML(_LAST_LAYOUT)
    End Sub
    ''' <summary>
    ''' Opens one calibration document through TsCfgCmdClick unless a ConfigReader is already
    ''' docked. It runs after every layout load.
    ''' </summary>
    Private Sub DoFlashCalWindowChk()
        For Each content As IDockContent In Me.MainDock.Contents
            If TypeOf (content) Is ConfigReader Then
                Exit Sub
            End If
        Next

        TsCfgCmdClick(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' Remembers the chosen folder for the next save or load. The dock XML is written first and
    ''' SaveProjectAsXML then appends the project data and zips the file; its result is not checked.
    ''' </summary>
    Public Sub SaveLayoutCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles SaveLayoutCmd.Click
        'save the windows layout
        Dim saveFile As New SaveFileDialog
        saveFile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "LayoutDir", "C:\")
        saveFile.Filter = "Ixbedor Layout Files (*.slf)|*.slf"
        'Show the dialogue box
        If (saveFile.ShowDialog = Windows.Forms.DialogResult.OK) Then
            SaveSetting("ZalvaTia", "Directories", "LayoutDir", Path.GetDirectoryName(saveFile.FileName))
            'save the project
            'if sucessfull save the workspace
            m_mainDock.SaveAsXml(saveFile.FileName)
            SaveProjectAsXML(saveFile.FileName)

        End If

    End Sub

    ''' <summary>
    ''' Reloads the file that DockPanel.SaveAsXml has just written and appends a ZalvaTiaLayout
    ''' element under its root, so callers must always write the dock layout to the same path before
    ''' calling this. Returns False after logging and showing an error if any step throws.
    ''' </summary>
    Private Function SaveProjectAsXML(ByVal ProjectName As String) As Boolean
        Try

            Dim config As New XmlDocument
            config.Load(ProjectName)

            Dim newroot As XmlElement = config.CreateElement("ZalvaTiaLayout")

            Dim CANParamNode As XmlElement = config.CreateElement("CANParametersV3")
            Dim TabPageNode As XmlElement = config.CreateElement("TabPages")
            Dim CANMsgSelectNode As XmlElement = config.CreateElement("CANMsgSelect")

            ' Parameters are always written in the V3 element. LoadProjectFromXML still accepts
            ' the two older element names.
            CANProcessorMessages.Instance.WriteCANParameters(config, CANParamNode)

            For Each dockItem As IDockContent In m_mainDock.Contents
                If TypeOf (dockItem) Is TabForm Then
                    ' XML element names cannot contain spaces, so "My Tab" is stored as "My__Tab".
                    ' A tab name holding other characters not allowed in XML names makes
                    ' CreateElement throw, which lands in the Catch below.
                    Dim FileNode As XmlElement = config.CreateElement(CType(dockItem, TabForm).Text.Replace(" ", "__"))
                    CType(dockItem, TabForm).WriteTabControls(config, FileNode)
                    TabPageNode.AppendChild(FileNode)
                End If
            Next

            For Each dockItem As IDockContent In m_mainDock.Contents
                Dim dockForm As DockContent = dockItem
                ' Only the first CANMsgSelect's details are saved, matching LoadProjectFromXML,
                ' which fills only the first one it finds.
                If TypeOf dockForm Is CANMsgSelect Then
                    CANMsgSelectNode.InnerText = CType(dockForm, CANMsgSelect).GetMessageDetailsString
                    Exit For
                End If
            Next

            newroot.AppendChild(CANParamNode)
            newroot.AppendChild(TabPageNode)
            newroot.AppendChild(CANMsgSelectNode)
            ' The element goes under the dock panel's root, giving the path
            ' /DockPanel/ZalvaTiaLayout that LoadProjectFromXML queries.
            config.DocumentElement.AppendChild(newroot)
            ' Save the document to a file

            config.Save(ProjectName)

            'Zip the new project file
            If Not ProjectName.Contains("lyf") Then
                Dim TmpProjectName As String = Path.GetFullPath(ProjectName).Replace(".slf", ".b4z")
                File.Move(ProjectName, TmpProjectName)

                Dim ZipFileToCreate As FileStream = File.Create(ProjectName)
                Dim zipStream As New ZipOutputStream(ZipFileToCreate)
                zipStream.SetLevel(3)
                'Compression Level: 0-9

                Dim Fil As New System.IO.FileInfo(TmpProjectName)

                Dim NewEntry As ZipEntry = New ZipEntry("Layout.spf")
                NewEntry.DateTime = Now
                ' The entry size is set from the uncompressed file before PutNextEntry, so the
                ' entry header carries it.
                NewEntry.Size = Fil.Length

                'Done transfering files add the files
                zipStream.PutNextEntry(NewEntry)

                ' The XML is copied into the zip in 4096-byte chunks.
                Dim buffer(4095) As Byte
                Using stream As System.IO.FileStream = System.IO.File.OpenRead(TmpProjectName)
                    ICSharpCode.SharpZipLib.Core.StreamUtils.Copy(stream, zipStream, buffer)
                End Using

                zipStream.CloseEntry()

                ' With IsStreamOwner set, Close also closes the underlying FileStream, so the zip
                ' on disk is released when this method returns.
                zipStream.IsStreamOwner = True
                zipStream.Close()

                File.Delete(TmpProjectName)
            End If
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("An error occured whilst saving the layout, please ensure the file is not open elsewhere", "Error Saving", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The file is added to the recent list before loading, so it stays listed even if loading
    ''' throws. Loading clears the favourite selection because this file is not a favourite.
    ''' </summary>
    Public Sub LoadLayoutCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles LoadLayoutCmd.Click

        Try
            'open a project from an SPF file
            Dim openfile As New OpenFileDialog
            openfile.Filter = "Ixbedor Layout Files (*.slf)|*.slf|All Files (*.*)|*.*"
            openfile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "LayoutDir", "C:\")

            If (openfile.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                SaveSetting("ZalvaTia", "Directories", "LayoutDir", Path.GetDirectoryName(openfile.FileName))
                m_MRU.AddToMRU(openfile.FileName)

                LoadProjectFromFile(openfile.FileName)
                UpdateFavouriteLayouts("")

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("An error has occured whilst loading this layout, please try and load another layout", "Error Loading previous layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Order of a zipped layout load: CAN subscriptions removed, all windows closed, parameters
    ''' wiped, the zip extracted beside the .slf, the dock XML and project data read from the
    ''' extracted file, float windows closed, and the extracted file deleted. Exceptions reach the
    ''' caller, by which point the old windows are already gone.
    ''' </summary>
    Private Sub LoadProjectFromFile(ByVal sFileName As String)
        'unschedule and remove all cancallback handles
        CANWrapper.Instance.Unsubscribe()

        'remove all windows and close windows
        For i As Integer = m_mainDock.Contents.Count - 1 To 0 Step -1
            Dim dockForm As DockContent = CType(m_mainDock.Contents(i), DockContent)
            dockForm.DockPanel = Nothing
            dockForm.Close()
        Next

        'Wipe all CAN messages parameters
        CANProcessorMessages.Instance.m_CANParameters.Clear()

        Dim FileToLoad As FileStream = System.IO.File.OpenRead(sFileName)

        'Creates the zip file object
        Dim ZippedFiles As New ZipFile(FileToLoad)

        'Get the path to extract the layout to. (Folder containing the project file)
        Dim PathToFiles As String = Path.GetDirectoryName(sFileName) & "\"
        ' Full form of the .slf's folder, used as the prefix every extracted entry must keep.
        Dim LayoutFolder As String = Path.GetFullPath(PathToFiles)

        'Save all files to disk
        Dim NumFileInZip As Integer = ZippedFiles.Count
        For Each Entry As ZipEntry In ZippedFiles
            'Create the zip entries in memory
            If Entry.IsFile Then
                Dim buffer(4095) As Byte
                ' PathToFiles keeps the extracted path, which is then loaded and deleted. For a
                ' file written by SaveProjectAsXML this is the folder plus "Layout.spf".
                PathToFiles = PathToFiles & Entry.Name

                ' GetFullPath resolves ".." segments, so an entry such as "..\other.spf" resolves
                ' above the layout folder, fails the prefix test, and stops the load before
                ' anything is written.
                If Not Path.GetFullPath(PathToFiles).StartsWith(LayoutFolder, StringComparison.OrdinalIgnoreCase) Then
                    ZippedFiles.IsStreamOwner = True
                    ZippedFiles.Close()
                    Throw New InvalidDataException("The layout file contains an entry outside its folder")
                End If

                Dim s As Stream = ZippedFiles.GetInputStream(Entry)

                Using EntryFile As FileStream = File.Create(PathToFiles)
                    ICSharpCode.SharpZipLib.Core.StreamUtils.Copy(s, EntryFile, buffer)
                End Using
            End If
        Next


        ZippedFiles.IsStreamOwner = True
        ZippedFiles.Close()

        'Load the layout
        m_mainDock.LoadFromXml(PathToFiles, New DeserializeDockContent(AddressOf LoadLayout))

        'Load the project settings e.g CAN params, APS params etc
        LoadProjectFromXML(PathToFiles)

        DoFlashCalWindowChk()

        ' Floating windows restored from the layout are closed, working backwards because closing
        ' removes them from the collection.
        For i As Integer = Me.m_mainDock.FloatWindows.Count - 1 To 0 Step -1
            m_mainDock.FloatWindows(i).Close()
        Next
        File.Delete(PathToFiles)
    End Sub
    ''' <summary>
    ''' Reads the project element appended by SaveProjectAsXML: CAN parameters, controls for each
    ''' tab, and the message-selection details. Errors are logged and shown here, not thrown.
    ''' </summary>
    Private Sub LoadProjectFromXML(ByVal ProjectName As String)
        Dim config As New XmlDocument
        ' With no resolver, XmlDocument.Load fetches no external DTDs or entities named in the
        ' file.
        config.XmlResolver = Nothing

        Try
            config.Load(ProjectName)

            ' Only the first parameter format found is read, in the order CANParameters,
            ' CANParametersV2, CANParametersV3.
            Dim root As XmlNode = config.SelectSingleNode("/DockPanel/ZalvaTiaLayout/CANParameters")
            If root IsNot Nothing Then
                CANProcessorMessages.Instance.ReadCANParameters(root)
            Else
                root = config.SelectSingleNode("/DockPanel/ZalvaTiaLayout/CANParametersV2")
                If root IsNot Nothing Then
                    CANProcessorMessages.Instance.ReadCANParametersV2(root)
                Else
                    root = config.SelectSingleNode("/DockPanel/ZalvaTiaLayout/CANParametersV3")
                    If root IsNot Nothing Then
                        CANProcessorMessages.Instance.ReadCANParametersV3(root)
                    End If
                End If
            End If

            root = config.SelectSingleNode("/DockPanel/ZalvaTiaLayout/TabPages")

            If root IsNot Nothing Then
                ' Each saved tab node is matched to an open TabForm by name, with "__" read as a
                ' space. Nodes without a matching tab are skipped, and only the first matching tab
                ' is loaded.
                For Each node As XmlNode In root.ChildNodes
                    For Each window As IDockContent In Me.MainDock.Contents
                        If TypeOf window Is TabForm Then
                            If CType(window, TabForm).Text = node.Name.Replace("__", " ") Then
                                CType(window, TabForm).LoadControlsFromXML(node)
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If

            ' Stays empty when the file has no details element, and the empty string is still
            ' passed to SetMessageDetails.
            Dim sMessageDetails As String = ""
            root = config.SelectSingleNode("/DockPanel/ZalvaTiaLayout/CANMsgSelect")
            If root IsNot Nothing Then
                sMessageDetails = root.InnerText
            End If

            For Each dockItem As IDockContent In Me.m_mainDock.Contents
                Dim dockForm As DockContent = dockItem
                If TypeOf dockForm Is CANMsgSelect Then
                    ' Only the first CANMsgSelect gets the freshly loaded parameters, the details
                    ' and a list refresh.
                    For Each CAN As CANProcessorMessages.CANParameter In CANProcessorMessages.Instance.m_CANParameters
                        CType(dockForm, CANMsgSelect).AddCP(CAN)
                    Next
                    CType(dockForm, CANMsgSelect).SetMessageDetails(sMessageDetails)
                    CType(dockForm, CANMsgSelect).LoadList()
                    Exit For
                End If
            Next


        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("Error Loading Layout" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            config = Nothing
        End Try

    End Sub
    Public Sub ExitToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles exitToolStripMenuItem.Click
        Me.Close()
    End Sub

#Region "Analyser CMDs"

    ''' <summary>
    ''' Only one CANMsgSelect is allowed. A new one is filled from the current parameter list before
    ''' it is docked on the left.
    ''' </summary>
    Public Sub CANParametersToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles cANParametersToolStripMenuItem.Click
        'Check it doet already exist
        For Each content As DockContent In m_mainDock.Contents
            If TypeOf content Is CANMsgSelect Then
                Exit Sub
            End If
        Next

        Dim newform As New CANMsgSelect("")

        For Each Param As CANProcessorMessages.CANParameter In CANProcessorMessages.Instance.m_CANParameters
            newform.AddCP(Param)
        Next
        newform.LoadList()
        newform.Show(Me.m_mainDock, DockState.DockLeft)
    End Sub
    ''' <summary>
    ''' Only one received-frames window is allowed, and it docks at the bottom.
    ''' </summary>
    Public Sub CANMessagesToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles cANMessagesToolStripMenuItem.Click
        For Each content As DockContent In m_mainDock.Contents
            If TypeOf content Is CANRxWindow Then
                Exit Sub
            End If
        Next

        Dim newform As New CANRxWindow
        newform.Show(Me.m_mainDock, DockState.DockBottom)
    End Sub
    ''' <summary>
    ''' No existing-window check here, so each click adds another document.
    ''' </summary>
    Public Sub APSTestingToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles aPSTestingToolStripMenuItem.Click
        Dim SNS As New APSProdTest
        SNS.Show(m_mainDock, DockState.Document)
    End Sub
    Public Sub BoostCfgCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles BoostCfgCmd.Click, boostControllerToolStripMenuItem.Click
        Dim newform As New BoostControlSetup
        newform.Show(m_mainDock, DockState.Document)

    End Sub
    Public Sub DashConfigurationToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles dashConfigurationToolStripMenuItem.Click, DashCfgCmd.Click
        Dim newform As New DashSetup
        newform.Show(m_mainDock, DockState.Document)
    End Sub
    Public Sub CANBootloadCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles CANBootloadCmd.Click
        ' 2047 is 0x7FF, the largest 11-bit standard CAN identifier. The loader is shown modally.
        Dim Bldr As New CANBootLoader("IGNORE")
        Bldr.Text = "CAN boot loader"
        Bldr.CANRxID = 2047
        Bldr.ShowDialog()
    End Sub
    ''' <summary>
    ''' Same as TsCfgCmdClick: each call adds a calibration document subscribed to CAN frames.
    ''' </summary>
    Public Sub ConfigToolStripMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim newform As New ConfigReader
        newform.Text = "Calibration"
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
        newform.Show(m_mainDock, DockState.Document)
    End Sub
    Public Sub LapSimulatorToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles lapSimulatorToolStripMenuItem.Click

        Dim Simulator As New ShiftSim
        Simulator.Text = "Lap Simulator"
        Simulator.Show(m_mainDock, DockState.DockRight)

    End Sub
    ''' <summary>
    ''' Also called by DoFlashCalWindowChk to provide the default calibration document.
    ''' </summary>
    Public Sub TsCfgCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles TsCfgCmd.Click


        Dim newform As New ConfigReader
        newform.Text = "Calibration"
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
        newform.Show(m_mainDock, DockState.Document)
    End Sub
    ''' <summary>
    ''' Only an analyser-type device has its firmware checked. For example "2.0" opens CANTransmit,
    ''' "1.5" opens Simple_CAN_Send, and text that does not parse as a number opens nothing. Any
    ''' other device type always gets Simple_CAN_Send.
    ''' </summary>
    Public Sub TsCANTransmitClick(ByVal sender As Object, ByVal e As EventArgs) Handles TsCANTransmit.Click
        If CANWrapper.Instance.DeviceType = enumDeviceType.Ixbedor_Analyser Then
            Dim FirmwareRev As Single = 0.0
            If Single.TryParse(CANWrapper.Instance.Firmware, FirmwareRev) Then
                If FirmwareRev >= CANTransmit_SupportRevision Then

                    Dim NewForm As New CANTransmit
                    NewForm.Show(m_mainDock, DockState.Document)
                Else
                    Dim NewForm As New Simple_CAN_Send
                    NewForm.Show(m_mainDock, DockState.Document)
                End If
            End If
        Else
            Dim NewForm As New Simple_CAN_Send
            NewForm.Show(m_mainDock, DockState.Document)
        End If

    End Sub
    Public Sub APSConfigurationToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles aPSConfigurationToolStripMenuItem.Click

        Dim newform As New APSConfig
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
        newform.Show(m_mainDock, DockState.Document)
    End Sub
    'IMPORTS
    Public Sub OriginalLayoutToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles originalLayoutToolStripMenuItem.Click
        Try
            'open a project from an SPF file
            Dim openfile As New OpenFileDialog
            openfile.Filter = "Ixbedor Project Files (*.spf)|*.spf"
            openfile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "LegacyLayout", "C:\")

            If (openfile.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                SaveSetting("ZalvaTia", "Directories", "LegacyLayout", Path.GetDirectoryName(openfile.FileName))

                CANWrapper.Instance.Unsubscribe()
                'remove all windows and close windows
                For i As Integer = m_mainDock.Contents.Count - 1 To 0 Step -1
                    Dim dockForm As DockContent = CType(m_mainDock.Contents(i), DockContent)
                    dockForm.DockPanel = Nothing
                    dockForm.Close()
                Next

                CANProcessorMessages.Instance.m_CANParameters.Clear()
                m_mainDock.LoadFromXml(openfile.FileName, New DeserializeDockContent(AddressOf LoadLayout))

                LoadProjectFromXML(openfile.FileName)

                DoFlashCalWindowChk()

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("An error has occured whilst loading this layout, please try an load another layout", "Error Loading previous layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
    Public Sub OpenLayoutToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles openLayoutToolStripMenuItem.Click
        LoadLayoutCmdClick(Me, New EventArgs)
    End Sub
    Public Sub SaveLayoutToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles saveLayoutToolStripMenuItem.Click
        SaveLayoutCmdClick(Me, New EventArgs)
    End Sub
    Public Sub AddTabToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        TsAddTabCmdClick(Me, New EventArgs())
    End Sub
#Region "Application Configuration"

#Region "Layout Favourites"
    '*******************************************************************************************************************************
    '* Name: UpdateFavouriteLayouts

    '* Comments: Subroutine used to update the favourites combo box with the layout favourites from the LayoutFavourites sub folder

    '*******************************************************************************************************************************
    Private Sub UpdateFavouriteLayouts(sSelectedFavourite As String)

        Dim sLayoutNameList As New SortedList(Of String, String)
        Dim bFavouriteFound As Boolean = False

        'Remove the set changed event
        RemoveHandler LayoutFavouritesComboBox.SelectedIndexChanged, AddressOf LayoutFavouritesComboBox_SelectedIndexChanged

        'Add all the favourites
        Dim sFavouritesDirectory As String = String.Format("{0}\LayoutFavourites", Path.GetDirectoryName(Application.ExecutablePath))
        If Directory.Exists(sFavouritesDirectory) Then
            For Each sFavourite As String In Directory.GetFiles(sFavouritesDirectory)
                ' The extension check ignores case, so "Race.SLF" is listed as "Race".
                If Path.GetExtension(sFavourite).ToLower = ".slf" Then
                    Dim sFavouriteName As String = Path.GetFileNameWithoutExtension(sFavourite)
                    ' SortedList keeps the names in sorted order for both the combo and the delete
                    ' menu.
                    sLayoutNameList.Add(sFavouriteName, "")

                    If sSelectedFavourite = sFavouriteName Then
                        bFavouriteFound = True
                    End If

                End If
            Next
        End If

        'If the favourite does not exists anymore reset the form
        If Not bFavouriteFound Then
            sSelectedFavourite = ""
        End If

        'Clear the lists
        For Each DDI As ToolStripMenuItem In DeleteExistingToolStripMenuItem.DropDownItems
            RemoveHandler DDI.Click, AddressOf DeleteFavouriteToolStripMenuItem_Click
        Next

        LayoutFavouritesComboBox.Items.Clear()
        DeleteExistingToolStripMenuItem.DropDownItems.Clear()


        'Add the favourites
        For Each sFavourite As String In sLayoutNameList.Keys

            LayoutFavouritesComboBox.Items.Add(sFavourite)

            Dim ctrlTSDDI As New ToolStripMenuItem(sFavourite)
            AddHandler ctrlTSDDI.Click, AddressOf DeleteFavouriteToolStripMenuItem_Click
            DeleteExistingToolStripMenuItem.DropDownItems.Add(ctrlTSDDI)

        Next

        ' The favourites controls and the delete menu are shown only when at least one favourite
        ' file exists.
        LayoutFavouritesToolStripSeparator.Visible = (sLayoutNameList.Count > 0)
        LayoutFavouritesToolStripLabel.Visible = (sLayoutNameList.Count > 0)
        LayoutFavouritesComboBox.Visible = (sLayoutNameList.Count > 0)
        DeleteExistingToolStripMenuItem.Visible = (sLayoutNameList.Count > 0)

        LayoutFavouritesComboBox.Text = sSelectedFavourite
        SaveCurrentFavouriteToolStripMenuItem.Visible = (Not sSelectedFavourite = "")
        RenameCurrentFavouriteToolStripMenuItem.Visible = (Not sSelectedFavourite = "")
        ' The current name is kept in the Tags, which the save and rename handlers read as the
        ' favourite to act on.
        SaveCurrentFavouriteToolStripMenuItem.Tag = sSelectedFavourite
        RenameCurrentFavouriteToolStripMenuItem.Tag = sSelectedFavourite
        ' Saved in settings so the constructor can restore the selection at the next start.
        My.Settings.FavouriteLayoutSelected = sSelectedFavourite

        'Reset the set changed event
        AddHandler LayoutFavouritesComboBox.SelectedIndexChanged, AddressOf LayoutFavouritesComboBox_SelectedIndexChanged

    End Sub

    '*******************************************************************************************************************************
    '* Name: LayoutFavouritesComboBox_SelectedIndexChanged

    '* Comments: Event handler called when a different favourite layout is selected

    '*******************************************************************************************************************************
    Private Sub LayoutFavouritesComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        ' The sender is the combo. Its Text is the chosen favourite name, which maps to
        ' LayoutFavourites\<name>.slf beside the executable.
        Dim ctrlTSCB As ToolStripComboBox = sender
        Dim sFileName As String = String.Format("{0}\LayoutFavourites\{1}.slf", Path.GetDirectoryName(Application.ExecutablePath), ctrlTSCB.Text)
        Try
            LoadProjectFromFile(sFileName)
            ' Reselects the same name after loading. The refresh detaches this handler first, so
            ' it does not fire again.
            UpdateFavouriteLayouts(ctrlTSCB.Text)
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("An error has occured whilst loading this layout, please try and load another layout", "Error Loading previous layout", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '*******************************************************************************************************************************
    '* Name: SaveCurrentFavouriteToolStripMenuItem_Click

    '* Comments: Event handler called when a favourite layout needs to be saved

    '*******************************************************************************************************************************
    Private Sub SaveCurrentFavouriteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SaveCurrentFavouriteToolStripMenuItem.Click
        ' The name comes from the Tag set by UpdateFavouriteLayouts, not from the combo text.
        Dim sLayoutFavouriteName As String = CType(sender, ToolStripMenuItem).Tag.ToString

        If IxbedorMessageFrm.Show(Me, "Overwrite Favourite", String.Format("Are you sure you want to overwrite existing favourite called {0}", sLayoutFavouriteName), IxbedorMessageFrm.IxbedorMessageFrmStyle.OKCANCEL) = Windows.Forms.DialogResult.OK Then

            Dim sFileName As String = String.Format("{0}\LayoutFavourites\{1}.slf", Path.GetDirectoryName(Application.ExecutablePath), sLayoutFavouriteName)
            ' Same two-step save as SaveLayoutCmdClick, which leaves the favourite as a zipped
            ' .slf.
            MainDock.SaveAsXml(sFileName)
            SaveProjectAsXML(sFileName)
            UpdateFavouriteLayouts(sLayoutFavouriteName)

        End If

    End Sub

    '*******************************************************************************************************************************
    '* Name: AddNewFavouriteToolStripMenuItem_Click

    '* Comments: Event handler called when a new favourite layout needs to be added

    '*******************************************************************************************************************************
    Private Sub AddNewFavouriteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AddNewFavouriteToolStripMenuItem.Click
        ' Creates the favourites folder if needed and asks before replacing a favourite with the
        ' same name. The new favourite then becomes the selection.
        Try
            Dim editForm As New FavouriteLayoutEdit
            editForm.Text = "Add Favourite"
            If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim sFavouritesLayoutDirectory As String = String.Format("{0}\LayoutFavourites", Path.GetDirectoryName(Application.ExecutablePath))
                Dim sFileName As String = String.Format("{0}\{1}.slf", sFavouritesLayoutDirectory, editForm.NewLayoutName)

                'Make sure the directory exists
                If Not Directory.Exists(sFavouritesLayoutDirectory) Then
                    Directory.CreateDirectory(sFavouritesLayoutDirectory)
                End If

                'Will we need to override the layout
                Dim bOverwrite As Boolean = False
                If File.Exists(sFileName) Then
                    If IxbedorMessageFrm.Show(Me, "Add Favourite", String.Format("A favourite with the name {0} already exists. Do you want to overwrite the existing favourite?", editForm.NewLayoutName), IxbedorMessageFrm.IxbedorMessageFrmStyle.OKCANCEL) = Windows.Forms.DialogResult.OK Then
                        bOverwrite = True
                    End If
                Else
                    bOverwrite = True
                End If

                'Create the layout if need be
                If bOverwrite Then
                    MainDock.SaveAsXml(sFileName)
                    SaveProjectAsXML(sFileName)
                    UpdateFavouriteLayouts(editForm.NewLayoutName)
                End If

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            IxbedorMessageFrm.Show(Me, "Add Favourite", "Could not add new favourite", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR)
        End Try
    End Sub

    '*******************************************************************************************************************************
    '* Name: RenameCurrentFavouriteToolStripMenuItem_Click

    '* Comments: Event handler called when a favourite layout needs to be renamed

    '*******************************************************************************************************************************
    Private Sub RenameCurrentFavouriteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RenameCurrentFavouriteToolStripMenuItem.Click
        Try
            ' The favourite being renamed is read from the menu item's Tag.
            Dim sCurrentLayoutFavouriteName As String = CType(sender, ToolStripMenuItem).Tag.ToString

            Dim editForm As New FavouriteLayoutEdit
            editForm.Text = "Rename Favourite"
            If editForm.ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim sFavouritesLayoutDirectory As String = String.Format("{0}\LayoutFavourites", Path.GetDirectoryName(Application.ExecutablePath))
                Dim sOldFileName As String = String.Format("{0}\{1}.slf", sFavouritesLayoutDirectory, sCurrentLayoutFavouriteName)
                Dim sFileName As String = String.Format("{0}\{1}.slf", sFavouritesLayoutDirectory, editForm.NewLayoutName)

                'Will we need to overwrite an existing layout with the same name (not the favourite itself, whose name may differ only in case)
                Dim bOverwrite As Boolean = False
                ' A name that differs only in case refers to the same file, so the overwrite
                ' question is skipped; for example "race" renamed to "Race" goes straight to
                ' Rename.
                If File.Exists(sFileName) AndAlso Not String.Equals(sOldFileName, sFileName, StringComparison.OrdinalIgnoreCase) Then
                    If IxbedorMessageFrm.Show(Me, "Rename Favourite", String.Format("A favourite with the name {0} already exists. Do you want to overwrite the existing favourite?", editForm.NewLayoutName), IxbedorMessageFrm.IxbedorMessageFrmStyle.OKCANCEL) = Windows.Forms.DialogResult.OK Then
                        ' The existing target is deleted so that Rename can take its name.
                        File.Delete(sFileName)
                        bOverwrite = True
                    End If
                Else
                    bOverwrite = True
                End If

                'Rename the layout if nees be
                If bOverwrite Then
                    Rename(sOldFileName, sFileName)
                    UpdateFavouriteLayouts(editForm.NewLayoutName)
                End If

            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            IxbedorMessageFrm.Show(Me, "Rename Favourite", "Could not rename favourite", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR)
        End Try
    End Sub

    '*******************************************************************************************************************************
    '* Name: DeleteFavouriteToolStripMenuItem_Click

    '* Comments: Event handler called when a favourite layout needs to be deleted

    '*******************************************************************************************************************************
    Public Sub DeleteFavouriteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        ' The sender is one of the delete items built by UpdateFavouriteLayouts, and its Text is
        ' the favourite's file name without extension.
        Dim ctrlTSDDI As ToolStripMenuItem = sender
        If IxbedorMessageFrm.Show(Me, "Delete Favourite", String.Format("Are you sure you want To delete existing layout called {0}", ctrlTSDDI.Text), IxbedorMessageFrm.IxbedorMessageFrmStyle.OKCANCEL) = Windows.Forms.DialogResult.OK Then
            File.Delete(String.Format("{0}\LayoutFavourites\{1}.slf", Path.GetDirectoryName(Application.ExecutablePath), ctrlTSDDI.Text))
            ' Deleting the current favourite clears the selection. Otherwise the current one stays
            ' selected.
            If ctrlTSDDI.Text = LayoutFavouritesComboBox.Text Then
                UpdateFavouriteLayouts("")
            Else
                UpdateFavouriteLayouts(LayoutFavouritesComboBox.Text)
            End If

        End If
    End Sub

#End Region


    ''' <summary>
    ''' Looks for a process with the same name that started strictly earlier. The current process
    ''' appears in the list too, but its own start time never compares as earlier.
    ''' </summary>
    Private Function AlreadyRunning() As Boolean
        Dim CurrentProc As Process = Process.GetCurrentProcess()
        Dim Procs() As Process = Process.GetProcessesByName(CurrentProc.ProcessName)


        If (Procs.Length = 1) Then
            ' There's just one instance; we must be the first
            Return False
        Else
            Dim proc As Process
            For Each proc In Procs
                ' There's more than one instance; if we started first, return false
                If proc.StartTime < CurrentProc.StartTime Then
                    ' We're not first

                    Return True
                End If
            Next
            Return False
        End If
    End Function
#Region "Help Menu"

    Public Sub BootLoaderToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles bootLoaderToolStripMenuItem.Click
        Dim Bldr As New CANBootLoader("IGNORE")
        Bldr.Text = "CAN boot loader"
        Bldr.CANRxID = 2047
        Bldr.ShowDialog()

    End Sub


    Public Sub ConnectToAnalyserToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles connectToAnalyserToolStripMenuItem.Click
        CANConnectcmdClick(sender, e)
    End Sub

    ''' <summary>
    ''' Flags are re-read after the activation dialog. ProductionOptions only shows items, so
    ''' nothing already visible is hidden.
    ''' </summary>
    Public Sub ActivateToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles activateToolStripMenuItem.Click
        Dim Activate As New ActivateFrm
        Activate.ShowDialog()
        ProductionOptions()
    End Sub
    Public Sub AboutToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles aboutToolStripMenuItem.Click

        Dim aboutForm As New About
        aboutForm.ShowDialog()
        aboutForm.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' Anything other than No continues. The CAN windows are kept and refreshed, every other window
    ''' is closed and disposed, and a calibration document is opened.
    ''' </summary>
    Public Sub TsNewCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles tsNewCmd.Click
        'Check to continue with existing layout
        If IxbedorMessageFrm.Show(Me, "New layout", "Are you sure you want to create a new layout? All current layout information will be lost", _
                                  IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) <> Windows.Forms.DialogResult.No Then
            If IxbedorMessageFrm.Show(Me, "Clear Parameters", "Do you want to clear the parameters list?", _
                                      IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO) = Windows.Forms.DialogResult.Yes Then
                ' The parameter list is cleared only when the second question is answered Yes.
                CANProcessorMessages.Instance.m_CANParameters.Clear()
            End If

            UpdateFavouriteLayouts("")

            'just clear any of the windows that are open
            For i As Integer = m_mainDock.Contents.Count - 1 To 0 Step -1
                ' The loop runs backwards because closing windows shrinks Contents.
                Dim dockForm As DockContent = CType(m_mainDock.Contents(i), DockContent)
                'Check that it is not the CAN windows
                If TypeOf dockForm Is CANRxWindow Or TypeOf dockForm Is CANMsgSelect Then
                    If TypeOf dockForm Is CANMsgSelect Then
                        CType(dockForm, CANMsgSelect).LoadList()
                    End If
                Else
                    dockForm.DockPanel = Nothing
                    dockForm.Close()
                    dockForm.Dispose()
                End If
            Next

            'Then put the default config page into the plane
            Dim newform As New ConfigReader
            newform.Text = "Calibration"
            AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
            newform.Show(m_mainDock, DockState.Document)
        End If

    End Sub
    Public Sub NewLayoutToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles newLayoutToolStripMenuItem.Click
        TsNewCmdClick(sender, e)

    End Sub
    ''' <summary>
    ''' Raised by the wrapper. It records the device name so the timer's reconnect loop can look for
    ''' the same hardware.
    ''' </summary>
    Private Sub DisconnectedAnalyser()
        m_Disconnected = True
        m_ReconnectName = CANWrapper.Instance.DeviceName
    End Sub
    ''' <summary>
    ''' Restarts the 250 ms alive timer, which CANConnectcmdClick and the disconnected branch may
    ''' have stopped or slowed, and tells every calibration window that comms are back.
    ''' </summary>
    Private Sub ConnectedAnalyser()
        m_Disconnected = False
        CANAliveTmr.Interval = 250
        CANAliveTmr.Enabled = True

        For Each content As DockContent In MainDock.Contents
            If TypeOf content Is ConfigReader Then
                CType(content, ConfigReader).CommsConnected()
            End If
        Next


    End Sub
    Public Sub PropertiesToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles propertiesToolStripMenuItem.Click

        ' The property window edits the panel's skin object. Changes come back through
        ' PropsChanged into updateSkin.
        Dim props As New Properties
        props.PropObject = Me.m_mainDock.Skin
        AddHandler props.PropsChanged, AddressOf Me.updateSkin
        props.Show()

    End Sub

    Public Sub updateSkin(ByVal Props As Object)
        ' The object passed in must be a DockPanelSkin, or the cast throws.
        Me.m_mainDock.Skin = CType(Props, WeifenLuo.WinFormsUI.Docking.DockPanelSkin)
        Me.m_mainDock.Refresh()
    End Sub

    ''' <summary>
    ''' Called from the constructor before InitializeComponent. The ControlLight back colour set
    ''' here is replaced later in MainForm_Load.
    ''' </summary>
    Public Sub LoadSkin()
        'Sets up default skin layout. To change the skin you must use the properties shortcut
        Dim cbase As DockPanelSkin = MainDock.Skin

        cbase.DockPaneStripSkin.TextFont = New Font("Century Gothic", 9)
        cbase.DockPaneStripSkin.DocumentGradient.DockStripGradient.StartColor = System.Drawing.SystemColors.ControlDark
        cbase.DockPaneStripSkin.DocumentGradient.DockStripGradient.EndColor = System.Drawing.SystemColors.ControlDark

        cbase.DockPaneStripSkin.ToolWindowGradient.ActiveCaptionGradient.StartColor = System.Drawing.SystemColors.ControlDark
        cbase.DockPaneStripSkin.ToolWindowGradient.ActiveCaptionGradient.EndColor = System.Drawing.SystemColors.ControlDark
        cbase.DockPaneStripSkin.ToolWindowGradient.ActiveCaptionGradient.TextColor = System.Drawing.Color.White

        cbase.DockPaneStripSkin.ToolWindowGradient.InactiveCaptionGradient.StartColor = System.Drawing.SystemColors.ControlDarkDark
        cbase.DockPaneStripSkin.ToolWindowGradient.InactiveCaptionGradient.EndColor = System.Drawing.SystemColors.ControlDarkDark
        cbase.DockPaneStripSkin.ToolWindowGradient.InactiveCaptionGradient.TextColor = System.Drawing.Color.White

        MainDock.BackColor = System.Drawing.SystemColors.ControlLight

        MainDock.Skin = cbase
    End Sub

#Region "Status Bar"

    Public Sub TsAPSCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles tsAPSCmd.Click


        Dim newform As New APSConfig
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf newform.NewCANData
        newform.Show(m_mainDock, DockState.Document)
    End Sub
    Public Sub DutySimulatorToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles dutySimulatorToolStripMenuItem.Click

    End Sub
    Private Sub tsRemoteMode_Click(sender As System.Object, e As System.EventArgs) Handles tsRemoteMode.Click
        RemoteConnection.Instance.ShowEnableForm()
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the status bar from CANWrapper on each tick and then picks one of three connection
    ''' displays: connected, disconnected with a reconnect attempt, or no hardware. Exceptions are
    ''' logged so the timer keeps running.
    ''' </summary>
    Public Sub CANAliveTmrTick(ByVal sender As Object, ByVal e As EventArgs) Handles CANAliveTmr.Tick


        Try
            ' Error counts above 95 turn that counter's label red.
            If CANWrapper.Instance.TxErr > 95 Then
                tsTxErrlbl.BackColor = System.Drawing.Color.Red
            Else
                tsTxErrlbl.BackColor = System.Drawing.SystemColors.Control
            End If

            If CANWrapper.Instance.RxErr > 95 Then
                tsRxErrLbl.BackColor = System.Drawing.Color.Red
            Else
                tsRxErrLbl.BackColor = System.Drawing.SystemColors.Control
            End If


            tsTxErrlbl.Text = "Tx Err: " & CANWrapper.Instance.TxErr.ToString
            tsRxErrLbl.Text = "Rx Err: " & CANWrapper.Instance.RxErr.ToString

            If CANWrapper.Instance.BusLoad > 75 Then
                tsBusLoadlbl.ForeColor = System.Drawing.Color.Red
            Else
                tsBusLoadlbl.ForeColor = System.Drawing.Color.Black
            End If
            ' "D2" pads the bus load to at least two digits, so 7 shows as "07%". Loads above 75
            ' turn the text red.
            tsBusLoadlbl.Text = "Bus Load: " & CANWrapper.Instance.BusLoad.ToString("D2") & "%"

            tsFirmLbl.Text = "Firmware: " & CANWrapper.Instance.Firmware
            tsUpTimeLbl.Text = "Up Time: " & CANWrapper.Instance.UpTime

            ' Zero means no baud has been set.
            If CANWrapper.Instance.BaudRate = 0 Then
                tsBaudRateLbl.Text = "Baud: Not Set"
            ElseIf CANWrapper.Instance.BaudRate >= 1000000 Then
                ' For example, 2000000 gives "2MBit/s" because the "0.#" format drops the zero
                ' decimal.
                tsBaudRateLbl.Text = "Baud: " & CSng(CANWrapper.Instance.BaudRate / 1000000).ToString("0.#") & "MBit/s"
            Else
                ' Lower rates are shown in whole kilobits, for example 500000 gives "500kBit/s".
                tsBaudRateLbl.Text = "Baud: " & CInt(CANWrapper.Instance.BaudRate / 1000).ToString & "kBit/s"
            End If

            'Baud Error?
            If CANWrapper.Instance.TxErr >= 75 Or CANWrapper.Instance.RxErr >= 75 Then
                BaudCommsErrLbl.Visible = True
            Else : BaudCommsErrLbl.Visible = False
            End If

            tsConnNameLbl.ToolTipText = "Bus Load: " & CANWrapper.Instance.BusLoad.ToString("D2") & "%" & _
                                        vbCrLf & "Tx Err: " & CANWrapper.Instance.TxErr.ToString & _
                                        vbCrLf & "Rx Err: " & CANWrapper.Instance.RxErr.ToString

            ' Connected branch: a device name other than "None" with no pending disconnect.
            If CANWrapper.Instance.DeviceName <> "None" And Not m_Disconnected Then

                tsConnNameLbl.Text = CANWrapper.Instance.DeviceName
                tsConnNameLbl.Image = My.Resources.Connect
                tsConnNameLbl.BackColor = System.Drawing.SystemColors.Control
                CANAliveTmr.Interval = 250

                If Not CANWrapper.Instance.AnalyserAlive Then
                    ' While the analyser is not alive, the icon alternates each tick between
                    ' Warning and Disconnect. An unset Tag converts to False, so Warning shows
                    ' first.
                    If CBool(tsConnNameLbl.Tag) Then
                        tsConnNameLbl.Tag = False
                        tsConnNameLbl.Image = My.Resources.Disconnect
                    Else : tsConnNameLbl.Image = My.Resources.Warning
                        tsConnNameLbl.Tag = True
                    End If

                    For Each content As DockContent In MainDock.Contents
                        If TypeOf content Is ConfigReader Then
                            CType(content, ConfigReader).CommsDisconnected()
                        End If
                    Next


                Else : For Each content As DockContent In MainDock.Contents
                        If TypeOf content Is ConfigReader Then
                            CType(content, ConfigReader).CommsConnected()
                        End If
                    Next
                End If
                ' Leaving the Try here skips the bold font line at the end, so only the other two
                ' branches make the label bold.
                Exit Try
            ElseIf m_Disconnected Then
                tsConnNameLbl.Text = "Hardware has been disconnected!!"
                ' While disconnected, the timer slows to 5 s, and each tick toggles the red
                ' background and retries the connection.
                CANAliveTmr.Interval = 5000
                tsConnNameLbl.Image = My.Resources.Warning
                If tsConnNameLbl.BackColor = System.Drawing.Color.Red Then
                    tsConnNameLbl.BackColor = System.Drawing.SystemColors.Control
                Else : tsConnNameLbl.BackColor = System.Drawing.Color.Red
                End If

                For Each content As DockContent In MainDock.Contents
                    If TypeOf content Is ConfigReader Then
                        CType(content, ConfigReader).CommsDisconnected()
                    End If
                Next

                'here we attempt to reconnect
                Dim _ListOfAvailableDevices() As String = CANWrapper.Instance.EnumerateDevices()

                If _ListOfAvailableDevices IsNot Nothing Then
                    For Each Device As String In _ListOfAvailableDevices
                        ' Every enumerated device whose name contains the remembered name gets a
                        ' Connect call, at the wrapper's current baud rate.
                        If Device.Contains(m_ReconnectName) Then
                            CANWrapper.Instance.Connect(Device, CANWrapper.Instance.BaudRate)
                        End If
                    Next
                End If

            Else
                tsConnNameLbl.Text = "No Hardware to connect to bus"
                tsConnNameLbl.Image = My.Resources.Warning
            End If

            tsConnNameLbl.Font = New Font(tsConnNameLbl.Font, FontStyle.Bold)

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub


#Region "Data Sampling"

    Public Sub TsDataViewClick(ByVal sender As Object, ByVal e As EventArgs) Handles tsDataView.Click

        Dim newTab As New DataView
        newTab.Show(MainDock, DockState.Document)

    End Sub

#End Region
    Public Sub HelpToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles helpToolStripMenuItem.Click

        ' Any held Shift, Ctrl or Alt makes ModifierKeys non-zero, which converts to True and
        ' reveals the two hidden items. A plain click hides them again.
        If Control.ModifierKeys Then
            commsMonitorToolStripMenuItem.Visible = True
            DiagnosticsToolStripMenuItem.Visible = True
        Else
            commsMonitorToolStripMenuItem.Visible = False
            DiagnosticsToolStripMenuItem.Visible = False
        End If


    End Sub
    Public Sub CommsMonitorToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles commsMonitorToolStripMenuItem.Click
        Try

            ' Only one comms monitor is allowed; an existing one is found through
            ' Application.OpenForms.
            For Each openForm As Form In Application.OpenForms
                If TypeOf (openForm) Is CommsMonitor Then
                    Exit Sub
                End If

            Next
            Dim Monitor As New CommsMonitor
            Monitor.Show(MainDock, DockState.Float, New Size(300, 300))

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    Private Sub DiagnosticsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DiagnosticsToolStripMenuItem.Click
        Try
            ' The previous diagnostics window is closed and disposed before a fresh one floats at
            ' 800×500.
            If Not m_oDiagnostics Is Nothing Then
                m_oDiagnostics.Close()
                m_oDiagnostics.Dispose()
                m_oDiagnostics = Nothing
            End If

            m_oDiagnostics = New Diagnostics
            m_oDiagnostics.Show(MainDock, DockState.Float, New Size(800, 500))
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Public Sub CalCmpCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles CalCmpCmd.Click, compareCalibrationToolStripMenuItem.Click

        Dim compareForm As New CalCompare
        compareForm.ShowDialog()
    End Sub
    Private Sub ViewCalibrationHistoryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ViewCalibrationHistoryToolStripMenuItem.Click
        Dim historyForm As New CalibrationHistoryList
        historyForm.ShowDialog()
    End Sub

    Public Sub CANLogExporterToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles cANLogExporterToolStripMenuItem.Click
        Dim f As New CANLoggerExport
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Reads a firmware file with SRecReader and builds a FlashConfig from its flash configuration.
    ''' If a target is chosen, the result is saved as a .sic calibration. Cancelling the first
    ''' dialog does nothing, and both dialogs remember their folders.
    ''' </summary>
    Public Sub ExtractCalibrationFromFirmwareToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles extractCalibrationFromFirmwareToolStripMenuItem.Click

        Dim OpenFirmwareFile As New OpenFileDialog
        Dim SaveCalibFile As New SaveFileDialog
        Dim SRecReader As SRecReader
        Dim CalibData As StreamReader
        Dim Config As FlashConfig
        Dim LoadedOK As Boolean

        OpenFirmwareFile.Filter = "Ixbedor Firmware files(*.suf;*.sff)|*.suf;*.sff|All Files (*.*)|*.*"
        OpenFirmwareFile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "EXTCAL", "c:\")

        If OpenFirmwareFile.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

            SaveSetting("ZalvaTia", "Directories", "EXTCAL", Path.GetDirectoryName(OpenFirmwareFile.FileName))
            SRecReader = New SRecReader
            CalibData = New StreamReader(OpenFirmwareFile.FileName)
            SRecReader.ReadAndParseFile(CalibData)

            ' LoadedOK is never assigned here, so FlashConfig receives False.
            Config = New FlashConfig(SRecReader.FwFlashCfg, LoadedOK, Me)

            CalibData.Close()

            SaveCalibFile.Filter = "Ixbedor Calibration Files (*.sic)|*.sic"
            SaveCalibFile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")


            If SaveCalibFile.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                SaveSetting("ZalvaTia", "Directories", "CalDir", Path.GetDirectoryName(SaveCalibFile.FileName))

                Config.SaveConfig(SaveCalibFile.FileName)
            End If

        End If


    End Sub
    Public Sub OBD2ViewerToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles oBD2ViewerToolStripMenuItem.Click

        Dim newform As New OBD2Viewer
        newform.Show(m_mainDock, DockState.Document)

    End Sub

    Private Sub LeakTestToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LeakTestToolStripMenuItem.Click
        Dim newleak As New LeakTest
        newleak.Show(m_mainDock, DockState.Document)
    End Sub
    Private Sub CCUTestingToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CCUTestingToolStripMenuItem.Click
        Dim CCUsignoff As New Signoff
        CCUsignoff.Show(m_mainDock, DockState.Document)
    End Sub
    ''' <summary>
    ''' Each tick flips the phase, so the beta suffix appears on every second tick.
    ''' </summary>
    Private Sub m_oFlashTimer_Tick(sender As System.Object, e As System.EventArgs) Handles m_oFlashTimer.Tick
        m_bFlash = Not m_bFlash
        If m_bFlash Then
            Me.Text = m_sFormTitle
        Else
            Me.Text = String.Format("{0}  ** BETA VERSION FOR INTERNAL USE ONLY **", m_sFormTitle)
        End If
    End Sub

#End Region

#End Region


End Class
