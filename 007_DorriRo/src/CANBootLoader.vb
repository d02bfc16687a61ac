' Flashes firmware into a controller from a WinForms dialog, either through the USB upgrade and
' recovery calls of the CANWrapper singleton or over CAN with a line-by-line text protocol.
' Browsing picks the file and, for ordinary controllers, reads its product name; the Flash button
' compares that name with the device's and then picks the USB or CAN path. The CAN path runs on a
' worker thread: an optional reset handshake, a "hi" greeting, then every non-empty file line sent
' in frames of at most 8 bytes, each waiting for an "ok". The CAN receive callback rebuilds reply
' text and sets the shared flags m_Proceed, m_Failed and m_ReSend, which the worker polls against
' a 5 second stopwatch. The receive handler is subscribed in the constructor and removed on cancel
' or on closing.
Imports System.IO
Imports System.Threading
Imports CalnoLin
Imports ZalviRio

''' <summary>
''' Its state is touched from three places: the UI thread, the flash worker thread, and whatever
''' thread raises CANMessageRcvd.
''' </summary>
Public Class CANBootLoader

    ''' <summary>
    ''' Frames with this ID are the only ones passed to DataRx. When there is no recovery boot, the
    ''' reset command is also addressed to this ID, and APS and recovery modes overwrite it.
    ''' </summary>
    Private m_CANRxID As UInteger
    ''' <summary>
    ''' ID used for the "hi" greeting and file-line frames. It is overwritten with 16 for APS and
    ''' with 2046 in recovery mode.
    ''' </summary>
    Private m_CANTxID As UInteger
    Private m_IsFlashCfg As Boolean
    Private m_ControllerName As String
    Private m_USBDirect As Boolean
    Private m_IsAnalyser As Boolean
    Private m_AnalyserName As String
    Private m_AllFiles As Boolean
    Private m_FlashCal As ZenroZa.FlashConfig
    Private m_IsAPS As Boolean
    ''' <summary>
    ''' Set by DataRx when a reply is accepted and cleared by each sender before it waits. The flash
    ''' thread polls it.
    ''' </summary>
    Private m_Proceed As Boolean = False
    ''' <summary>
    ''' Set by DataRx once "nok" replies pass the retry limit. The flash thread then stops with an
    ''' error.
    ''' </summary>
    Private m_Failed As Boolean = False
    ''' <summary>
    ''' Set by DataRx on a "nok" reply that is still within the limit. The flash thread clears it
    ''' and sends the same line again.
    ''' </summary>
    Private m_ReSend As Boolean
    ''' <summary>
    ''' Copied from RecoverChk when CAN flashing starts. It selects fixed IDs and skips the reset
    ''' handshake.
    ''' </summary>
    Private m_OrigBoot As Boolean = False
    ''' <summary>
    ''' Measures the time since the last send. WaitResp reports a timeout once 5000 ms have passed.
    ''' </summary>
    Private m_WaitRespSW As New Stopwatch()
    Private m_Cancelled As Boolean = False
    Private m_Progress As Integer
    ''' <summary>
    ''' Receive ID saved before APS flashing replaces the IDs, so the reset can still be sent to the
    ''' device's normal ID.
    ''' </summary>
    Private m_APSOrigID As UInteger
    Private m_FWProductName As String
    Private m_CurrentProductName As String
    Private SendLineMask As String = ""
    ''' <summary>
    ''' Reply text gathered across received frames until a line feed ends it.
    ''' </summary>
    Private ReturnedLine As String = ""
    ''' <summary>
    ''' Count of consecutive "nok" replies. An "ok" resets it to zero.
    ''' </summary>
    Private NOKCnt As Integer = 0

#Region "Properties"

    Public Property CANRxID() As UInteger
        Get
            Return m_CANRxID
        End Get
        Set(value As UInteger)
            m_CANRxID = value
        End Set
    End Property

    Public Property CANTxID() As UInteger
        Get
            Return m_CANTxID
        End Get
        Set(value As UInteger)
            m_CANTxID = value
        End Set
    End Property

    Public Property IsFlashCfg() As Boolean
        Get
            Return m_IsFlashCfg
        End Get
        Set(value As Boolean)
            m_IsFlashCfg = value
        End Set
    End Property

    Public Property ControllerName() As String
        Get
            Return m_ControllerName
        End Get
        Set(value As String)
            m_ControllerName = value
        End Set
    End Property

    Public Property USBDirect() As Boolean
        Get
            Return m_USBDirect
        End Get
        Set(value As Boolean)
            m_USBDirect = value
            ' Going USB-direct disables recovery and ticks the connection box.
            ' USBConnChkCheckedChanged copies the box back into m_USBDirect.
            If value Then
                RecoverChk.Enabled = False
                USBConnChk.Checked = True
            Else
                USBConnChk.Checked = False
            End If
        End Set
    End Property

    Public Property IsAnalyser() As Boolean
        Get
            Return m_IsAnalyser
        End Get
        Set(value As Boolean)
            m_IsAnalyser = value
            ' Analysers can't use recovery, so the box is disabled. Clearing the flag later does
            ' not enable it again.
            If value Then
                RecoverChk.Enabled = False
            End If
        End Set
    End Property

    Public Property AnalyserName() As String
        Get
            Return m_AnalyserName
        End Get
        Set(value As String)
            m_AnalyserName = value
        End Set
    End Property

    Public Property AllFiles() As Boolean
        Get
            Return m_AllFiles
        End Get
        Set(value As Boolean)
            m_AllFiles = value
        End Set
    End Property

    Public Property FlashCal() As ZenroZa.FlashConfig
        Get
            Return m_FlashCal
        End Get
        Set(value As ZenroZa.FlashConfig)
            m_FlashCal = value
        End Set
    End Property

    Public Property IsAPS() As Boolean
        Get
            Return m_IsAPS
        End Get
        Set(value As Boolean)
            m_IsAPS = value
        End Set
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ProductID As String)
        InitializeComponent()
        ' Receives every CAN frame for the life of the form. CancelCmdClick and the FormClosing
        ' handler remove it.
        AddHandler CANWrapper.Instance().CANMessageRcvd, AddressOf Me.NewCANData
        ' The value "IGNORE" makes FlashCmdClick skip the product name check.
        m_CurrentProductName = ProductID
    End Sub

#Region "Buttons"

    ''' <summary>
    ''' Browse command handler
    ''' </summary>
    Public Sub BrowseCmdClick(sender As Object, e As EventArgs)
        Dim Bootfile As FirmwareReader.SRecReader
        Dim FlashCal As ZenroZa.FlashConfig
        Dim ValidFile As Boolean

        Dim OpenDialog As New OpenFileDialog()
        ' The last used folder is kept with VB's GetSetting/SaveSetting and restored here.
        OpenDialog.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CANBootDir", "C:\")
        ' The allowed extension depends on the mode: .caf for analysers, .suf for USB-direct, and
        ' .sff otherwise.
        If IsAnalyser Then
            OpenDialog.Filter = "Ixbedor USB Firmware Files (*.caf)|*.caf"
        ElseIf USBDirect Then
            OpenDialog.Filter = "Ixbedor USB Firmware Files (*.suf)|*.suf"
        Else
            OpenDialog.Filter = "Ixbedor Firmware Files (*.sff)|*.sff"
        End If
        ' Appends a second filter entry, so the extension-specific one is still the default.
        If AllFiles Then
            OpenDialog.Filter &= "|All Files (*.*)|*.*"
        End If
        If OpenDialog.ShowDialog(Me) = DialogResult.OK Then
            PathTxt.Text = OpenDialog.FileName
            SaveSetting("ZalvaTia", "Directories", "CANBootDir", Path.GetDirectoryName(OpenDialog.FileName))

            ' Check the product ID in the header
            If Not IsAPS And Not IsAnalyser Then
                ' APS and analyser files are not parsed. For them m_FWProductName keeps its
                ' previous value, which is Nothing if it was never set.
                Bootfile = New FirmwareReader.SRecReader()
                Bootfile.ReadAndParseFile(New StreamReader(OpenDialog.FileName))
                ' FlashConfig reports through ValidFile whether the header parsed. When it didn't,
                ' the name becomes "Unknown", which won't match a real device name.
                FlashCal = New ZenroZa.FlashConfig(Bootfile.FwFlashCfg, ValidFile, Me)
                If ValidFile Then
                    m_FWProductName = FlashCal.ProductName
                Else
                    m_FWProductName = "Unknown"
                End If
                FlashCal = Nothing
                Bootfile = Nothing
            End If
        End If

    End Sub

    Public Sub DisableButtons()
        button1.Enabled = False
        button2.Enabled = False
        button3.Enabled = False
    End Sub

    Public Sub EnableButtons()
        button1.Enabled = True
        button2.Enabled = True
        button3.Enabled = True
    End Sub

    ''' <summary>
    ''' Flash command handler
    ''' </summary>
    Public Sub FlashCmdClick(sender As Object, e As EventArgs)
        Dim ws As String
        Dim Res As DialogResult

        BootLoaderHelper.BootloaderLive = True
        DisableButtons()

        ' Check the Product ID
        If m_CurrentProductName <> "IGNORE" Then
            ' VB compares a Nothing string as empty. So with no name read, the prompt appears
            ' unless the device name is also empty.
            If m_FWProductName <> m_CurrentProductName Then
                ws = "The firmware has a Product Name of " & m_FWProductName & " the current device has a product name of " & m_CurrentProductName & " are you sure you want to continue?"
                Res = IxbedorMessageFrm.Show(Me, "Product IDs", ws, IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                If Res <> DialogResult.Yes Then
                    EnableButtons()
                    Return
                End If
            End If
        End If

        ' ModifierKeys must equal exactly Alt, so Alt held with other modifiers still takes the
        ' CAN path.
        If m_USBDirect Or m_IsAnalyser Or ModifierKeys = Keys.Alt Then
            neroBar1.MaxValue = 100
            ' USBFlash runs synchronously on the UI thread, so the progress handler is attached
            ' only for the length of that call.
            AddHandler CANWrapper.Instance().CANFWUpgrade, AddressOf Me.USBFlashProgress
            USBFlash()
            EnableButtons()
            RemoveHandler CANWrapper.Instance().CANFWUpgrade, AddressOf Me.USBFlashProgress
            BootLoaderHelper.BootloaderLive = False
        Else
            ' CANFlash only starts the worker. The worker or the error paths re-enable the
            ' buttons, not this handler.
            CANFlash()
        End If
    End Sub

    Private Sub USBFlashProgress(Progress As Integer)
        ' Invoke moves the bar update onto the UI thread whichever thread raised the progress
        ' event.
        Invoke(Sub()
                   neroBar1.Value = Progress
               End Sub)
        ' Needed because USBFlash blocks the UI thread, and without it the bar would not repaint
        ' until the flash ends.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' USB direct flash
    ''' </summary>
    Private Sub USBFlash()
        ' Check we have a selected file
        If PathTxt.Text <> "" Then
            ' Check the file exists
            Dim ChkFile As New FileInfo(PathTxt.Text)
            If Not ChkFile.Exists Then
                IxbedorMessageFrm.Show(Me, "Error", "Invalid file selected", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
                EnableButtons()
                Return
            End If
        Else
            IxbedorMessageFrm.Show(Me, "Error", "No file selected", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
            EnableButtons()
            Return
        End If
        ' Flash an analyser (firmware upgrade)
        If IsAnalyser And AnalyserName <> "" Then

            If Not CANWrapper.Instance().UpgradeFirmware(AnalyserName, PathTxt.Text) Then
                IxbedorMessageFrm.Show(Me, "Failed to Upgrade firmware", "The firmware upgrade failed. Please retry", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
            Else
                ' Now run the download again but in recovery mode
                If CANWrapper.Instance().RecoverFirmware(CANWrapper.Instance().DeviceName, PathTxt.Text) Then
                    EnableButtons()
                End If
            End If

        Else
            ' Flash the GCU
            If CANWrapper.Instance().DeviceName.ToLower().Contains("bridge") Or CANWrapper.Instance().DeviceName.ToLower().Contains("gcu") Then

                ' Recovery mode asks for a power cycle and uses RecoverFirmware. Otherwise the
                ' normal upgrade is used. A Cancel returns without closing the dialog.
                If RecoverChk.Checked Then
                    If IxbedorMessageFrm.Show(Me, "Recovery Flash", "Please ensure the GCU is powered off and you are connected directly to this device. Click OK to continue then power on the GCU", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKCANCEL, 0) = DialogResult.Cancel Then
                        EnableButtons()
                        Return
                    End If
                    ' Upload the firmware
                    If Not CANWrapper.Instance().RecoverFirmware(CANWrapper.Instance().DeviceName, PathTxt.Text) Then
                        IxbedorMessageFrm.Show(Me, "Failed to recover firmware", "The firmware recovery failed. Please retry", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                    End If
                Else
                    If IxbedorMessageFrm.Show(Me, "Confirm Connection", "Please ensure you are connected directly to this device and click OK to continue", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKCANCEL, 0) = DialogResult.Cancel Then
                        EnableButtons()
                        Return
                    End If
                    If Not CANWrapper.Instance().UpgradeFirmware(CANWrapper.Instance().DeviceName, PathTxt.Text) Then
                        IxbedorMessageFrm.Show(Me, "Failed to Upgrade firmware", "The firmware upgrade failed. Please retry", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                    End If
                End If
            Else
                IxbedorMessageFrm.Show(Me, "Error", "You cannot flash this device using this type of connection", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
            End If
        End If

        ' Reached after any attempt, successful or not. Only the early returns for a missing file
        ' or a cancelled prompt keep the dialog open.
        Close()
    End Sub

    ''' <summary>
    ''' Start CAN flashing the device
    ''' </summary>
    Private Sub CANFlash()

        ' Clears any failure left from an earlier run, since the worker checks m_Failed before
        ' each line.
        m_Failed = False
        If RecoverChk.Checked Then
            m_OrigBoot = True
        Else
            m_OrigBoot = False
        End If

        ' Check we have a selected file
        If PathTxt.Text <> "" Then
            ' Check the file exists
            Dim ChkFile As New FileInfo(PathTxt.Text)
            If Not ChkFile.Exists Then
                IxbedorMessageFrm.Show(Me, "Error", "Invalid file selected", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
                EnableButtons()
                Return
            End If
        Else
            IxbedorMessageFrm.Show(Me, "Error", "No file selected", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
            EnableButtons()
            Return
        End If
        ' Drops partial reply text from an earlier run, so DataRx starts matching from a clean
        ' line.
        ReturnedLine = ""
        ' Create new thread
        Dim FlashThread As New Thread(New ThreadStart(AddressOf Me.FlashThread))
        ' A Thread is foreground by default, so the process stays alive until flashing ends or the
        ' worker returns.
        FlashThread.Start()
    End Sub

    ''' <summary>
    ''' CAN flashing thread
    ''' </summary>
    Private Sub FlashThread()
        Dim Res As DialogResult
        Dim BinReader As StreamReader
        Dim BinStream As MemoryStream
        Dim ReadLine As String
        Dim LineQueue As Queue(Of String)
        Dim TotalLines As Integer = 0

        Try
            ' Runs on the worker thread, so every dialog and button change below goes through
            ' Invoke.
            Dim ws As String = "Please ensure the " & ControllerName & " is powered on and that no CAN errors are present on the CAN bus."

            If IsFlashCfg Then
                ws &= vbCrLf & vbCrLf & "WARNING" & vbCrLf & "Please note that this will default the calibration! Click yes to continue"
            End If
            ' Resets the retry count for the whole run. Only "ok" replies reset it later.
            NOKCnt = 0
            ' Invoke returns Object, so the dialog result is cast back before it is compared.
            Res = CType(Invoke(Function() IxbedorMessageFrm.Show(Me, "Confirmation", ws, IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0)), DialogResult)
            If Res = DialogResult.No Then
                Invoke(Sub() EnableButtons())
                Return
            End If

            UpdateProgress(0, 100)
            ' Recovery uses fixed IDs, with 2046 for sending and 2047 for receiving, and skips the
            ' reset loop.
            If m_OrigBoot Then
                ' Setup hard coded CAN IDs
                m_CANTxID = 2046
                m_CANRxID = 2047
            Else
                ' Send reset command to send Ren (repeat until we get a response)
                If IsAPS Then
                    ' Flash the APS Cal
                    m_APSOrigID = m_CANRxID
                    ' APS sends on ID 16. SendResetCmd then switches the receive ID to 17 and
                    ' addresses the reset to the saved original ID.
                    m_CANTxID = 16
                End If

                m_Proceed = False
                ' A reset is resent every ~50 ms until DataRx sets m_Proceed. The stopwatch is
                ' started only while stopped, so all retries share one 5 s window.
                While Not m_Proceed

                    ' Send reset command
                    If SendResetCmd() Then
                        ' Wait for response
                    Else
                        BootLoaderHelper.BootloaderLive = False
                        Invoke(Sub() EnableButtons())
                        Return
                    End If
                    If WaitResp() Then

                    Else
                        Invoke(Function() IxbedorMessageFrm.Show(Me, "Failed to Upgrade firmware", "The firmware upgrade failed. Please retry", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0))
                        Invoke(Sub() EnableButtons())
                        Return
                    End If
                    Thread.Sleep(50)
                End While
            End If

            ' SendHiCmd restarts the stopwatch and clears m_Proceed. A "hi" or "ok" reply, or text
            ' containing "IXBEDOR", must then arrive within 5 s.
            If SendHiCmd() Then
                While Not m_Proceed
                    If WaitResp() Then
                        Thread.Sleep(1)
                    Else
                        Invoke(Function() IxbedorMessageFrm.Show(Me, "Error", "Bootloader not found", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0))
                        Invoke(Sub() EnableButtons())
                        Return
                    End If
                End While

                ' Now setup a queue which contains every line of data
                BinReader = New StreamReader(PathTxt.Text)
                ' The whole file is read into the queue before sending, so the line count used for
                ' progress is known in advance.
                BinStream = New MemoryStream()
                LineQueue = New Queue(Of String)()

                While Not BinReader.EndOfStream

                    ReadLine = BinReader.ReadLine()
                    If ReadLine <> "" Then LineQueue.Enqueue(ReadLine)
                End While
                BinReader.Close()
                BinReader.Dispose()
                TotalLines = LineQueue.Count
                ' Resets the bar to zero out of 100 before the first line.
                UpdateProgress(0, 100)

                ReadLine = Nothing
                If LineQueue.Count > 0 Then
                    ReadLine = LineQueue.Dequeue()
                End If
                ' Empty lines are not queued, and IsNot is used so that only the end of the
                ' queue ends the send loop.
                While ReadLine IsNot Nothing
                    ' m_Failed is checked here, before a new line is started, and while waiting for a reply.
                    If m_Failed Then
                        Invoke(Function() IxbedorMessageFrm.Show(Me, "Error", "Bootloading failed", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0))
                        Invoke(Sub() EnableButtons())
                        Return
                    End If

                    ' This loop exists only so that a "nok" can Continue Do and send the same line
                    ' again. Exit Do leaves it once m_Proceed is set.
                    Do
                        ' Send line
                        If SendFileLine(ReadLine) Then

                        Else
                            BootLoaderHelper.BootloaderLive = False
                            Invoke(Sub() EnableButtons())
                            Return
                        End If
                        ' Progress counts lines dequeued so far. With 200 lines, the first send
                        ' shows 1/200 and the last shows 200/200.
                        UpdateProgress(TotalLines - LineQueue.Count, TotalLines)
                        ' After a cancel the form is closing, so the worker returns without
                        ' dialogs or button changes.
                        If m_Cancelled Then
                            Return
                        End If

                        ' Wait for ok
                        While Not m_Proceed
                            If m_Failed Then
                                Invoke(Function() IxbedorMessageFrm.Show(Me, "Error", "Bootloading failed", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0))
                                Invoke(Sub() EnableButtons())
                                Return
                            End If
                            If WaitResp() Then

                            Else
                                Invoke(Function() IxbedorMessageFrm.Show(Me, "Error", "Bootloader not found", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0))
                                Invoke(Sub() EnableButtons())
                                Return
                            End If
                            Thread.Sleep(1)
                            ' Set by DataRx after a "nok". SendFileLine clears m_Proceed and
                            ' restarts the 5 s timer for the repeat.
                            If m_ReSend Then
                                m_ReSend = False
                                Continue Do
                            End If
                        End While
                        Exit Do
                    Loop
                    Thread.Sleep(1)

                    ' Get next line
                    If LineQueue.Count > 0 Then
                        ReadLine = LineQueue.Dequeue()
                    Else
                        ReadLine = Nothing
                    End If
                End While

                BootLoaderHelper.BootloaderLive = False
                ' Only the end of the queue closes the dialog. An empty file skips the loop and
                ' closes at once.
                Invoke(Sub() Close())
            End If

        Catch ee As Exception
            ' Logs the exception. Buttons are re-enabled only when the form can still be invoked,
            ' since Invoke on a closed or disposed form would throw.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ee)
            BootLoaderHelper.BootloaderLive = False
            If Not m_Cancelled AndAlso Not Me.IsDisposed Then
                Invoke(Sub() EnableButtons())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Send reset command
    ''' </summary>
    Private Function SendResetCmd() As Boolean
        Dim CANMsg As Byte()
        Dim BaudRateID As UShort

        Try

            If IsFlashCfg Then
                ' Flash-config resets use a layout starting with &HB0, with the baud index in
                ' bytes 2-3 and the send ID in bytes 4-5.
                CANMsg = New Byte() {&HB0, 0, 0, 0, 0, 0, 0, 0}
                SendLineMask = System.Text.Encoding.UTF8.GetString(CANMsg, 0, 8)
            Else
                ' Otherwise the baud index goes in bytes 0-1 and the send ID in bytes 2-3. Bytes
                ' 4-7 keep the fixed values shown.
                CANMsg = New Byte() {0, 0, 0, 0, &HFE, &H5A, 0, &H80}
            End If

            If IsFlashCfg Then
                ' Setup CAN ID
                Buffer.BlockCopy(BitConverter.GetBytes(m_CANTxID), 0, CANMsg, 4, 2)
            Else
                ' Setup CAN ID
                Buffer.BlockCopy(BitConverter.GetBytes(m_CANTxID), 0, CANMsg, 2, 2)
            End If

            ' Maps the bus rate to a one-byte index: 1M→0, 500k→1, 250k→3, 125k→7. Any other rate
            ' also gets 0.
            Select Case CANWrapper.Instance().BaudRate
                ' 1Mbit
                Case 1000000
                    BaudRateID = 0
                ' 500k
                Case 500000
                    BaudRateID = 1
                ' 250k
                Case 250000
                    BaudRateID = 3
                ' 125k
                Case 125000
                    BaudRateID = 7
                Case Else
                    BaudRateID = 0
            End Select

            If IsFlashCfg Then
                Buffer.BlockCopy(BitConverter.GetBytes(BaudRateID), 0, CANMsg, 2, 2)
            Else
                Buffer.BlockCopy(BitConverter.GetBytes(BaudRateID), 0, CANMsg, 0, 2)
            End If

            If Not m_OrigBoot Then
                ' The receive ID is captured before the APS branch may overwrite it. Without a
                ' recovery boot, the reset is addressed to this receive ID.
                Dim ws As UInteger = m_CANRxID
                ' Send reset message
                If IsAPS Then
                    ' Use original command ID
                    m_CANRxID = 17
                    ' The APS reset goes to the ID saved before flashing, and replies are then
                    ' accepted on ID 17.
                    CANWrapper.Instance().SendCANMsg(CInt(m_APSOrigID), CANMsg, 8, 0, False, False)
                Else
                    CANWrapper.Instance().SendCANMsg(CInt(ws), CANMsg, 8, 0, False, False)
                End If
            Else
                CANWrapper.Instance().SendCANMsg(CInt(m_CANTxID), CANMsg, 8, 0, False, False)
            End If

            ' Start waiting for response loop
            If Not m_WaitRespSW.IsRunning Then
                ' Starts the timeout window only on the first reset. Later resets from the retry
                ' loop leave the timer and m_Proceed untouched.
                m_WaitRespSW.Reset()
                m_WaitRespSW.Start()
                m_Proceed = False
            End If

            Return True

        Catch ee As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ee)
            Return False
        End Try
    End Function

    Private Delegate Sub NewCANDataDeleg(CANMsg As CalnoLin.iFaceCANMsg, CANTime As UInteger)

    ''' <summary>
    ''' Send hi command
    ''' </summary>
    Private Function SendHiCmd() As Boolean
        ' Eight bytes are allocated, but only the four bytes "hi\r\n" are sent.
        Dim CANMsg As Byte() = New Byte(7) {}

        CANMsg(0) = CByte(AscW("h"c))
        CANMsg(1) = CByte(AscW("i"c))
        CANMsg(2) = CByte(AscW(ControlChars.Cr))
        CANMsg(3) = CByte(AscW(ControlChars.Lf))
        CANWrapper.Instance().SendCANMsg(CInt(m_CANTxID), CANMsg, 4, 0, False, False)
        m_WaitRespSW.Reset()
        m_WaitRespSW.Start()
        ' Cleared after the send, so a reply that arrives first would be discarded.
        m_Proceed = False
        Return True
    End Function

    ''' <summary>
    ''' Send line of data from bl file
    ''' </summary>
    Private Function SendFileLine(DataLine As String) As Boolean
        Dim CANMsg As Byte() = New Byte(7) {}
        Dim ThisCANLen As Integer = 0

        Try
            ' The line feed marks the end of the line for the bootloader, just as DataRx waits for
            ' one in replies.
            DataLine &= vbLf
            Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(DataLine)
            Dim LineLen As Integer = DataLine.Length
            Dim LineIdx As Integer = 0
            m_Proceed = False
            ' The line is sent in chunks of up to 8 bytes. A 20-character line plus LF (21) goes
            ' as frames of 8, 8 and 5 bytes, reusing one buffer.
            While LineLen <> 0
                If LineLen >= 8 Then
                    ThisCANLen = 8
                    Buffer.BlockCopy(byteArray, LineIdx, CANMsg, 0, 8)
                    LineLen -= 8
                    LineIdx += 8
                Else
                    ThisCANLen = LineLen
                    Buffer.BlockCopy(byteArray, LineIdx, CANMsg, 0, LineLen)
                    LineLen = 0
                End If

                CANWrapper.Instance().SendCANMsg(CInt(m_CANTxID), CANMsg, ThisCANLen, 0, False, False)
            End While
            ' The 5 s reply timeout starts after the last frame of the line, not the first.
            m_WaitRespSW.Reset()
            m_WaitRespSW.Start()

            Return True

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Invoke(Function() IxbedorMessageFrm.Show(Me, "Error", "Unable to send data", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Wait for response loop
    ''' </summary>
    Private Function WaitResp() As Boolean
        ' Doesn't block. Callers poll it in loops, and it returns False once 5000 ms have passed
        ' since the last send.
        If m_WaitRespSW.ElapsedMilliseconds >= 5000 Then
            m_WaitRespSW.Stop()
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub NewCANData(CANMsg As CalnoLin.iFaceCANMsg, CANTime As UInteger)
        ' Frames can still arrive after the form is disposed, before the handler is removed. They
        ' are dropped here.
        If Me.IsDisposed Then
            Return
        End If
        ' Only frames on the current receive ID are collected. This ID changes with the APS and
        ' recovery modes.
        If CANMsg.ID = m_CANRxID Then
            DataRx(CANMsg.Data, CANMsg.DataLength)
        End If
    End Sub

    Private Delegate Sub UpdateProgessDeleg(Value As Long, Max As Long)

    Private Sub UpdateProgress(Value As Long, Max As Long)
        ' Called from the worker thread, so it re-enters itself on the UI thread through the
        ' delegate.
        If Me.InvokeRequired Then
            Dim d As New UpdateProgessDeleg(AddressOf UpdateProgress)
            Me.Invoke(d, New Object() {Value, Max})
        Else
            ' Sets the maximum only when it changes, and does so before the value, so the value
            ' stays within range.
            If neroBar1.MaxValue <> Max Then
                neroBar1.MaxValue = CInt(Max)
            End If
            neroBar1.Value = CInt(Value)
        End If
    End Sub

    Private Sub DataRx(Data As Byte(), Len As Integer)
        Dim ByteArray As Byte()

        ' Copies just the valid data bytes, since the frame buffer may be longer than DataLength.
        ByteArray = New Byte(Len - 1) {}
        Buffer.BlockCopy(Data, 0, ByteArray, 0, Len)
        ReturnedLine &= System.Text.Encoding.ASCII.GetString(ByteArray)
        ' A reply is judged only once a line feed arrives. Text that matches no prefix is
        ' discarded.
        If ReturnedLine.EndsWith(vbLf) Then
            If ReturnedLine.StartsWith("hi") Then
                m_Proceed = True
            ElseIf ReturnedLine.StartsWith("nok") Then
                ' NOKCnt counts up from 0 to 11, so the twelfth "nok" in a row is the one that
                ' fails the flash.
                If NOKCnt > 10 Then
                    m_Failed = True
                Else
                    NOKCnt += 1
                    m_ReSend = True
                End If
            ElseIf ReturnedLine.StartsWith("ok") Then
                m_Proceed = True
                NOKCnt = 0
            End If
            ReturnedLine = ""
        Else
            ' The "IXBEDOR" text counts as a response even without a line feed, which is what ends
            ' the reset loop.
            If ReturnedLine.Contains("IXBEDOR") Then
                m_Proceed = True
                ReturnedLine = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancel command handler
    ''' </summary>
    Public Sub CancelCmdClick(sender As Object, e As EventArgs)
        ' Unsubscribed first so no further replies reach DataRx. m_Cancelled then tells the worker
        ' to stop silently.
        RemoveHandler CANWrapper.Instance().CANMessageRcvd, AddressOf Me.NewCANData
        m_Cancelled = True
        Close()
    End Sub

    ''' <summary>
    ''' Timer1 tick
    ''' </summary>
    Public Sub Timer1Tick(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' USB connection check changed
    ''' </summary>
    Public Sub USBConnChkCheckedChanged(sender As Object, e As EventArgs)
        ' Keeps the field in step with the checkbox without running the USBDirect property's
        ' setter logic.
        m_USBDirect = USBConnChk.Checked
    End Sub

    ''' <summary>
    ''' Form closing
    ''' </summary>
    Public Sub CANBootLoaderFormClosing(sender As Object, e As FormClosingEventArgs)
        ' Unsubscribes from the singleton's event so the closed form is not kept alive by it.
        RemoveHandler CANWrapper.Instance().CANMessageRcvd, AddressOf Me.NewCANData
        BootLoaderHelper.BootloaderLive = False
    End Sub

#End Region

#End Region

End Class
