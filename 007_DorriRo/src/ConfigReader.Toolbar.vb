' Holds the toolbar, file and lifecycle handlers of the docked calibration editor, all built
' around the FlashCfg object that holds the current calibration. A calibration comes either from a
' file, through LoadCalFromFilename, or from a device, through DoConnectToCalibration and
' Button1Click. After a load, DoConfigLayout rebuilds the tabs, and ReFreshTabs pushes values,
' units and number formats into the tab controls once FlashCfg reports that it has finished
' updating. Loading a file while a device calibration is open compares the two byte by byte and
' applies the result through LoadNewCalFromCompare. The methods share m_SaveFileName,
' m_SaveFileNeeded, m_ConfigFromFile, m_LoadSaveLock and m_CfgID, and ClearTabs must detach the
' tab handlers before the pages are removed.
Imports ZalviRio
Imports System.Windows.Forms
Imports CalnoLin
Imports System.IO
Imports System.Net
Imports ZenroZa
Imports System.Timers
Imports System.Collections.Generic
Imports System.Linq
Imports ExListBox.EXControls

Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Does nothing unless FlashCfg.Updating is set. It clears that flag, the GUI busy state and
    ''' m_LoadSaveLock, then walks the controls inside each GroupBox on each tab page. Controls
    ''' placed directly on a tab page, outside a GroupBox, are not visited here.
    ''' </summary>
    Private Sub ReFreshTabs()
        If FlashCfg.Updating Then
            tsCalLbl.Text = "SW: " & FlashCfg.CodeLevel & " Cal: " & FlashCfg.ConfigName
            CANWrapper.Instance.GUIBusy(False)
            nProg.Hide()
            ' m_LoadSaveLock is set by LoadCalCmdClick when a file is chosen and is released here
            ' once the update finishes.
            m_LoadSaveLock = False
            FlashCfg.Updating = False
            For Each TP As TabPage In CfgTabs.Controls
                For Each CTRL As Control In TP.Controls
                    If TypeOf CTRL Is GroupBox Then
                        For Each GrpCtrl As Control In CTRL.Controls
                            If TypeOf GrpCtrl Is ConfigText.ConfigTxt Then
                                ' A control with ParamAddress 0 takes its value and unit by name.
                                ' Any other ParamAddress only gets its unit refreshed, and its
                                ' value is not written by this method.
                                If CType(GrpCtrl, ConfigText.ConfigTxt).ParamAddress = 0 Then
                                    CType(GrpCtrl, ConfigText.ConfigTxt).ParamValue = FlashCfg.GetValueFromName(CType(GrpCtrl, ConfigText.ConfigTxt).ParamName)
                                    CType(GrpCtrl, ConfigText.ConfigTxt).ParamOpt = FlashCfg.GetUnitFromName(CType(GrpCtrl, ConfigText.ConfigTxt).ParamName)
                                Else
                                    CType(GrpCtrl, ConfigText.ConfigTxt).ParamOpt = FlashCfg.GetUnitFromName(CType(GrpCtrl, ConfigText.ConfigTxt).ParamName)
                                End If
                            ElseIf TypeOf GrpCtrl Is ConfigText.InterpTable Then
                                ' The unit string is comma separated into X and Y labels. For
                                ' example, "rpm,kPa" gives XLabel "rpm" and YLabel "kPa", while
                                ' "rpm" sets only XLabel and leaves YLabel as it was. Split always
                                ' returns at least one element, so Units(0) exists even for an
                                ' empty string.
                                Dim Units() As String = FlashCfg.GetUnitFromTableName(CType(GrpCtrl, ConfigText.InterpTable).CtlName).Split(","c)
                                CType(GrpCtrl, ConfigText.InterpTable).XLabel = Units(0)
                                If Units.Length > 1 Then
                                    CType(GrpCtrl, ConfigText.InterpTable).YLabel = Units(1)
                                End If
                                If CType(GrpCtrl, ConfigText.InterpTable).IsFull2D Then
                                    ' The divider picks the decimal places: 1 or less gives F0, 2
                                    ' to 99 gives F1, 100 to 999 gives F2 and 1000 to 9999 gives
                                    ' F3. A divider of 10, for example, gives one decimal. A
                                    ' divider above 9999 leaves the existing format unchanged.
                                    Dim Divider As Integer = FlashCfg.GetInterpxDividerFromName(CType(GrpCtrl, ConfigText.InterpTable).CtlName)
                                    If Divider <= 1 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F0"
                                    ElseIf Divider <= 99 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F1"
                                    ElseIf Divider <= 999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F2"
                                    ElseIf Divider <= 9999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F3"
                                    End If
                                    Divider = FlashCfg.GetInterpyDividerFromName(CType(GrpCtrl, ConfigText.InterpTable).CtlName)
                                    If Divider <= 1 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F0"
                                    ElseIf Divider <= 99 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F1"
                                    ElseIf Divider <= 999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F2"
                                    ElseIf Divider <= 9999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F3"
                                    End If
                                    ' Only full 2D tables get a z format. The Else branch below
                                    ' sets only the x and y formats.
                                    Divider = FlashCfg.GetInterpzDividerFromName(CType(GrpCtrl, ConfigText.InterpTable).CtlName)
                                    If Divider <= 1 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).zFormat = "F0"
                                    ElseIf Divider <= 99 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).zFormat = "F1"
                                    ElseIf Divider <= 999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).zFormat = "F2"
                                    ElseIf Divider <= 9999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).zFormat = "F3"
                                    End If
                                Else
                                    Dim Divider As Integer = FlashCfg.GetInterpxDividerFromName(CType(GrpCtrl, ConfigText.InterpTable).CtlName)
                                    If Divider <= 1 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F0"
                                    ElseIf Divider <= 99 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F1"
                                    ElseIf Divider <= 999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F2"
                                    ElseIf Divider <= 9999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).xFormat = "F3"
                                    End If
                                    Divider = FlashCfg.GetInterpyDividerFromName(CType(GrpCtrl, ConfigText.InterpTable).CtlName)
                                    If Divider <= 1 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F0"
                                    ElseIf Divider <= 99 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F1"
                                    ElseIf Divider <= 999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F2"
                                    ElseIf Divider <= 9999 Then
                                        CType(GrpCtrl, ConfigText.InterpTable).yFormat = "F3"
                                    End If
                                End If
                                CType(GrpCtrl, ConfigText.InterpTable).Values = FlashCfg.GetInterpValuesFromName(CType(GrpCtrl, ConfigText.InterpTable).CtlName)
                            End If
                        Next
                    End If
                Next
            Next
            ' The live window is refreshed after every tab control has been updated and before the
            ' overlap checks run.
            RefreshLiveWindow()
            ' The output check runs first, and on failure the logger check is skipped. The warning
            ' label is hidden only when both checks pass. DuplicateInfo is copied in every case,
            ' so the label text always matches the last check run.
            If Not FlashCfg.CheckOutputOverlap() Then
                TsOutputDuplbl.Visible = True
                TsOutputDuplbl.Text = FlashCfg.DuplicateInfo
                Exit Sub
            End If
            If Not FlashCfg.CheckLoggerOverlap() Then
                TsOutputDuplbl.Visible = True
                TsOutputDuplbl.Text = FlashCfg.DuplicateInfo
                Exit Sub
            End If
            TsOutputDuplbl.Visible = False
            TsOutputDuplbl.Text = FlashCfg.DuplicateInfo
        End If
    End Sub

    ''' <summary>
    ''' Counts the ConfigReader windows in the dock panel. If this one is the only one left, the
    ''' close is cancelled, so at least one editor always stays open. When DockPanel is Nothing,
    ''' none of the cleanup below runs.
    ''' </summary>
    Public Sub ConfigReaderFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not DockPanel Is Nothing Then
                Dim AvailInst As Integer
                For Each dc As WeifenLuo.WinFormsUI.Docking.DockContent In DockPanel.Contents
                    If TypeOf dc Is ConfigReader Then
                        AvailInst += 1
                    End If
                Next
                If AvailInst <= 1 Then
                    e.Cancel = True
                    Exit Sub
                End If

                ' m_Closing is set further down, before Me.Close is called, so a close that has
                ' already done its cleanup returns here without prompting or detaching a second
                ' time.
                If m_Closing Then
                    Exit Sub
                End If
                ' The prompt offers only Yes and No. No discards the edits and the close goes on;
                ' it is never cancelled here.
                If m_SaveFileNeeded Then
                    If MessageBox.Show("Changes have been made do you want to save the file", "Save Calibraton", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        SaveCalibCmdClick(sender, e)
                    End If
                End If

                ' Detaches from the shared CANWrapper instance so that its events stop calling
                ' into this window once it is closed.
                RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf Me.NewCANData
                RemoveHandler CANWrapper.Instance.SDLogDataDownloaded, AddressOf Me.HandleSDLogger
                RemoveHandler CANWrapper.Instance.SDLogDataDownloadedAll, AddressOf Me.HandleSDLoggerAll
                RemoveHandler CANWrapper.Instance.MRAMLogDataDownloaded, AddressOf Me.HandleMRAMLogger

                Threading.Thread.Sleep(1)
                m_Closing = True
                UpdateTmr.Enabled = False
                UpdateTmr.Stop()
                UpdateTmr.Enabled = False
                UpdateTmr.Stop()
                ' Each timer is checked for Nothing, has its Elapsed handler removed, and is
                ' stopped, disposed and cleared, so this block can run even when a timer was never
                ' created.
                If Not m_CalTmr Is Nothing Then
                    RemoveHandler m_CalTmr.Elapsed, AddressOf Me.CalTimerTO
                    m_CalTmr.Enabled = False
                    m_CalTmr.Stop()
                    m_CalTmr.Dispose()
                    m_CalTmr = Nothing
                End If

                If Not m_CalWriter Is Nothing Then
                    RemoveHandler m_CalWriter.Elapsed, AddressOf Me.CalwrittenTO
                    m_CalWriter.Enabled = False
                    m_CalWriter.Stop()
                    m_CalWriter.Dispose()
                    m_CalWriter = Nothing
                End If

                ' The ConfigChanged handler is removed before the reference is dropped, so the
                ' configuration no longer calls NewConfigData.
                If Not FlashCfg Is Nothing Then
                    RemoveHandler FlashCfg.ConfigChanged, AddressOf Me.NewConfigData
                    FlashCfg = Nothing
                End If

                Me.Close()
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the close goes ahead with whatever
            ' e.Cancel was set to before the failure.
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Public Sub CfgTabsSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub TsCANIDTxtKeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Pressing Enter in the CAN ID box runs the same routine as clicking Button1.
        If e.KeyCode = Keys.Enter Then
            Button1Click(sender, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Opens the serial number dialog with the current value. On OK, it writes the new value to
    ''' FlashCfg, pauses 100 ms and reruns Button1Click, the routine DoConnectToCalibration uses to
    ''' connect. Nothing happens when no configuration is loaded.
    ''' </summary>
    Public Sub TsSetSerialCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSetSerialCmd.Click
        Dim SerFrm As SerialNumber
        If Not FlashCfg Is Nothing Then
            SerFrm = New SerialNumber
            SerFrm.SerialNumber = FlashCfg.SerialNumber
            If System.Windows.Forms.DialogResult.OK = SerFrm.ShowDialog() Then
                FlashCfg.SerialNumber = SerFrm.SerialNumber
                Threading.Thread.Sleep(100)
                Button1Click(Me, New EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the tab handlers off while the controls are still reachable, then clears CfgTabs and
    ''' disposes the old pages.
    ''' </summary>
    Private Sub ClearTabs()
        ' This must come first, because RemoveTabEventHandlers walks CfgTabs.TabPages, which is
        ' empty after Clear. The pages are copied to an array so they can still be disposed after
        ' the collection is cleared.
        RemoveTabEventHandlers()
        Dim oldTabs As TabPage() = CfgTabs.TabPages.Cast(Of TabPage).ToArray()
        CfgTabs.TabPages.Clear()
        For Each oldTab As TabPage In oldTabs
            oldTab.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Visits only controls placed directly on each tab page, skipping GroupBoxes and the controls
    ''' inside them. Select Case compares exact types, so a subclass of ConfigTxt or InterpTable
    ''' would only lose its MouseEnter handler. Failures are logged and swallowed, so ClearTabs
    ''' carries on with clearing and disposing.
    ''' </summary>
    Private Sub RemoveTabEventHandlers()
        Try
            For Each tp As TabPage In CfgTabs.TabPages
                For Each cr As Control In tp.Controls
                    If Not TypeOf cr Is GroupBox Then
                        Select Case cr.GetType
                            Case GetType(ConfigText.ConfigTxt)
                                RemoveHandler CType(cr, ConfigText.ConfigTxt).DataChanged, AddressOf Me.HandleChange
                            Case GetType(ConfigText.InterpTable)
                                RemoveHandler CType(cr, ConfigText.InterpTable).DataChanged, AddressOf HandleInterpChange
                                RemoveHandler CType(cr, ConfigText.InterpTable).DPsChanged, AddressOf HandleDPsChange
                                RemoveHandler CType(cr, ConfigText.InterpTable).DataChanged, AddressOf HandleInterpMapChange
                        End Select
                        RemoveHandler cr.MouseEnter, AddressOf Me.ContextHelp
                    End If
                Next
            Next
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops polling, drops the configuration and clears the tabs, leaving the window empty until a
    ''' new connection or file load.
    ''' </summary>
    Public Sub TsDisconCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsDisconCmd.Click

        UpdateTmr.Enabled = False
        UpdateTmr.Stop()

        If Not FlashCfg Is Nothing Then
            FlashCfg = Nothing
        End If
        ClearTabs()
    End Sub

    ''' <summary>
    ''' Shared by two buttons, it puts the window back into its not-connected state. It hides the
    ''' editor split, re-enables the connection list, resets progress, drops FlashCfg, hides the
    ''' device-only toolbar items and clears the SD file list.
    ''' </summary>
    Public Sub ToolStripButton1Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripButton1.Click, ClearMRAMCmd.Click

        TsStatusLbl.BackgroundImage = Nothing
        TsStatusLbl.ForeColor = Color.Black
        TsStatusLbl.Text = "Not Connected"
        UpdateTmr.Enabled = False
        MasterSplit.Visible = False
        MasterSplit.SendToBack()
        AvailConnsLst.Enabled = True
        ProgTmr.Enabled = False
        CommsProgress.Value = 0
        FlashCfg = Nothing
        TsLiveSectcmd.Visible = False
        tsFlashCmd.Visible = False
        TsExpCANTx.Visible = True
        tsCalibrationHistory.Visible = False
        SaveAsCmd.Enabled = False
        SaveCalibCmd.Enabled = False
        TsSepHelp.Visible = False
        FwSep.Visible = False
        m_SDFileHandler.ClearSDFiles()
        ' An empty m_SaveFileName makes the next SaveCalibCmdClick open the save dialog instead of
        ' overwriting a file.
        m_SaveFileName = ""
    End Sub

    Private Sub ForceUpdate()
        FlashCfg.UpdateConfig(True)
    End Sub

    ''' <summary>
    ''' Shared by two buttons, it opens a non-modal bigTableChk window on the current FlashCfg.
    ''' </summary>
    Public Sub ToolStripButton2Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripButton2.Click, SaveMRAMcmd.Click
        Dim TblChk As New bigTableChk(FlashCfg)
        TblChk.Show()
    End Sub

    ''' <summary>
    ''' Writes a fixed serial string into FlashCfg and pushes the whole configuration with
    ''' UpdateConfig(True).
    ''' </summary>
    Public Sub ToolStripButton3Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolStripButton3.Click

        FlashCfg.SerialNumber = "Hello Sam"
        FlashCfg.UpdateConfig(True)
    End Sub


    ''' <summary>
    ''' With a remembered file name it saves straight to that file. Otherwise it fills the save
    ''' dialog with the config name, build, version, product and notes. In both cases the header
    ''' labels are then reloaded from FlashCfg, even when the dialog was cancelled.
    ''' </summary>
    Public Sub SaveCalibCmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveCalibCmd.Click
        Try
            If m_SaveFileName <> "" Then
                FlashCfg.SaveConfig(m_SaveFileName)
            Else
                Dim SaveWin As New IxbedorSaveDlg
                SaveWin.FileDlgFilter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
                ' The start folder comes from the CalDir registry setting, defaulting to C:\. The
                ' same setting is read and written by LoadCalCmdClick, so loads and saves share
                ' the last-used folder.
                SaveWin.FileDlgInitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
                SaveWin.FileDlgFileName = FlashCfg.ConfigName
                SaveWin.FileDlgCheckFileExists = True
                SaveWin.SWBuild = FlashCfg.BuildDate & " " & FlashCfg.BuildTime
                SaveWin.SWVer = FlashCfg.CodeLevel
                SaveWin.UnitInfo = FlashCfg.ProductName
                SaveWin.CalNotes = FlashCfg.CalibrationNotes.CalNotes

                If SaveWin.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    SaveSetting("ZalvaTia", "Directories", "CalDir", Path.GetDirectoryName(SaveWin.FileDlgFileName))
                    ' Notes are written back only when edited in the dialog. The remembered file
                    ' name is updated after the save call, so a failed save leaves the next save
                    ' prompting again.
                    If SaveWin.CalNotes <> FlashCfg.CalibrationNotes.CalNotes Then
                        FlashCfg.CalibrationNotes.CalNotes = SaveWin.CalNotes
                    End If
                    FlashCfg.SaveConfig(SaveWin.FileDlgFileName)
                    m_SaveFileName = SaveWin.FileDlgFileName
                End If
            End If
            CompanyNameLbl.Text = FlashCfg.CompanyName
            ProductNameLbl.Text = FlashCfg.ProductName
            ProductSerialLbl.Text = FlashCfg.SerialNumber
            CalNameTxt.Text = FlashCfg.ConfigName
            SWVerLbl.Text = FlashCfg.CodeLevel
            SWBuildLbl.Text = FlashCfg.BuildDate & " " & FlashCfg.BuildTime
            CalNotesTxt.Text = FlashCfg.CalibrationNotes.CalNotes
            tsCalLbl.Text = "SW: " & FlashCfg.CodeLevel & " Cal: " & FlashCfg.ConfigName
            ' With no file name yet the dialog was cancelled and nothing was saved.
            If m_SaveFileName <> "" Then m_SaveFileNeeded = False

        Catch ex As Exception
            ' m_SaveFileNeeded is left unchanged on failure, so closing the window still asks
            ' about saving.
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("Failed to save calibraton", "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces any current configuration with one read from the file and marks it as file-based.
    ''' It subscribes to ConfigChanged and rebuilds the tabs. Every GroupBox on every tab is then
    ''' enabled for editing.
    ''' </summary>
    Public Sub LoadCalFromFilename(ByVal FileName As String)
        If Not FlashCfg Is Nothing Then
            FlashCfg = Nothing
        End If

        FlashCfg = New FlashConfig(FileName, Me)
        m_ConfigFromFile = True
        AddHandler FlashCfg.ConfigChanged, AddressOf Me.NewConfigData
        DoConfigLayout()
        For Each TP As TabPage In CfgTabs.TabPages
            For Each CTRL As Control In TP.Controls
                If TypeOf CTRL Is GroupBox Then
                    CTRL.Enabled = True
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' ConnectedProd carries the product name of the connected device and is left blank when the
    ''' current calibration came from a file or has no product name. The filter offers the current
    ''' .sic format and the older .scf format.
    ''' </summary>
    Public Sub LoadCalCmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadCalibCmd.Click

        Dim LoadWin As New IxbedorOpenDlg
        If m_ConfigFromFile Then
            LoadWin.ConnectedProd = ""
        Else
            If Not FlashCfg Is Nothing AndAlso FlashCfg.ProductName <> "" Then
                LoadWin.ConnectedProd = FlashCfg.ProductName
            Else
                LoadWin.ConnectedProd = ""
            End If
        End If
        LoadWin.FileDlgInitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
        LoadWin.FileDlgFilter = "Ixbedor iFace Calibration File (*.sic)|*.sic|Legacy Calibration Files (*.scf)|*.scf"

        If LoadWin.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_LoadSaveLock = True

            SaveSetting("ZalvaTia", "Directories", "CalDir", Path.GetDirectoryName(LoadWin.FileDlgFileName))

            ' With no configuration, or one that came from a file, the chosen file simply replaces
            ' it. A device calibration is instead compared against the file before anything is
            ' applied.
            If FlashCfg Is Nothing Or m_ConfigFromFile Then
                LoadCalFromFilename(LoadWin.FileDlgFileName)
                m_SaveFileName = LoadWin.FileDlgFileName
            Else

                Dim NewCal As New FlashConfig(LoadWin.FileDlgFileName, Me)

                Dim CalDifferences As Boolean = False
                ' Different lengths count as a difference. Equal lengths are compared byte by
                ' byte, stopping at the first mismatch. For example, two 512-byte images that
                ' match exactly skip the compare dialog, and only the file name is adopted.
                If FlashCfg.FlashCfgBytes.Length = NewCal.FlashCfgBytes.Length Then
                    For i As Integer = 0 To FlashCfg.FlashCfgBytes.Length - 1
                        If FlashCfg.FlashCfgBytes(i) <> NewCal.FlashCfgBytes(i) Then
                            CalDifferences = True
                            Exit For
                        End If
                    Next
                Else
                    CalDifferences = True
                End If

                If CalDifferences Then
                    ' The user reviews the differences in CalCompare. On OK, a history entry
                    ' holding the file's bytes, the user name and the host name is written before
                    ' the merged result is applied. On Cancel, the device calibration and the save
                    ' file name are left unchanged.
                    Dim cc As New CalCompare(FlashCfg, NewCal, FlashCfg.Live)

                    If cc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim SaveEntry As New FlashConfig.SaveConfigHistoryEntry
                        SaveEntry.DateTimeOffset = Now
                        SaveEntry.Description = $"Calibration Loaded From File {LoadWin.FileDlgFileName}"
                        SaveEntry.UserName = Environment.UserName
                        SaveEntry.MachineName = Dns.GetHostName()
                        SaveEntry.CalibrationData = NewCal.FlashCfgBytes
                        FlashCfg.SaveConfigChangeToHistoryFile(SaveEntry)
                        LoadNewCalFromCompare(cc)
                        m_SaveFileName = LoadWin.FileDlgFileName
                    End If
                Else
                    m_SaveFileName = LoadWin.FileDlgFileName
                End If

            End If
        End If
        ' The CAN transmit button is shown whether or not a file was loaded.
        TsExpCANTx.Visible = True
    End Sub

    ''' <summary>
    ''' Raised by the history window when a rollback is chosen. The window is hidden while the older
    ''' calibration is applied, then closed and released only if its handle was created.
    ''' </summary>
    Private Sub m_ofrmCalibrationHistory_RollBackCal(ByVal sender As Object, ByVal oCalCompareWin As CalCompare) Handles m_ofrmCalibrationHistory.RollBackCal
        m_ofrmCalibrationHistory.Hide()

        LoadNewCalFromCompare(oCalCompareWin)
        If (m_ofrmCalibrationHistory IsNot Nothing) Then
            If (m_ofrmCalibrationHistory.IsHandleCreated) Then
                m_ofrmCalibrationHistory.Close()
                m_ofrmCalibrationHistory = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' The progress maximum is the output's element count; with 300 elements, for example, each
    ''' progress event moves the bar towards 300. The progress handler is attached only around
    ''' UpdateFromCfg. The tabs are rebuilt afterwards so they match the new data.
    ''' </summary>
    Private Sub LoadNewCalFromCompare(ByVal oCalCompareWin As CalCompare)
        tsPB.MaxValue = CDbl(oCalCompareWin.OutputCal.GetElementCount())
        AddHandler FlashCfg.ConfigUpdate, AddressOf Me.HandleConfigProgres
        FlashCfg.UpdateFromCfg(oCalCompareWin.OutputCal, False)
        RemoveHandler FlashCfg.ConfigUpdate, AddressOf Me.HandleConfigProgres
        DoConfigLayout()
        Dim Orphans As Collection = New Collection()
        ' When some output options have no match in this device, the orphan list and the list of
        ' lost changes are handed to nOrphans. The user is then asked whether to view them.
        If (FlashCfg.GetUnMatchedCollection(Orphans)) Then
            Dim LostChanges As List(Of String) = New List(Of String)()
            FlashCfg.GetLostList(LostChanges)
            nOrphans.LoadOprhans(Orphans)
            nOrphans.LoadLostChanges(LostChanges)
            If (IxbedorMessageFrm.Show(Me, "Calibration differences", "Some calibration options are not available in the selected device. Do you want to see a list of them?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = DialogResult.Yes) Then
                nOrphans.Show()
            End If

            Orphans = Nothing
        End If

        ' The compare window passed in is disposed and closed here, so callers must not use it
        ' afterwards.
        If Not oCalCompareWin Is Nothing Then
            oCalCompareWin.Dispose()
            oCalCompareWin.Close()
            oCalCompareWin = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Mirrors each progress step onto the toolbar bar and the nProg window. DoEvents handles
    ''' pending window messages so both can repaint between steps.
    ''' </summary>
    Private Sub HandleConfigProgres(ByVal Progress As Integer)
        tsPB.Value = CDbl(Progress)
        tsCalState.Image = Resources.Edit
        nProg.SetValue = Progress
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Registers the connection with the shared list first. The local AvailableConns list is keyed
    ''' by CANID minus 1, so CANID 5 is stored as ID 4, and a repeated CANID returns early without
    ''' touching the list box. Errors are logged and rethrown to the caller.
    ''' </summary>
    Public Sub CheckAddAvailableConns(ByVal TypeID As Integer, ByVal CANID As Integer)
        Try
            AvailableConenctions.Instance.AddConnection(TypeID, CANID)

            ' Check through avail conns are we updating
            For Each ac As AvailableConns_t In AvailableConns
                If ac.ID = CANID - 1 Then
                    Exit Sub
                End If
            Next
            Dim NewConn As AvailableConns_t
            NewConn = New AvailableConns_t
            NewConn.ID = CANID - 1
            NewConn.Type = AvailableConenctions.Instance.GetConnectionName(TypeID, CANID)
            NewConn.Img = AvailableConenctions.Instance.GetConnectionImage(TypeID)
            AvailableConns.Add(NewConn)

            ' Invoke runs each list box change on the window's thread and waits for it. The box is
            ' cleared and then refilled from AvailableConns in list order.
            Invoke(Sub()
                       AvailConnsLst.Items.Clear()
                   End Sub)
            For Each item As AvailableConns_t In AvailableConns
                Invoke(Sub()
                           AvailConnsLst.Items.Add(item.Type)
                       End Sub)
            Next

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' First looks for another ConfigReader already connected whose title equals ConnName. If one
    ''' is found, it offers to show that window and returns whether or not the user accepts.
    ''' Otherwise it connects this window to the named entry.
    ''' </summary>
    Public Sub DoConnectToCalibration(ByVal ConnName As String)
        tsCalLbl.Text = "" ' Clear the calibration label

        For Each dc As WeifenLuo.WinFormsUI.Docking.DockContent In DockPanel.Contents
            If TypeOf dc Is ConfigReader Then
                If dc IsNot Me Then
                    Dim cr As ConfigReader = CType(dc, ConfigReader)
                    If cr.ConnectedToDevice Then
                        If cr.Text = ConnName Then

                            If Windows.Forms.DialogResult.Yes = IxbedorMessageFrm.Show(Me, "Multiple Connect", "You are already connected to this unit, would you like to view its calibration?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0) Then
                                dc.Show(DockPanel)
                            End If

                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next

        ' A copy, as HandleUpdateTmr sorts the list on its timer's thread.
        For Each con As ConnType In AvailableConenctions.Instance.AvailableConLst.ToArray()
            If (con.Name = ConnName) Then
                LoadStatusLbl.Text = "Connecting to " & ConnName
                AvailConnsLst.Enabled = False

                ' check if we have already loaded this configuration
                If m_CfgID = con.ID AndAlso Not FlashCfg Is Nothing Then
                    Exit Sub
                End If
                ' An earlier configuration is dropped and its tabs cleared before the new IDs are
                ' recorded, so stale controls are not shown for the new device.
                If Not FlashCfg Is Nothing Then ' If we already have flash data close it off
                    FlashCfg = Nothing
                    ClearTabs()
                    MasterSplit.Visible = False
                    MasterSplit.SendToBack()
                End If
                m_CfgID = con.ID
                m_TypeID = con.TypeId
                ' The window title becomes the connection name, which is what other windows
                ' compare against in the duplicate check above.
                MyBase.Text = con.Name
                Button1Click(Me, New EventArgs)
                ProgTmr.Enabled = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Load InputSrcCombo any other columns and rows
    ''' </summary>
    Private Sub LoadInputSrcsLst()

        ' Columns and items are cleared first, and ItemUpdated is detached while the combo,
        ' columns and rows are loaded. That way, updates raised during loading never reach
        ' InputSrcItemUpdated, which is attached again once loading is done.
        InputSrcExlV.Columns.Clear()
        InputSrcExlV.Items.Clear()

        RemoveHandler InputSrcExlV.ItemUpdated, AddressOf InputSrcItemUpdated
        LoadInputSrcCmb()
        LoadInputSrcColumns()
        LoadInputSrcRows()

        AddHandler InputSrcExlV.ItemUpdated, AddressOf InputSrcItemUpdated

    End Sub


End Class
