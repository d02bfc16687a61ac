' Drives the live view of a calibration shown as a docked document. It builds a panel of grouped
' parameter controls, keeps their values current from FlashCfg, and sends edits back through
' FlashCfg, showing the converted result it returns. UpdateTmrTick is the central loop. Each tick
' it judges the link from the time since the last received message, switches the status strip
' between its connected and disconnected looks, and sends a status CAN message. It then streams
' pending changes, either from ConfigUpdates or by a protected write depending on header version,
' and refreshes live values, SD log entries and the logger and checksum indicators. LoadLiveWindow
' must run before UpdateLiveWindow and RefreshLiveWindow, because both walk only the group boxes
' it creates in MasterSplit.Panel2.
Imports System.Timers
Imports System.Threading
Imports System.Text
Imports ZalviRio
Imports CalnoLin
Imports ZenroZa


Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Private TsSepHelp As System.Windows.Forms.ToolStripSeparator
    Private tsCSUMerr As System.Windows.Forms.ToolStripStatusLabel
    Private FwSep As System.Windows.Forms.ToolStripSeparator
    Private SDFilesLst As System.Windows.Forms.ListBox

    ''' <summary>
    ''' Sent as byte 3 of the status message on each connected tick.
    ''' </summary>
    Private m_InhibitSD As Boolean           'Inhibit the SD card logging
    ''' <summary>
    ''' Toggled by UpdateTmrTick while the link is down; when True the status label shows the red
    ''' background with white text.
    ''' </summary>
    Private m_bDisconnectFlash As Boolean
    ''' <summary>
    ''' Counts disconnected ticks; when it reaches MAX_CAL_READ_TRIES it resets to zero and
    ''' m_bDisconnectFlash flips, which sets the flashing period.
    ''' </summary>
    Private m_iDisconnectFlashCounter As Integer

    ''' <summary>
    ''' Set by CommsConnected and cleared by CommsDisconnected, so the "Available connections" text
    ''' and list enabling happen only on the first connect after a loss.
    ''' </summary>
    Private m_CommsAvailConn As Boolean
    ''' <summary>
    ''' Set when the offline prompt has been handled and cleared when the link returns, so the
    ''' prompt appears at most once per disconnection.
    ''' </summary>
    Private m_ShowOnce As Boolean
    ''' <summary>
    ''' When True, UpdateTmrTick skips the offline-edit prompt entirely.
    ''' </summary>
    Private m_SaveDlg As Boolean

    ''' <summary>
    ''' Hooked to each ConfigTxt's TextBox_MouseEnter by LoadLiveWindow. It collects every bit field
    ''' in FlashCfg.m_BitFields whose SrcAddress equals the control's address and pops up one
    ''' BitFieldToolTip listing their names and masks. Senders that are not ConfigTxt, and controls
    ''' with address zero, are ignored.
    ''' </summary>
    Private Sub ConfigText_TextBox_MouseEnter(ByVal sender As Object)
        If TypeOf sender Is ConfigText.ConfigTxt Then
            Dim tempConfigText As ConfigText.ConfigTxt = CType(sender, ConfigText.ConfigTxt)

            ' pointless doing anything if we haven't got a valid address.
            If 0 <> tempConfigText.ParamAddress Then
                Dim bIsBitField As Boolean = False
                Dim oBitFieldEntryList As New List(Of BitFieldToolTip.BitFieldEntry)

                ' Several bit fields can share one source address; each match is added, so the
                ' tool tip shows all of them at once.
                For Each oBitField As BitMasks In FlashCfg.m_BitFields
                    If oBitField.SrcAddress = tempConfigText.ParamAddress Then
                        bIsBitField = True
                        Dim BitFieldEntry As New BitFieldToolTip.BitFieldEntry
                        BitFieldEntry.Name = oBitField.Name
                        BitFieldEntry.Mask = oBitField.Mask
                        oBitFieldEntryList.Add(BitFieldEntry)
                    End If
                Next

                If bIsBitField Then
                    ' found a valid bit field, so handle.
                    m_ofrmBitFieldToolTip = New BitFieldToolTip(FlashCfg, tempConfigText.ParamAddress, oBitFieldEntryList)

                    ' just force a location so show form properly
                    m_ofrmBitFieldToolTip.Show()

                    Dim iX As Integer
                    Dim iY As Integer

                    ' Centres the tool tip over the control in screen coordinates: a control at
                    ' (100,200) sized 200x23 with a 150x80 tool tip gives X = 100+100-75 = 125 and
                    ' Y = 200+12-40 = 172.
                    Dim oPoint As Point = CType(sender, Control).PointToScreen(New Point(0, 0))
                    iX = oPoint.X + CInt(tempConfigText.Width / 2) - CInt(m_ofrmBitFieldToolTip.Width / 2)
                    iY = oPoint.Y + CInt(tempConfigText.Height / 2) - CInt(m_ofrmBitFieldToolTip.Height / 2)
                    ' Only Y is kept inside the primary screen's working area, pinned to 0 at the
                    ' top or moved up so the bottom edge meets the working-area height; X is not
                    ' adjusted.
                    If (iY < 0) Then
                        iY = 0
                    ElseIf (iY + m_ofrmBitFieldToolTip.Height > Screen.PrimaryScreen.WorkingArea.Size.Height) Then
                        iY = Screen.PrimaryScreen.WorkingArea.Size.Height - m_ofrmBitFieldToolTip.Size.Height
                    End If

                    ' Safe to do as we always made sure it was shown before. Stops the paint crashing
                    m_ofrmBitFieldToolTip.Location = New Point(iX, iY)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing and clearing the field on mouse leave means the next hover builds a fresh tool tip;
    ''' the handle check skips a form with no window handle.
    ''' </summary>
    Private Sub m_ofrmBitFieldToolTipp_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ofrmBitFieldToolTip.MouseLeave
        If Not m_ofrmBitFieldToolTip Is Nothing AndAlso m_ofrmBitFieldToolTip.IsHandleCreated Then
            m_ofrmBitFieldToolTip.Close()
            m_ofrmBitFieldToolTip = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Panel2 from scratch. Parameters returned for tab ID 255 are split into groups, and
    ''' each group becomes a GroupBox stacked below the previous one, holding one ConfigTxt per
    ''' parameter in the order GetSortedParamsForGroup returns.
    ''' </summary>
    Private Sub LoadLiveWindow()
        Try
            If Not MasterSplit.Panel2.Controls.Count = 0 Then
                MasterSplit.Panel2.Controls.Clear()
            End If

            Dim tempParams As Microsoft.VisualBasic.Collection = FlashCfg.GetMatchingParametersforTab(255)
            Dim tempGroups As String() = FlashCfg.GetUniqueGroupsFromParamaters(tempParams, 255)
            If Not tempGroups Is Nothing Then
                ' y is the top of the next group box. It starts 15 pixels down, and after each
                ' control it becomes the current box's bottom plus 4.
                Dim y As Integer = 15

                For Each groupName As String In tempGroups
                    Dim tempGroupBox As New GroupBox
                    tempGroupBox.Text = groupName
                    tempGroupBox.Top = y
                    tempGroupBox.Left = 5
                    ' A box starts 15 high and grows by 25 for each control (23 plus 2). With
                    ' three parameters it ends 90 high, with controls at tops 15, 38 and 61.
                    tempGroupBox.Height = 15
                    Me.MasterSplit.Panel2.Controls.Add(tempGroupBox)

                    Dim pName As String = ""
                    Dim units As String = ""
                    Dim Value As String = ""
                    Dim PramAddr As UInt32

                    Dim tempTop As Integer = 15
                    Dim SortedParams As New Microsoft.VisualBasic.Collection
                    SortedParams = FlashCfg.GetSortedParamsForGroup(tempParams, groupName)

                    For Each tempParam As Object In SortedParams
                        ' Only Variable and Source are read, matched on their exact runtime type;
                        ' both supply the same Name, Units, Value and VarAddr.
                        Select Case tempParam.GetType
                            Case GetType(Variable)
                                With CType(tempParam, Variable)
                                    pName = .Name
                                    units = .Units
                                    Value = .Value
                                    PramAddr = .VarAddr
                                End With
                            Case GetType(Source)
                                With CType(tempParam, Source)
                                    pName = .Name
                                    units = .Units
                                    Value = .Value
                                    PramAddr = .VarAddr
                                End With
                        End Select

                        Dim ConfigTextControl As New ConfigText.ConfigTxt

                        With ConfigTextControl
                            .Left = 5
                            .Top = tempTop
                            .ParamName = pName
                            .ParamOpt = units
                            .ParamAddress = PramAddr
                            ' ContextHelp fires on the whole control, while the bit-field tool tip
                            ' fires only on its text box.
                            AddHandler .MouseEnter, AddressOf ContextHelp
                            AddHandler .TextBox_MouseEnter, AddressOf ConfigText_TextBox_MouseEnter

                            ' The control is parented before its height is set, and the box width
                            ' is then taken from the control's width plus 20.
                            tempGroupBox.Controls.Add(ConfigTextControl)
                            .Height = 23
                            tempTop += .Height

                            tempGroupBox.Height += .Height + 2
                            tempGroupBox.Width = .Width + 20

                            y = tempGroupBox.Bottom + 4
                            ' The value is assigned last, after the control has been parented and
                            ' sized.
                            .ParamValue = Value
                        End With
                    Next
                    SortedParams = Nothing
                Next
            End If

        Catch ex As Exception
            ' Exceptions are logged and swallowed, so a failure part way leaves the groups added
            ' so far on screen.
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called from every timer tick. It rereads the value of each control that has an address from
    ''' FlashCfg by that address; controls with address 0 are left as they are.
    ''' </summary>
    Private Sub UpdateLiveWindow()
        Try
            Dim tempCTL As Control = Nothing

            ' Typing the loop variable as GroupBox relies on Panel2 holding only group boxes, as
            ' LoadLiveWindow builds it.
            For Each group As GroupBox In Me.MasterSplit.Panel2.Controls
                For Each tempCTL In group.Controls
                    If TypeOf tempCTL Is ConfigText.ConfigTxt AndAlso
                       CType(tempCTL, ConfigText.ConfigTxt).ParamAddress <> 0 Then
                        CType(tempCTL, ConfigText.ConfigTxt).ParamValue = FlashCfg.GetValueFromAddress(CType(tempCTL, ConfigText.ConfigTxt).ParamAddress)
                    End If

                Next
            Next
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the connection list and m_CommsAvailConn so that the next CommsConnected call
    ''' announces available connections again.
    ''' </summary>
    Public Sub CommsDisconnected()
        Try
            LoadStatusLbl.Text = "No comms available"
            AvailConnsLst.Items.Clear()
            AvailableConns.Clear()
            m_CommsAvailConn = False
            nProg.Hide()

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' May be called repeatedly. The status text and list enabling change only on the transition to
    ''' available, and the m_Reconn check runs after it, so its text wins when both apply.
    ''' </summary>
    Public Sub CommsConnected()
        Try
            If Not m_CommsAvailConn Then
                m_CommsAvailConn = True
                LoadStatusLbl.Text = "Available connections"
                AvailConnsLst.Enabled = True
            End If
            If m_Reconn Then
                m_Reconn = False
                LoadStatusLbl.Text = "Reconnecting to calibration"
            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a .sic path, starting in the directory remembered by GetSetting, and stores the
    ''' chosen directory before FlashCfg writes the file. On success the saved file is opened in a
    ''' new ConfigReader docked as a document. Any exception is logged and reported in an error box.
    ''' </summary>
    Private Sub TrySaveCal()
        Dim dlgSaveFile As New SaveFileDialog()
        Try
            dlgSaveFile.Filter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
            dlgSaveFile.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
            dlgSaveFile.FileName = FlashCfg.ConfigName
            dlgSaveFile.OverwritePrompt = True
            If dlgSaveFile.ShowDialog = DialogResult.OK Then
                ' The directory is remembered even if SaveConfig then throws.
                SaveSetting("ZalvaTia", "Directories", "CalDir", System.IO.Path.GetDirectoryName(dlgSaveFile.FileName))
                FlashCfg.SaveConfig(dlgSaveFile.FileName)
                Dim frmConfigR = New ConfigReader(dlgSaveFile.FileName)
                frmConfigR.Show(Me.DockPanel, WeifenLuo.WinFormsUI.Docking.DockState.Document)
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("Failed to save calibraton", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes only the units text of each control, looked up by parameter name; values are not
    ''' touched. It uses the same group-box-only walk as UpdateLiveWindow.
    ''' </summary>
    Private Sub RefreshLiveWindow()

        For Each group As GroupBox In Me.MasterSplit.Panel2.Controls
            For Each tempCTL As Control In group.Controls
                If TypeOf tempCTL Is ConfigText.ConfigTxt Then
                    CType(tempCTL, ConfigText.ConfigTxt).ParamOpt = FlashCfg.GetUnitFromName(CType(tempCTL, ConfigText.ConfigTxt).ParamName)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' FlashCfg stores the edited value and returns the text to display, so the control shows the
    ''' value as FlashCfg holds it. Edits are ignored while the form is closing.
    ''' </summary>
    Private Sub HandleChange(ByVal sender As Object, ByVal e As ConfigText.CfgTxtChangedEventArgs)
        If m_Closing Then Exit Sub

        CType(sender, ConfigText.ConfigTxt).ParamValue = FlashCfg.UpdateConfigurableFromName(e.Value, e.ParamName)
    End Sub

    ''' <summary>
    ''' Flattens the edited table into one comma string, with the first index varying fastest. A 2x3
    ''' table is sent as (0,0),(1,0),(0,1),(1,1),(0,2),(1,2). FlashCfg converts that string and
    ''' returns the list the table shows.
    ''' </summary>
    Private Sub HandleInterpChange(ByVal sender As Object, ByVal e As ConfigText.InterpChangedEventArgs)
        If m_Closing Then Exit Sub

        Dim myNewVals As String = ""

        For j As Integer = 0 To e.Value.GetLength(1) - 1
            For i As Integer = 0 To e.Value.GetLength(0) - 1
                myNewVals &= e.Value(i, j) & ","
            Next
        Next

        myNewVals = myNewVals.Substring(0, myNewVals.Length - 1) 'remove the last comma...

        myNewVals = FlashCfg.UpdateConfigurableFromName(myNewVals, e.ParamName) 'Handle conversions etc inside :)

        ' The returned string must hold at least GetLength(0) x GetLength(1) items, or the
        ' read-back below indexes past the end of asArray.
        Dim asArray() As String = myNewVals.Split(CChar(","))

        Dim newVals(e.Value.GetLength(0) - 1, e.Value.GetLength(1) - 1) As String

        'update the table with the new vals for the x axis e.value use y so we preserve the correct columns to send as I was doing it the other way so you could vert or horiz grow
        For i As Integer = 0 To e.Value.GetLength(0) - 1
            For j As Integer = 0 To e.Value.GetLength(1) - 1
                ' The read-back has the second index varying fastest: newVals(i, j) takes element
                ' j + i x GetLength(1). For a 2x3 table, newVals(1,0) takes element 3.
                newVals(i, j) = asArray(j + (i * e.Value.GetLength(1)))
            Next
        Next

        CType(sender, ConfigText.InterpTable).Values = newVals
    End Sub

    ''' <summary>
    ''' Flattens in the same order as HandleInterpChange, but sized by the sender's xDimension and
    ''' yDimension, and it sends empty cells as empty strings. After the update the table is
    ''' reloaded from GetValuesStringFromGearMap rather than from the returned string.
    ''' </summary>
    Sub HandleInterpMapChange(ByVal sender As Object, ByVal e As ConfigText.InterpChangedEventArgs)
        Dim myNewVals As String = ""

        For j As Integer = 0 To CType(sender, ConfigText.InterpTable).yDimension - 1
            For i As Integer = 0 To CType(sender, ConfigText.InterpTable).xDimension - 1
                myNewVals &= CStr(IIf(e.Value(i, j) Is Nothing, "", e.Value(i, j))) & ","
            Next
        Next

        myNewVals = myNewVals.Substring(0, myNewVals.Length - 1) 'remove the last comma...

        myNewVals = FlashCfg.UpdateConfigurableFromName(myNewVals, e.ParamName)

        CType(sender, ConfigText.InterpTable).Values = FlashCfg.GetValuesStringFromGearMap(e.ParamName)
    End Sub

    ''' <summary>
    ''' A return of -1 from UpdateDividerFromName counts as failure and shows a message. Otherwise
    ''' the configuration is updated and the table reloaded by name, so it shows values at the new
    ''' scale.
    ''' </summary>
    Private Sub HandleDPsChange(ByVal sender As Object, ByVal e As ConfigText.InterpChangedEventArgs)
        If FlashCfg.UpdateDividerFromName(e.Numeric, e.ParamName) <> -1 Then
            FlashCfg.UpdateConfig(True)
            CType(sender, ConfigText.InterpTable).Values = FlashCfg.GetInterpValuesFromName(e.ParamName)
        Else
            MessageBox.Show("Changing the scale of this table failed")
        End If
    End Sub

    ''' <summary>
    ''' Starts a calibration read. It resets the config index and draws a magic ID, where
    ''' CByte(Rnd() * 127) gives 0 to 127 and the loop rejects 0, leaving 1 to 127. It then clears
    ''' both SD file lists, sends the request with the ID in the last byte, and sets the read state
    ''' to ASK before starting m_CalTmr.
    ''' </summary>
    Public Sub Button1Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_ConfigIndx = 0
        m_MagicID = 0
        Do While m_MagicID = 0
            m_MagicID = CByte(Rnd() * 127)
        Loop
        m_SDFileHandler.ClearSDFiles()
        Me.SDFilesLst.Items.Clear()
        CANWrapper.Instance.SendCANMsg(m_CfgID, New Byte() {&HA1, 0, 0, 0, 0, 0, 0, m_MagicID}, 8, 0, False, False)
        m_CalRead = CalRead_T.ASK
        m_CalTmr.Start()
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: bootloader and missing-calibration exits, the closing and file-mode
    ''' exits, and the link check for header versions above 1. Connected ticks then refresh the
    ''' selected tab, send the status message and stream changes. Finally they refresh the input
    ''' sources on every fifth tick, the live window, the shift log, the SD list and the indicators.
    ''' </summary>
    Public Sub UpdateTmrTick(ByVal sender As System.Object, ByVal e As EventArgs) Handles UpdateTmr.Tick
        Static LiveRefreshTick As Integer = 0

        LiveRefreshTick += 1
        ' LiveRefreshTick cycles 0 to 4 and advances even when the tick exits early, so the input
        ' sources refresh on every fifth tick.
        LiveRefreshTick = LiveRefreshTick Mod 5

        ' This exit comes after the counter has advanced, so the five-tick cycle keeps running
        ' while the bootloader is live.
        If BootLoaderHelper.BootloaderLive Then
            Exit Sub
        End If

        Try
            ' With no calibration the timer turns itself off, and ticks stop until UpdateTmr is
            ' enabled again.
            If FlashCfg Is Nothing Then
                UpdateTmr.Enabled = False
                Exit Sub
            End If
            MasterSplit.Visible = True
            MasterSplit.BringToFront()

            If m_Closing Then Exit Sub

            ' A calibration loaded from file only gets its panel shown; no link check, messages or
            ' refresh run.
            If m_ConfigFromFile Then
                Exit Sub
            End If

            ' Only header versions above 1 check the link timeout; older versions go straight to
            ' the refresh and send steps.
            If FlashCfg.HeaderVersion > 1 Then
                Dim TickDiff As TimeSpan = TimeSpan.FromTicks(Now.Ticks - m_LastRxTick)
                ' TimeSpan ticks are 100 ns, so 20,000,000 means more than 2 seconds since
                ' m_LastRxTick.
                If TickDiff.Ticks > 20000000 Then

                    ' Added a counter so we do not flash immediatley on disconnection.
                    m_iDisconnectFlashCounter += 1
                    If (m_iDisconnectFlashCounter >= MAX_CAL_READ_TRIES) Then
                        m_bDisconnectFlash = Not m_bDisconnectFlash
                        m_iDisconnectFlashCounter = 0
                    End If

                    If (m_bDisconnectFlash) Then
                        ' Flash Red every couple of seconds
                        TsStatusLbl.BackgroundImage = m_oBackgroundBitmap_Red
                        TsStatusLbl.ForeColor = Color.White
                    Else
                        ' turn back to default
                        TsStatusLbl.BackgroundImage = Nothing
                        TsStatusLbl.ForeColor = Color.Black
                    End If

                    TsStatusLbl.Text = "Disconnected"
                    Me.MasterTabs.Enabled = True

                    FlashCfg.Live = False
                    tsFlashCmd.Visible = False
                    tsCalState.Visible = False
                    TsExpCANTx.Visible = False
                    tsCalibrationHistory.Visible = False
                    tsPB.Visible = False
                    FwSep.Visible = False
                    TsSepHelp.Visible = True
                    Me.ConfigUpdates.Clear()
                    nProg.Hide()
                    TsLoggerLbl.Visible = False

                    ' If protected-write data is still pending when the link drops, the pending
                    ' data is cleared, the timer stopped and the modal forms closed. The magic ID
                    ' is bitwise inverted, the write-failure message shown unless firmware was
                    ' updated, and a save offered. Both branches exit, so the offline prompt below
                    ' is not reached and the timer stays off.
                    If m_FPW.NewCalData.Count Then
                        m_FPW.FlashWriteClear()
                        UpdateTmr.Enabled = False
                        FindAndCloseModalForms()
                        m_MagicID = Not m_MagicID
                        If Not m_HasFWUpdated Then
                            IxbedorMessageFrm.Show(Me, "Calibration write error", "Sending Calibration Failed, the unit is offline", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 2)
                        End If

                        If IxbedorMessageFrm.Show(Me, "Save Calibration", "Save the current calibration to disk?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then
                            TrySaveCal()
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If

                    ' The offline prompt is offered only once per disconnection and only when
                    ' m_SaveDlg is False; clicking Yes runs TrySaveCal.
                    If m_Connected Then
                        If Not FlashCfg Is Nothing Then
                            ' we are live, the current calibration is hooked up
                            'if this is the same cal we need to show a message
                            If Not m_ShowOnce Then
                                If Not m_SaveDlg Then
                                    m_ShowOnce = True
                                    FindAndCloseModalForms()
                                    m_CSUMRecovery = False
                                    m_CSUMFail = False
                                    If Not m_HasFWUpdated Then
                                        If IxbedorMessageFrm.Show(Me, "Offline Edit Mode", "Calibration has gone offline, would you like to move to offline edit mode?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 1) = Windows.Forms.DialogResult.Yes Then
                                            TrySaveCal()
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If
                    ' Every disconnected tick ends here, so no status message, update sending or
                    ' live refresh happens while offline.
                    Exit Sub
                Else
                    ' The connected branch restores the green status and shows the live toolstrip
                    ' items. If the offline prompt had been handled, it closes any modal forms and
                    ' clears m_ShowOnce so the prompt can appear again.
                    Me.MasterTabs.Enabled = True
                    TsStatusLbl.BackgroundImage = m_oBackgroundBitmap_Green
                    TsStatusLbl.ForeColor = Color.White
                    TsStatusLbl.Text = "Connected"
                    FlashCfg.Live = True
                    tsFlashCmd.Visible = True
                    TsExpCANTx.Visible = True
                    tsCalibrationHistory.Visible = True
                    tsCalState.Visible = True
                    tsPB.Visible = True
                    FwSep.Visible = True
                    TsSepHelp.Visible = True
                    LoadCalibCmd.Enabled = True

                    If m_ShowOnce Then
                        FindAndCloseModalForms()
                        m_ShowOnce = False
                    End If
                End If
            End If

            ' Only the selected tab's group boxes are refreshed here; the Panel2 live window is
            ' refreshed later by UpdateLiveWindow.
            For Each ctl As Control In Me.CfgTabs.SelectedTab.Controls
                If TypeOf ctl Is GroupBox Then
                    For Each ctlText As Control In ctl.Controls
                        If TypeOf ctlText Is ConfigText.ConfigTxt Then
                            If CType(ctlText, ConfigText.ConfigTxt).ParamAddress <> 0 Then
                                CType(ctlText, ConfigText.ConfigTxt).ParamValue = FlashCfg.GetValueFromAddress(CType(ctlText, ConfigText.ConfigTxt).ParamAddress)
                            End If
                        End If
                    Next
                End If
            Next

            ' Sent on every connected tick: byte 2 is the selected tab's ID, byte 3 the SD inhibit
            ' flag and byte 4 the function-test value.
            CANWrapper.Instance.SendCANMsg(m_CfgID, New Byte() {&HAB, 0,
                           FlashCfg.GetTabIDFromName(Me.CfgTabs.SelectedTab.Text),
                           m_InhibitSD,
                           FlashCfg.GetFunctionTest,
                           0, 0, 0}, 8, 0, False, False)

            ' Header versions below 14 stream ConfigUpdates directly; 14 and above hand writing to
            ' m_FPW.ProtectedCalibrationWrite.
            If FlashCfg.HeaderVersion < 14 Then
                ' Tabs are refreshed only when no updates are queued.
                If Me.ConfigUpdates.Count = 0 Then
                    ReFreshTabs()
                End If

                If Me.ConfigUpdates.Count <> 0 AndAlso FlashCfg.Updating Then
                    nProg.SetMax = m_ChangesMax
                    tsPB.MaxValue = m_ChangesMax
                    ' Progress shows the changes already done as the maximum minus the remaining
                    ' count; a maximum of 40 with 15 remaining shows 25.
                    tsPB.Value = m_ChangesMax - m_ChangesCnt
                    nProg.SetValue = m_ChangesMax - m_ChangesCnt
                    nProg.SetLabel = "Sending changes to " & FlashCfg.ProductName
                Else
                    tsPB.Value = 0
                    tsCalState.Image = My.Resources.OK
                End If

                ' The lock is held while iterating, so code that takes the same lock cannot change
                ' the list during the loop.
                SyncLock m_ConfigUpdatesSync
                    For Each upd As ConfigUpdate In Me.ConfigUpdates
                        ' Each queued update is resent at most once per 50 ms of
                        ' Environment.TickCount; entries are not removed here.
                        If (upd.Sent + 50 < Environment.TickCount) Then
                            upd.Sent = Environment.TickCount
                            ' Byte 1 stays zero. Bytes 2-3 and 4-5 take the first two bytes of
                            ' BitConverter output for the offset and value, which are the low
                            ' bytes on a little-endian machine, and bytes 6-7 a fixed constant.
                            Dim sendData(7) As Byte
                            sendData(0) = &HAD
                            Buffer.BlockCopy(BitConverter.GetBytes(upd.Offset), 0, sendData, 2, 2)
                            Buffer.BlockCopy(BitConverter.GetBytes(upd.Value), 0, sendData, 4, 2)
                            Buffer.BlockCopy(BitConverter.GetBytes(22354), 0, sendData, 6, 2)
                            CANWrapper.Instance.SendCANMsg(m_CfgID, sendData, 8, 0, False, False)
                        End If
                    Next
                End SyncLock
            Else
                ' Called every tick. The count of pending NewCalData afterwards decides whether
                ' progress is shown or the transfer is treated as complete.
                m_FPW.ProtectedCalibrationWrite(m_CfgID)

                If (m_FPW.NewCalData.Count) Then
                    FlashCfg.Updating = True
                    nProg.SetValue = m_ChangesMax - m_ChangesCnt
                    tsPB.Value = m_ChangesMax - m_ChangesCnt

                    tsCalState.Image = My.Resources.Edit
                Else
                    ' On completion the retry and change counters are reset and the tabs
                    ' refreshed; the progress form stays up while m_Refreshing is set.
                    If Not m_Refreshing Then nProg.Hide()
                    m_CalRetries = 0
                    m_ChangesMax = 0
                    m_ChangesCnt = 0
                    tsPB.Value = 0
                    tsCalState.Image = My.Resources.OK
                    ReFreshTabs()
                End If
            End If

            If LiveRefreshTick = 0 Then
                InputSrcUpdateLive()
                CANInputUpdateLive()
            End If

            UpdateLiveWindow()

            ShiftLogging.UpdateShiftLog(Me.ShiftLogLV)

            ' The list is rebuilt unsorted and sorted again after filling, and TopIndex is
            ' restored so the view does not jump.
            If m_SDFileHandler.NewSDFiles Then
                SDFilesLst.Sorted = False
                Dim Indx As Integer = SDFilesLst.TopIndex
                SDFilesLst.Items.Clear()
                For Each SDF As SDFiles.SDFile_t In m_SDFileHandler.SDFiles
                    SDFilesLst.Items.Add("SD Log File " & SDF.LogNum.ToString("D3") & " " & (SDF.LogSize / 1024).ToString("F1") & "KB")
                Next
                m_SDFileHandler.NewSDFiles = False
                SDFilesLst.Sorted = True
                SDFilesLst.TopIndex = Indx
            Else
                For Each SDF As SDFiles.SDFile_t In m_SDFileHandler.SDFiles
                    If SDF.LogLive Then
                        Dim Indx As Integer = SDFilesLst.TopIndex
                        ' Live entries are rewritten in place at index LogNum - 1, which relies on
                        ' item order matching log numbers from 1; log 3 sits at index 2.
                        SDFilesLst.Items(SDF.LogNum - 1) = "SD Log File " & SDF.LogNum.ToString("D3") & " " & (SDF.LogSize / 1024).ToString("F1") & "KB Live"
                        SDFilesLst.TopIndex = Indx
                    End If
                Next
            End If

            ' Made visible first so that only the HIDE state hides it; every other listed state
            ' just sets the image.
            TsLoggerLbl.Visible = True
            Select Case m_LoggerState
                Case Logger_t.HIDE
                    TsLoggerLbl.Visible = False
                Case Logger_t.OK
                    TsLoggerLbl.Image = My.Resources.OK
                Case Logger_t.FAIL
                    TsLoggerLbl.Image = My.Resources.Cancel
                Case Logger_t.LOGGING
                    TsLoggerLbl.Image = My.Resources.Save
                Case Logger_t.BURST
                    TsLoggerLbl.Image = My.Resources.SaveBurst
            End Select
            If m_CSUMRecovery Or m_CSUMFail Then
                tsCSUMerr.Visible = True
            Else
                tsCSUMerr.Visible = False
            End If

            If m_CSUMFail Then
                tsCSUMerr.Text = "Checksum error"
            End If
            ' When both flags are set the recovered text wins, because it is written last.
            If m_CSUMRecovery Then
                tsCSUMerr.Text = "Checksum recovered"
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

End Class
