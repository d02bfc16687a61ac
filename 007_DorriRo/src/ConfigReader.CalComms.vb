' Reads a controller's calibration block over CAN and writes edits back to it, as part of a docked
' form. Incoming frames enter NewCANData, which dispatches on the first data byte. A size reply
' allocates a buffer, data frames fill it by offset, and the final chunk either builds a
' FlashConfig and lays out the UI or refreshes an existing one. Edits raised through
' FlashConfig.ConfigChanged reach NewConfigData. Depending on header version, they are either
' tracked in ConfigUpdates until echoed or queued on m_FPW for a protected write, acknowledged
' through &HDA, &HDB and &HDC frames. Timer callbacks CalTimerTO and HandleCalCommsTO retry the
' read and write steps and give up after MAX_CAL_READ_TRIES.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports ZenroZa
Imports ZalviRio
Imports CalnoLin

Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent



    Private tsCalState As System.Windows.Forms.ToolStripStatusLabel
    Private tsPB As JCS.Components.NeroBarToolStripItem
    Private CommsProgress As JCS.Components.NeroBar
    Private tsCalLbl As System.Windows.Forms.ToolStripLabel
    Private LoadStatusLbl As System.Windows.Forms.Label
    Private MasterSplit As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Receive buffer for the calibration image, sized from the &amp;HA1 reply and filled by
    ''' &amp;HA3 frames at the offset each frame carries.
    ''' </summary>
    Private m_ConfigBytes() As Byte
    ''' <summary>
    ''' Running count of calibration bytes copied so far, used only for progress; it is reset to 0
    ''' when a read is triggered and when the final chunk lands.
    ''' </summary>
    Private m_ConfigIndx As Integer
    ''' <summary>
    ''' Calibration length in bytes as reported by the device; it bounds every &amp;HA3 copy and
    ''' decides which frame is the last.
    ''' </summary>
    Private m_CfgSize As UInt16
    ''' <summary>
    ''' Identifier compared with the low 7 bits of byte 7 in &amp;H53 and failure frames. Setting it
    ''' to &amp;HFF guarantees no masked value (0 to &amp;H7F) can match it.
    ''' </summary>
    Private m_MagicID As Byte
    Private m_LastRxTick As Long
    Private m_InputsFailVal As UInt32
    Private m_InputsWarnVal As UInt32
    ''' <summary>
    ''' Set when the device echoes an &amp;HAD write, unless m_LoadSaveLock suppresses it.
    ''' </summary>
    Private m_SaveFileNeeded As Boolean
    Private m_LoadSaveLock As Boolean
    Private m_IsUSBLink As Boolean
    ''' <summary>
    ''' m_ChangesCnt counts outstanding edits and is decremented on each matching echo or &amp;HDA
    ''' reply; m_ChangesMax is only cleared once the count returns to zero.
    ''' </summary>
    Private m_ChangesCnt As Integer
    Private m_ChangesMax As Integer
    Private m_HasFWUpdated As Boolean
    Private m_IgnoreCSUM As Boolean
    Private m_CSUMFail As Boolean
    Private m_CSUMRecovery As Boolean
    Private m_Refreshing As Boolean




    ''' <summary>
    ''' Retries of the current write handshake step; it is reset only when an &amp;HDB or &amp;HDC
    ''' reply arrives.
    ''' </summary>
    Private m_CalRetries As Integer

    Private m_oBackgroundBitmap_Green As Bitmap
    Private m_oBackgroundBitmap_Red As Bitmap
    Private m_oBackgroundBitmap_Yellow As Bitmap
    ''' <summary>
    ''' Builds three solid square bitmaps in green, red and yellow, each MAX_CAL_READ_TRIES pixels
    ''' per side.
    ''' </summary>
    Private Sub LoadLabelColours()
        Me.m_oBackgroundBitmap_Green = New Bitmap(MAX_CAL_READ_TRIES, MAX_CAL_READ_TRIES)
        Dim oGraphicsGreen As Graphics = Graphics.FromImage(Me.m_oBackgroundBitmap_Green)
        oGraphicsGreen.FillRectangle(New SolidBrush(Color.Green), New Rectangle(0, 0, MAX_CAL_READ_TRIES, MAX_CAL_READ_TRIES))
        Me.m_oBackgroundBitmap_Red = New Bitmap(MAX_CAL_READ_TRIES, MAX_CAL_READ_TRIES)
        Dim oGraphicsRed As Graphics = Graphics.FromImage(Me.m_oBackgroundBitmap_Red)
        oGraphicsRed.FillRectangle(New SolidBrush(Color.Red), New Rectangle(0, 0, MAX_CAL_READ_TRIES, MAX_CAL_READ_TRIES))
        Me.m_oBackgroundBitmap_Yellow = New Bitmap(MAX_CAL_READ_TRIES, MAX_CAL_READ_TRIES)
        Dim oGraphicsYellow As Graphics = Graphics.FromImage(Me.m_oBackgroundBitmap_Yellow)
        oGraphicsYellow.FillRectangle(New SolidBrush(Color.Yellow), New Rectangle(0, 0, MAX_CAL_READ_TRIES, MAX_CAL_READ_TRIES))
    End Sub

    ''' <summary>
    ''' Frames are sent to m_CfgID and accepted from m_CfgID + 1, so for m_CfgID = &amp;H100 replies
    ''' must arrive on ID &amp;H101.
    ''' </summary>
    Private m_CfgID As Integer
    Private m_TypeID As Integer
    Private m_Connected As Boolean
    Private m_Reconn As Boolean


    Public ReadOnly Property ConnectedToDevice() As Boolean
        Get
            Return m_Connected
        End Get
    End Property

    ''' <summary>
    ''' Returns the receive ID (m_CfgID + 1), not the transmit ID.
    ''' </summary>
    Public ReadOnly Property ConnectedToID() As Integer
        Get
            Return m_CfgID + 1
        End Get
    End Property

    ''' <summary>
    ''' Per-tick retry logic for the calibration read handshake, chosen by m_CalRead. Each state
    ''' allows MAX_CAL_READ_TRIES + 1 attempts, because the check is "greater than". With a limit of
    ''' 3, ticks 1 to 4 retry and tick 5 gives up.
    ''' </summary>
    Private Sub CalTimerTO(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            Select Case m_CalRead
                ' ASK: the connection request is repeated to the selected entry until the limit is
                ' reached; the list is then re-enabled for the user to try again.
                Case CalRead_T.ASK
                    If m_CalReadTries > MAX_CAL_READ_TRIES Then

                        m_CalTmr.Stop()
                        m_CalTmr.AutoReset = False


                        AvailConnsLst.Enabled = True
                        LoadStatusLbl.Text = "Unable to connect Try again"
                        m_CalReadTries = 0
                        ProgTmr.Enabled = False
                        CommsProgress.Value = 0
                    Else
                        DoConnectToCalibration(AvailConnsLst.SelectedItem)
                        m_CalReadTries += 1
                    End If
                ' TRIGGER: a size reply was received but no data has arrived yet, so the read
                ' request is resent with the byte index restarted.
                Case CalRead_T.TRIGGER
                    If m_CalReadTries > MAX_CAL_READ_TRIES Then

                        m_CalTmr.Stop()
                        AvailConnsLst.Enabled = True
                        LoadStatusLbl.Text = "Unable to connect Try again"
                        m_CalReadTries = 0
                        ProgTmr.Enabled = False
                        CommsProgress.Value = 0
                    Else
                        m_ConfigIndx = 0
                        ' This is the same 8-byte &HAC frame that the &HA1 handler sends, so a
                        ' lost request is simply repeated.
                        CANWrapper.Instance.SendCANMsg(m_CfgID, New Byte() {&HAC, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)
                        m_CalReadTries += 1
                    End If
                ' RECIEVE: nothing is resent here. Each &HA3 frame zeroes m_CalReadTries and
                ' restarts the timer, so this fails only when data stops arriving for more than
                ' the limit of ticks.
                Case CalRead_T.RECIEVE
                    ' The timer is forced to repeat so silent periods keep being counted; the
                    ' failure path below turns this off again.
                    m_CalTmr.AutoReset = True
                    If m_CalReadTries > MAX_CAL_READ_TRIES Then
                        m_CalTmr.AutoReset = False
                        m_CalTmr.Stop()
                        AvailConnsLst.Enabled = True

                        LoadStatusLbl.Text = "Unable to connect Try again"
                        ProgTmr.Enabled = False
                        CommsProgress.Value = 0
                        m_CalReadTries = 0
                        ' Returning to NONE means a late tick falls into Case Else and just stops
                        ' the timer.
                        m_CalRead = CalRead_T.NONE
                    Else
                        m_CalReadTries += 1
                    End If
                ' Any other state (NONE, DONE) needs no retries: the timer is stopped and the
                ' counter cleared.
                Case Else
                    m_CalTmr.Stop()

                    m_CalTmr.AutoReset = False

                    m_CalReadTries = 0

            End Select
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for FlashConfig.ConfigChanged. Each edit arrives with an offset and value, and a
    ''' final event arrives with Done set.
    ''' </summary>
    Private Sub NewConfigData(sender As Object, e As FlashConfig.ConfigChangedEventArgs)
        Dim sendMsg(7) As Byte
        ' The GUI is flagged busy on every event, including the Done event that returns early.
        CANWrapper.Instance().GUIBusy(True)
        ' Headers below 14 use per-edit echo tracking; newer headers batch edits into m_FPW for a
        ' protected write.
        If FlashCfg.HeaderVersion < 14 Then
            If Not e.Done Then
                sendMsg(0) = &HAD
                ' Frame layout: byte 0 is &HAD, bytes 2-3 hold the offset and bytes 4-5 the value,
                ' little-endian. The &HAD echo handler in NewCANData matches on these same
                ' positions.
                Buffer.BlockCopy(BitConverter.GetBytes(e.Offset), 0, sendMsg, 2, 2)
                Buffer.BlockCopy(BitConverter.GetBytes(e.Value), 0, sendMsg, 4, 2)
                Buffer.BlockCopy(BitConverter.GetBytes(&H5752), 0, sendMsg, 6, 2)
                Dim thisUpdate As ConfigUpdate
                thisUpdate.Offset = e.Offset
                thisUpdate.Value = e.Value
                thisUpdate.Sent = Environment.TickCount
                SyncLock (m_ConfigUpdatesSync)
                    ' Recorded with its send time under m_ConfigUpdatesSync, because the echo
                    ' handler removes entries from the CAN receive path.
                    ConfigUpdates.Add(thisUpdate)
                End SyncLock
            Else
                ' On the old header path, Done leaves without touching the change counters.
                Exit Sub
            End If
        Else
            ' Each edit is queued; nothing is sent until the Done event below.
            If Not e.Done Then
                m_FPW.AddNewCalData(e.Offset, e.Value)
            Else
                ' A calibration loaded from a file has no device to write to, so the tabs are only
                ' redrawn.
                If m_ConfigFromFile Then
                    ReFreshTabs()
                Else
                    ' Port writes to Calibration
                    If m_FPW.NewCalData.Count <> 0 Then
                        ' Starting the protected write; progress bars are scaled to the number of
                        ' queued edits.
                        m_FPW.Go = True

                        nProg.SetMax() = m_FPW.NewCalData.Count
                        tsPB.MaxValue = m_FPW.NewCalData.Count
                        nProg.SetLabel() = "Sending Changes to " & FlashCfg.ProductName
                    Else
                        tsCalState.Image = My.Resources.OK
                    End If
                End If
            End If
        End If
        ' The counters increase on every event that reaches here, including Done on the newer
        ' header path.
        m_ChangesCnt += 1
        m_ChangesMax += 1
    End Sub



    ''' <summary>
    ''' Resets the form to a fresh connecting state. It calls itself through Invoke when run off the
    ''' UI thread, such as from the CAN receive path.
    ''' </summary>
    Public Sub SetupReconnect()
        If Me.InvokeRequired = True Then
            Me.Invoke(Sub() SetupReconnect())
        Else
            IxbedorMessageFrm.CloseMessageBox(1, Me)
            Me.Text = AvailableConenctions.Instance.GetConnectionName(m_TypeID, m_CfgID + 1)
            Reconnecting = True
            MasterSplit.Visible = False
            MasterSplit.SendToBack()
            Call Button1Click(Me, New EventArgs)
            tsCalLbl.Text = ""
            tsCalState.Image = My.Resources.OK
            ProgTmr.Enabled = True
            AvailConnsLst.Enabled = False
            nProg.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Entry point for every received CAN frame. First, broadcast patterns are matched on the first
    ''' five data bytes. Then frames from m_CfgID + 1 are dispatched by their opcode in byte 0. Both
    ''' stages can act on the same frame.
    ''' </summary>
    Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
        If m_Closing Then Exit Sub
        If CANWrapper.Instance() Is Nothing Then Exit Sub
        Try
            ' While the bootloader is running, all frames are ignored.
            If BootLoaderHelper.BootloaderLive Then Exit Sub
            ' BitConverter.ToString yields upper-case hex pairs joined by hyphens; lower-casing
            ' both sides makes the comparison case-insensitive.
            Select Case BitConverter.ToString(CANMsg.Data, 0, 5).ToLower
                ' Announcement pattern: byte 6 gives the type and the frame ID the address. A type
                ' of &HFF is not listed.
                Case "53-68-69-66-74"
                    If CANMsg.Data(6) <> &HFF Then
                        AvailableConenctions.Instance.AddConnection(CANMsg.Data(6), CANMsg.ID)
                    End If

                ' Failure pattern for this connection: when the masked identifier matches, the
                ' loaded calibration is dropped, the UI is reset to the connection list and
                ' pending edits are discarded.
                Case "AC-97-96-99-8B".ToLower
                    If (CANMsg.Data(7) And &H7F) = m_MagicID Then
                        CommsProgress.Value = 0
                        UpdateTmr.Enabled = False
                        UpdateTmr.Stop()
                        If Not (FlashCfg Is Nothing) Then
                            FlashCfg = Nothing
                        End If
                        ' Each UI change is marshalled separately with Invoke, because this runs
                        ' on the CAN receive thread.
                        Invoke(Sub() MasterSplit.Visible = False)

                        Invoke(Sub() MasterSplit.SendToBack())

                        Invoke(Sub() Button1Click(Me, New EventArgs))

                        Invoke(Sub() tsCalLbl.Text = "")


                        Invoke(Sub() ProgTmr.Enabled = True)

                        Invoke(Sub() AvailConnsLst.Items.Clear())

                        Invoke(Sub() AvailConnsLst.Enabled = True)

                        Invoke(Sub() LoadStatusLbl.Text = "Writing to calibration failed")

                        Invoke(Sub() nProg.Hide())


                        ConfigUpdates.Clear()
                        ' &HFF cannot match any masked identifier, so later &H53 status frames
                        ' take the reconnect branch until the identifier is set again.
                        m_MagicID = &HFF
                    End If
                    ' Runs for every frame matching this pattern, whether or not the identifier
                    ' matched.
                    CheckAddAvailableConns(CANMsg.Data(6), CANMsg.ID)
            End Select


            If CANMsg.ID = (m_CfgID + 1) Then
                ' Every frame from the device refreshes the last-receive time.
                m_LastRxTick = Now.Ticks
                Select Case CANMsg.Data(0)
                    Case &HA1
                        ' Size reply: bytes 2-3 give the length. For example, 1030 allocates
                        ' indices 0 to 1029, and the read count logged below is 1030 \ 4 = 257,
                        ' because integer division drops the remainder.
                        m_CfgSize = BitConverter.ToUInt16(CANMsg.Data, 2)
                        ReDim m_ConfigBytes(m_CfgSize - 1)
                        m_ConfigIndx = 0



                        CANWrapper.Instance().SendCANMsg(m_CfgID, New Byte() {&HAC, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)


                        m_CalRead = CalRead_T.TRIGGER
                        m_CalReadTries = 0
                        m_CalTmr.Stop()
                        ' Stop then Start restarts the interval, so the first retry comes a full
                        ' tick after this reply.
                        m_CalTmr.Start()
                        CommsMonitor.AddCommsString("Rx: CalSize " & m_CfgSize.ToString)
                        CommsMonitor.AddCommsString("Config Reads required " & (m_CfgSize \ 4).ToString)

                    Case &HAB, &HAF
                        If Not FlashCfg Is Nothing Then
                            ' The address comes from bits 8-31 of the first word and the value
                            ' from bytes 4-7. For example, bytes AB 20 01 00 give &H000120AB,
                            ' which masks and shifts to &H120.
                            FlashCfg.UpdateFromAddress((BitConverter.ToUInt32(CANMsg.Data, 0) And &HFFFFFF00UI) >> 8, BitConverter.ToUInt32(CANMsg.Data, 4))
                        End If

                    Case &H53
                        ' Bit 7 of byte 7 marks a USB link. The flag is only ever set here, never
                        ' cleared.
                        If (CANMsg.Data(7) And &H80) <> 0 Then m_IsUSBLink = True
                        If Not FlashCfg Is Nothing Then
                            ' A matching identifier, or a header older than version 5 (which does
                            ' not carry one), means the session is still valid, so only the update
                            ' timer is started.
                            If (CANMsg.Data(7) And &H7F) = m_MagicID OrElse FlashCfg.HeaderVersion < 5 Then
                                ' A running UpdateTmr or an active bootloader means this status
                                ' has already been handled.
                                If BootLoaderHelper.BootloaderLive OrElse UpdateTmr.Enabled Then   ' If we already have a timer started or bootloader is active then disregard.
                                    Exit Sub
                                End If
                                IxbedorMessageFrm.CloseMessageBox(1, Me)


                                Invoke(Sub() UpdateTmr.Enabled = True)
                            Else
                                CommsMonitor.AddCommsString("Tx: RSYNC")
                                CommsProgress.Value = 0
                                UpdateTmr.Enabled = False
                                m_SaveFileName = ""
                                m_Refreshing = False
                                If Not FlashCfg Is Nothing Then FlashCfg = Nothing
                                If m_TypeID <> CANMsg.Data(6) Then m_TypeID = CANMsg.Data(6)
                                SetupReconnect()
                                ConfigUpdates.Clear()
                                m_Reconn = True
                            End If
                        End If

                    ' Echo of an &HAD write: the newest pending ConfigUpdates entry with the same
                    ' offset and value is removed, one per echo.
                    Case &HAD
                        If Not m_LoadSaveLock Then
                            m_SaveFileNeeded = True
                        End If
                        Dim i As Integer
                        SyncLock (m_ConfigUpdatesSync)
                            ' Searching backwards finds the most recent duplicate first, and Exit
                            ' For stops after a single removal.
                            For i = ConfigUpdates.Count - 1 To 0 Step -1
                                If (ConfigUpdates(i).Offset = BitConverter.ToUInt16(CANMsg.Data, 2)) AndAlso _
                                        (ConfigUpdates(i).Value = BitConverter.ToUInt16(CANMsg.Data, 4)) Then
                                    m_ChangesCnt -= 1
                                    ConfigUpdates.RemoveAt(i)
                                    Exit For
                                End If
                            Next
                        End SyncLock
                        ' The maximum is cleared only once every outstanding edit has been
                        ' confirmed.
                        If m_ChangesCnt = 0 Then m_ChangesMax = 0
                    Case &HA3
                        ' The offset is taken from bytes 1-3, because the low byte holds the
                        ' opcode. For example, A3 10 00 00 gives &H10A3 >> 8 = 16. A set top bit
                        ' in byte 3 makes it negative, and the check below rejects it.
                        Dim ptr As Integer = BitConverter.ToInt32(CANMsg.Data, 0) >> 8
                        ' Frames outside the buffer are dropped without changing the read state.
                        If m_ConfigBytes Is Nothing OrElse ptr < 0 OrElse ptr >= m_ConfigBytes.Length OrElse ptr >= m_CfgSize Then
                            Exit Select
                        End If
                        ' Any valid data frame moves to RECIEVE and zeroes the retry count, so
                        ' CalTimerTO only counts silence.
                        m_CalRead = CalRead_T.RECIEVE
                        m_CalReadTries = 0

                        m_CalTmr.Stop()
                        m_CalTmr.Start()

                        ' Every frame except the last carries a full 4-byte chunk. The last one is
                        ' recognised when ptr + 4 reaches or passes the size: with size 20, offset
                        ' 16 is last.
                        If ptr + 4 < m_CfgSize Then
                            Buffer.BlockCopy(CANMsg.Data, 4, m_ConfigBytes, ptr, 4)
                            m_ConfigIndx += 4
                            If Not FlashCfg Is Nothing Then
                                ' Progress is shown only when an already loaded calibration is
                                ' being re-read; the first load has no progress UI here.
                                If m_Refreshing = False Then
                                    m_Refreshing = True




                                    Invoke(Sub() nProg.Show())


                                    Invoke(Sub() nProg.SetMax = m_CfgSize)


                                    Invoke(Sub() nProg.SetValue = m_ConfigIndx)


                                    Invoke(Sub() nProg.SetLabel = "Refreshing calibration")

                                    Invoke(Sub() tsPB.MaxValue = m_CfgSize)

                                    Invoke(Sub() tsPB.Value = m_ConfigIndx)


                                    Invoke(Sub() tsCalState.Image = My.Resources.Edit)

                                Else


                                    Invoke(Sub() nProg.SetValue = m_ConfigIndx)

                                    Invoke(Sub() tsPB.Value = m_ConfigIndx)

                                End If
                            End If
                        Else
                            ' Only the bytes that remain are copied from the last chunk. For
                            ' example, size 18 at offset 16 copies 2 bytes from data bytes 4-5.
                            Select Case m_CfgSize - ptr
                                Case 4
                                    Buffer.BlockCopy(CANMsg.Data, 4, m_ConfigBytes, ptr, 4)
                                    m_ConfigIndx += 4
                                Case 3
                                    Buffer.BlockCopy(CANMsg.Data, 4, m_ConfigBytes, ptr, 3)
                                    m_ConfigIndx += 3
                                Case 2
                                    Buffer.BlockCopy(CANMsg.Data, 4, m_ConfigBytes, ptr, 2)
                                    m_ConfigIndx += 2
                                Case 1
                                    Buffer.BlockCopy(CANMsg.Data, 4, m_ConfigBytes, ptr, 1)
                                    m_ConfigIndx += 1
                            End Select
                            ' Completion is decided by the offset of this frame alone.
                            ' m_ConfigIndx is not checked against the size before it is reset.
                            m_ConfigIndx = 0
                            If FlashCfg Is Nothing Then

                                m_CalRead = CalRead_T.DONE

                                Dim csumOK As Boolean
                                ' First load: FlashConfig parses the buffer and reports through
                                ' csumOK whether its checksum passed.
                                FlashCfg = New FlashConfig(m_ConfigBytes, csumOK, Me)

                                Dim tmpStr As String = ""
                                FlashCfg.GetSaveHistoryFilePath(tmpStr)

                                Dim badPath As Boolean = False

                                ' The history path is checked for characters invalid in file
                                ' names; if it holds any, history is skipped and only a debug
                                ' event is logged.
                                For Each iChar As Char In IO.Path.GetInvalidFileNameChars
                                    If tmpStr.Contains(iChar) Then
                                        badPath = True
                                    End If
                                Next

                                If badPath = False Then
                                    Dim different As Boolean = False
                                    Dim latestSave As FlashConfig.SaveConfigHistoryEntry
                                    latestSave = FlashCfg.GetLastSavedCalibration()
                                    If latestSave IsNot Nothing Then
                                        ' A new history entry is written only if no previous entry
                                        ' exists, its length differs, or any byte differs.
                                        ' Identical re-reads add nothing.
                                        If FlashCfg.FlashCfgBytes.Length = latestSave.CalibrationData.Length Then
                                            For iByte As Integer = 0 To FlashCfg.FlashCfgBytes.Length - 1
                                                If FlashCfg.FlashCfgBytes(iByte) <> latestSave.CalibrationData(iByte) Then
                                                    different = True
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            different = True
                                        End If
                                    Else
                                        different = True
                                    End If

                                    If different = True Then

                                        Dim saveEntry As New FlashConfig.SaveConfigHistoryEntry
                                        saveEntry.DateTimeOffset = Now

                                        saveEntry.Description = String.Format("Calibration Read From {0}", FlashCfg.ProductName)

                                        saveEntry.UserName = Environment.UserName

                                        saveEntry.MachineName = Dns.GetHostName

                                        ' The entry shares the receive buffer array rather than a
                                        ' separate copy.
                                        saveEntry.CalibrationData = m_ConfigBytes
                                        FlashCfg.SaveConfigChangeToHistoryFile(saveEntry)
                                    End If
                                Else
                                    DebugLog.Instance.LogEvent(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, "NewCANData", "Calibration history cannot be accessed due to the controller having either an invalid serial number or product name", DebugLog.enumDebugEventType.Debug)
                                End If
                                ' A checksum failure is accepted when m_IgnoreCSUM is set.
                                ' Otherwise, the parsed calibration is discarded and only a status
                                ' message remains.
                                If (csumOK Or m_IgnoreCSUM) Then
                                    m_ConfigFromFile = False
                                    ' BeginInvoke queues the layout without blocking the receive
                                    ' thread. The ConfigChanged handler is attached only on this
                                    ' successful path.
                                    BeginInvoke(Sub() DoConfigLayout())

                                    ProgTmr.Enabled = False
                                    AddHandler FlashCfg.ConfigChanged, AddressOf NewConfigData
                                Else
                                    Invoke(Sub() LoadStatusLbl.Text = "Calibration checksumming failed")

                                    FlashCfg = Nothing
                                End If
                            Else
                                ' Re-read of a loaded calibration: m_Refreshing is cleared only
                                ' when CheckUpdate returns True; the layout is redrawn either way.
                                If (FlashCfg.CheckUpdate(m_ConfigBytes) = True) Then
                                    m_Refreshing = False
                                End If


                                Invoke(Sub() RefreshLayout())

                                Invoke(Sub() nProg.Hide())
                            End If


                            ' After a firmware update, a separate thread asks whether to load a
                            ' calibration; FWupdateCalLoad marshals itself onto the UI thread.
                            If m_HasFWUpdated Then
                                Dim FWupdateCal As New Thread(AddressOf FWupdateCalLoad)
                                FWupdateCal.Start()
                                m_HasFWUpdated = False
                            End If




                            m_HasFWUpdated = False
                        End If

                    ' Status values: byte 1 selects which one is carried, and bytes 4-7 hold the
                    ' value.
                    Case &HA5
                        If CANMsg.Data(1) = &H0 Then
                            m_InputsFailVal = BitConverter.ToUInt32(CANMsg.Data, 4)
                        End If
                        If CANMsg.Data(1) = &H1 Then
                            m_InputsWarnVal = BitConverter.ToUInt32(CANMsg.Data, 4)
                        End If
                        If CANMsg.Data(1) = &H3 Then
                            If Not (FlashCfg Is Nothing) Then
                                ' The maximum write size is taken only while it is still 0, so the
                                ' first report sticks for both FlashCfg and m_FPW.
                                If FlashCfg.MaxWriteSize = 0 Then
                                    FlashCfg.MaxWriteSize = BitConverter.ToUInt32(CANMsg.Data, 4)
                                    m_FPW.MaxWriteSize = BitConverter.ToUInt32(CANMsg.Data, 4)
                                End If
                            End If
                        End If
                        If CANMsg.Data(1) = &H4 Then
                            ' Bit 0 sets the checksum-fail flag and bit 1 the recovery flag; a
                            ' non-zero masked result converts to True.
                            m_CSUMFail = BitConverter.ToUInt32(CANMsg.Data, 4) And &H1UI
                            m_CSUMRecovery = BitConverter.ToUInt32(CANMsg.Data, 4) And &H2UI
                        End If

                    Case &HA8
                        ShiftLogging.UpdateShiftLog(CANMsg.Data)
                    Case &HD1
                        If Not CANMsg.Data(1) = 0 Then
                            ' The size in bytes 4-7 counts 512-byte blocks, so 10 becomes 5120.
                            ' Bit 4 of byte 3 is passed as the flag.
                            m_SDFileHandler.AddNewSDFile(CANMsg.Data(1), BitConverter.ToUInt32(CANMsg.Data, 4) * 512, (CANMsg.Data(3) And &H10) <> 0)
                        End If
                        ' Later checks override earlier ones, so &H4 wins over &H2, which wins
                        ' over &H8. For example, &H0A gives LOGGING. A non-zero value with none of
                        ' these bits set leaves the state unchanged.
                        If CANMsg.Data(3) <> 0 Then
                            If (CANMsg.Data(3) And &H8) Then
                                m_LoggerState = Logger_t.OK
                            End If
                            If (CANMsg.Data(3) And &H2) Then
                                m_LoggerState = Logger_t.LOGGING
                            End If
                            If Not (CANMsg.Data(3) And &H4) = 0 Then
                                m_LoggerState = Logger_t.BURST
                            End If
                        Else
                            m_LoggerState = Logger_t.HIDE
                        End If


                    Case &HDA

                        ' A True result sends &HDB and arms a 500 ms sync timer, so a missing
                        ' reply triggers HandleCalCommsTO.
                        If m_FPW.ProtectWriteRecieved(BitConverter.ToUInt16(CANMsg.Data, 2), BitConverter.ToUInt16(CANMsg.Data, 4)) Then
                            CommsMonitor.AddCommsString("Tx: DATA COMP")
                            m_FPW.SyncTimer.Interval = 500
                            m_FPW.SyncTimer.Stop()
                            m_FPW.SyncTimer.Start()
                            CANWrapper.Instance().SendCANMsg(m_CfgID, New Byte() {&HDB, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)
                        End If
                        ' The change count drops on every &HDA frame, whether or not the write was
                        ' recognised.
                        m_ChangesCnt -= 1

                    Case &HDB
                        m_FPW.SyncTimer.Stop()
                        CommsMonitor.AddCommsString("Rx: DATA ACK")
                        ' Once the write completes with no data left, a checksum check is
                        ' requested and the state moves to CHECKING. If data remains, the next
                        ' block is written instead.
                        If m_FPW.ProtectWriteComplete = True Then
                            If m_FPW.NewCalData.Count = 0 Then

                                CANWrapper.Instance().SendCANMsg(m_CfgID, New Byte() {&HDC, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)
                                CommsMonitor.AddCommsString("Tx: CSUM CHK")
                                m_FPW.SyncTimer.Interval = 500
                                m_FPW.SyncTimer.Stop()
                                m_FPW.SyncTimer.Start()
                                m_FPW.FlashWriteState = FlashProtectedWrite.FlashWriteStates_t.CHECKING

                            Else
                                m_CalRetries = 0
                                m_FPW.SyncTimer.Stop()
                                m_FPW.FlashDataWritten()
                            End If
                        End If

                    Case &HDC
                        m_CalRetries = 0
                        m_FPW.SyncTimer.Stop()
                        m_FPW.FlashDataWritten()
                        ' A non-zero byte 1 means the device reported a good checksum; zero shows
                        ' a warning icon.
                        If (CANMsg.Data(1) <> 0) Then
                            CommsMonitor.AddCommsString("Rx: CSUM OK")
                            Invoke(Sub() tsCalState.Image = My.Resources.OK)

                        Else
                            CommsMonitor.AddCommsString("Rx: CSUM FAIL")
                            Invoke(Sub() tsCalState.Image = My.Resources.Warning)

                        End If
                End Select
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resends whichever write step is waiting: &amp;HDB while WRITING, &amp;HDC while CHECKING.
    ''' Each resend restarts the sync timer and counts a retry. Once MAX_CAL_READ_TRIES is reached,
    ''' the write is abandoned.
    ''' </summary>
    Private Sub HandleCalCommsTO(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
        If (m_FPW.FlashWriteState = FlashProtectedWrite.FlashWriteStates_t.WRITING) Then
            CANWrapper.Instance().SendCANMsg(m_CfgID, New Byte() {&HDB, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)
            CommsMonitor.AddCommsString("Tx: DATA COMP RS")
            m_FPW.SyncTimer.Stop()
            m_FPW.SyncTimer.Start()
            m_CalRetries += 1
        ElseIf (m_FPW.FlashWriteState = FlashProtectedWrite.FlashWriteStates_t.CHECKING) Then
            CANWrapper.Instance().SendCANMsg(m_CfgID, New Byte() {&HDC, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)
            CommsMonitor.AddCommsString("Tx: CSUM CHK RS")
            m_FPW.SyncTimer.Stop()
            m_FPW.SyncTimer.Start()
            m_CalRetries += 1
        End If
        If m_CalRetries >= MAX_CAL_READ_TRIES Then
            m_FPW.SyncTimer.Stop()
            m_FPW.FlashWriteClear()
            FindAndCloseModalForms()

            ' The error box is not shown after a firmware update, when the unit is expected to
            ' drop off.
            If (m_HasFWUpdated = False) Then


                IxbedorMessageFrm.Show(Me, "Calibration write error", "Sending Calibration Failed, the unit has gone offline. This may have resulted in a damaged calibration", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 2)
            End If

            ' Byte Not complements every bit, for example &H12 becomes &HED. For any value up to
            ' &H7F, the result has its top bit set. It then cannot equal the masked identifier in
            ' an &H53 frame, so the next status frame reconnects unless the header version is
            ' below 5.
            m_MagicID = (Not m_MagicID)

        End If

        ' Message box 3 is closed on every timeout, whether or not a retry was sent.
        IxbedorMessageFrm.CloseMessageBox(3, Me)
    End Sub

    ''' <summary>
    ''' Runs on a worker thread started after a calibration read, then re-enters itself on the UI
    ''' thread before prompting.
    ''' </summary>
    Private Sub FWupdateCalLoad()
        If Me.InvokeRequired = True Then
            Dim d As New FWUpdateCalLoadDeleg(AddressOf FWupdateCalLoad)
            Me.Invoke(d, New Object() {})
        Else
            If IxbedorMessageFrm.Show(Me, "Load calibration", "Do you want to load a calibration?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE) = Windows.Forms.DialogResult.Yes Then

                Call LoadCalCmdClick(Me, New EventArgs)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Hidden editor opened by Ctrl+double-click on the serial label. A confirmed serial is written
    ''' into the calibration and pushed with UpdateConfig(True).
    ''' </summary>
    Private Sub SetSerialNumber(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProductSerialLbl.DoubleClick
        If Control.ModifierKeys() = Keys.Control Then
            Dim tmp As New SerialNumber
            tmp.SerialNumber = FlashCfg.SerialNumber
            If tmp.ShowDialog = Windows.Forms.DialogResult.OK Then
                FlashCfg.SerialNumber = tmp.SerialNumber
                FlashCfg.UpdateConfig(True)
            End If
            tmp.Dispose()
            ' The label is refreshed even when the dialog is cancelled.
            ProductSerialLbl.Text = FlashCfg.SerialNumber
        End If
    End Sub

End Class
