' Shows the CAN messages held in the shared CANMsgList in a virtual list view that a timer
' refreshes, and can record every received message to a numbered text log under a Logs folder
' beside the executable. Recording begins when TsRecCANClick opens the file and subscribes
' NewCANData, and ends when TsStopCANClick unsubscribes, writes the footer and closes the file.
' NewCANData raises a size flag that the timer tick acts on to stop logging. After stopping, or
' from a chosen log, CSVCreator can convert the file to CSV, and the result opens in a docked
' DataView. A snapshot writes the current message table to a text file of the user's choosing.
Imports System.ComponentModel
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages
Imports ZalviRio
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text

Public Class CANRxWindow
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

#Region "Private Member"
    ''' <summary>
    ''' Stays Nothing until the first recording starts; WriteLine skips the write while it is
    ''' Nothing, so footers written without an open file do nothing.
    ''' </summary>
    Private m_LogFile As FileStream

    ''' <summary>
    ''' Copy of CANMsgList taken on each timer tick; the list view reads rows from this copy, so row
    ''' indexes match the VirtualListSize set from the same array.
    ''' </summary>
    Private m_ColProcessorMessages() As CANMessageStatus

    ''' <summary>
    ''' Character cap for logged message lines: &amp;H1F400000 is 524,288,000 characters.
    ''' </summary>
    Const MAX_FILE_SIZE As Int64 = &H1F400000

    ''' <summary>
    ''' Set true by HandleCANDisconnection and false again by HandleCANConnection.
    ''' </summary>
    Private m_Disconnected As Boolean = False

    ''' <summary>
    ''' Running count of message-line characters since recording started; header and footer text are
    ''' not counted.
    ''' </summary>
    Private m_Written As Int64
    ''' <summary>
    ''' Path of the most recent log; it stays set after stopping so the CSV conversion can open it.
    ''' </summary>
    Private m_CurrentFile As String

    ''' <summary>
    ''' Raised by NewCANData when the cap is reached; the next timer tick sees it and stops logging.
    ''' </summary>
    Private m_MaxExceeded As Boolean

    ''' <summary>
    ''' Device name captured when the adapter disconnects.
    ''' </summary>
    Private m_ReconnectName As String = ""

    ''' <summary>
    ''' Output path returned by the CSV form, opened by LoadDataView.
    ''' </summary>
    Private m_SaveFileName As String

#End Region

#Region "Constructor"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' In virtual mode the list holds no items; each visible row is built on demand by
        ' CANlv_RetrieveVirtualItem.
        CANlv.VirtualMode = True
        CANlv.VirtualListSize = 0
        ' DoubleBuffered is not public on ListView, so it is set through reflection to reduce
        ' flicker from the refresh on every tick.
        CANlv.GetType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(CANlv, True, Nothing)

        ' These handlers are attached to the shared wrapper instance and are removed again in
        ' CANRxWindow_Closing.
        AddHandler CalnoLin.CANWrapper.Instance.CANDisconnected, AddressOf HandleCANDisconnection
        AddHandler CalnoLin.CANWrapper.Instance.CANConnected, AddressOf HandleCANConnection
    End Sub
#End Region

#Region "Control Events"
    ''' <summary>
    ''' Copies the list under its SyncRoot lock so it cannot change during ToArray, resizes the
    ''' virtual list only when the count differs, then repaints the visible rows.
    ''' </summary>
    Sub UpdateTmrTick(ByVal sender As Object, ByVal e As EventArgs) Handles UpdateTmr.Tick
        SyncLock CANMsgList.SyncRoot
            m_ColProcessorMessages = CType(CANMsgList.ToArray(GetType(CANMessageStatus)), CANMessageStatus())
        End SyncLock

        If m_ColProcessorMessages IsNot Nothing Then
            If CANlv.VirtualListSize <> m_ColProcessorMessages.Count Then
                CANlv.VirtualListSize = m_ColProcessorMessages.Count
            End If
        End If
        CANlv.Refresh()

        If m_MaxExceeded Then
            ' Stopping happens here instead of inside NewCANData, so the message box and button
            ' changes run from the timer tick.
            TsStopCANClick(Me, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Builds one row from the snapshot array in header order: ID, length, direction, type, data,
    ''' period, max period and count.
    ''' </summary>
    Private Sub CANlv_RetrieveVirtualItem(ByVal sender As Object, ByVal e As RetrieveVirtualItemEventArgs) Handles CANlv.RetrieveVirtualItem
        'Create listViewItem
        Dim CANItemIndex As Integer = e.ItemIndex
        Dim LiItems As New ListViewItem

        LiItems.Text = m_ColProcessorMessages(CANItemIndex).IdString
        LiItems.SubItems.Add((m_ColProcessorMessages(CANItemIndex).CANMsg.DataLength).ToString)
        LiItems.SubItems.Add(m_ColProcessorMessages(CANItemIndex).Direction)
        LiItems.SubItems.Add(MessageTypeToString(m_ColProcessorMessages(CANItemIndex).CANMsg.MsgType))
        LiItems.SubItems.Add(m_ColProcessorMessages(CANItemIndex).DataString)
        LiItems.SubItems.Add(m_ColProcessorMessages(CANItemIndex).TimeString & "mS")
        LiItems.SubItems.Add(m_ColProcessorMessages(CANItemIndex).MaxTimeString & "mS")
        LiItems.SubItems.Add(m_ColProcessorMessages(CANItemIndex).Count.ToString)

        ' Inactive messages show as white text on red; active ones as black on white.
        If m_ColProcessorMessages(CANItemIndex).IsActive = False Then
            LiItems.BackColor = Color.Red
            LiItems.ForeColor = Color.White
        Else
            LiItems.BackColor = Color.White
            LiItems.ForeColor = Color.Black
        End If

        e.Item = LiItems
    End Sub

    ''' <summary>
    ''' Any type other than standard or extended, RTR included, is shown as "Special".
    ''' </summary>
    Private Function MessageTypeToString(ByVal Type As iFaceCANMsgType) As String
        Select Case Type
            Case iFaceCANMsgType.IFACE_CAN_MSG_STD
                Return "Standard"
            Case iFaceCANMsgType.IFACE_CAN_MSG_EXT
                Return "Extended"
            Case Else
                Return "Special"
        End Select
    End Function

    Public Sub ToolStripButton1Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolStripButton1.Click
        ' Empties the shared list; the next tick copies an empty array and shrinks the view to
        ' zero rows.
        CANMsgList.Clear()
    End Sub

    Public Sub TsCANResetClick(ByVal sender As Object, ByVal e As EventArgs) Handles tsCANReset.Click
        CANWrapper.Instance.ResetCAN()
    End Sub
    ''' <summary>
    ''' Creates the Logs folder if needed, refuses to start on low disk space, picks the next free
    ''' log number, opens the file, writes the header and only then subscribes to messages. Any
    ''' exception is logged and the handler is removed.
    ''' </summary>
    Public Sub TsRecCANClick(ByVal sender As Object, ByVal e As EventArgs) Handles TsRecCAN.Click

        Try
            'CAN Logging
            Dim logDir As DirectoryInfo = New IO.DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath) & "\Logs")
            Dim count As Integer = 0

            If Not logDir.Exists Then logDir.Create()

            Dim Drv As DriveInfo = New DriveInfo(IO.Path.GetPathRoot(logDir.FullName))
            ' The threshold is 2,147,483,648 bytes (2 GiB); at or below it an error is shown and
            ' recording does not start.
            If Drv.AvailableFreeSpace <= 2147483648L Then
                IxbedorMessageFrm.Show(Me, "CAN Logging", "Not Enough Disk Space To Log CAN Messages", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                Exit Sub
            End If

            'Work out next file name
            For Each fileInfo As System.IO.FileInfo In logDir.GetFiles
                ' Any name containing "Log_" is parsed; a middle part that is not a number makes
                ' Integer.Parse throw, which lands in the Catch and leaves recording unstarted.
                If fileInfo.Name.Contains("Log_") Then
                    ' Skips the 4-character "Log_" prefix and the 4-character extension, so
                    ' "Log_0012.txt" gives Substring(4, 4) = "0012", which is 12.
                    Dim numText As String = fileInfo.Name.Substring(4, fileInfo.Name.Length - 8)
                    Dim numVal As Integer = Integer.Parse(numText)

                    ' Ends as one above the highest number found: with Log_0003 and Log_0007
                    ' present, count becomes 8. With no logs it stays 0, giving Log_0000.txt.
                    If numVal >= count Then
                        count = numVal + 1
                    End If
                End If

            Next

            'Start New Log File
            m_Written = 0
            ' Cleared so a flag left from the previous recording cannot stop the new one on the
            ' next tick.
            m_MaxExceeded = False

            ' D4 pads the number to four digits, so 8 becomes "0008".
            m_CurrentFile = logDir.FullName & "\Log_" & count.ToString("D4") & ".txt"
            m_LogFile = New IO.FileStream(logDir.FullName & "\Log_" & count.ToString("D4") & ".txt", FileMode.Create)
            WriteHeader()

            ' The buttons track recording state; CANRxWindow_Closing uses TsStopCAN.Enabled to
            ' tell whether a file is still open.
            TsRecCAN.Enabled = False
            TsStopCAN.Enabled = True

            'Add Handler
            AddHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

            'Remove handler in case added
            RemoveHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        End Try
    End Sub

    ''' <summary>
    ''' Unsubscribes first so no further lines are written, reads and clears the size flag, writes
    ''' the footer, closes the file and restores the buttons. A CSV conversion is offered only when
    ''' CAN parameters are loaded.
    ''' </summary>
    Public Sub TsStopCANClick(ByVal sender As Object, ByVal e As EventArgs) Handles TsStopCAN.Click
        Try
            'Remove handler
            RemoveHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData

            ' The flag is cleared before anything else so later ticks do not call this handler
            ' again.
            Dim MaxThere As Boolean = m_MaxExceeded
            m_MaxExceeded = False

            If MaxThere Then
                IxbedorMessageFrm.Show(Me, "CAN Logging", "Logging Stopped. Maximum File Size Reached", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
            End If

            WriteFooter()
            ' m_LogFile is Nothing when no recording has ever started, e.g. if an earlier start
            ' failed before opening a file.
            If (m_LogFile IsNot Nothing) Then
                m_LogFile.Close()
                m_LogFile.Dispose()
            End If

            TsRecCAN.Enabled = True
            TsStopCAN.Enabled = False

            ' Without parameters there is nothing to convert to, so the method returns after
            ' closing the log.
            If CANProcessorMessages.Instance.m_CANParameters.Count = 0 Then
                Return
            End If

            'Convert to CSV
            If IxbedorMessageFrm.Show(Me, "Convert Log File", "Convert To csv File", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then
                Dim csvForm As CSVCreator = New CSVCreator
                csvForm.LoadCANParams(CANProcessorMessages.Instance.m_CANParameters)
                csvForm.CurrentFile = m_CurrentFile
                csvForm.ShowDialog(Me)
                ' The colon joins two statements under the If, so LoadDataView runs only when the
                ' form returned a save name.
                If csvForm.SaveFileName <> "" Then m_SaveFileName = csvForm.SaveFileName : LoadDataView()
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)

            'Remove handler in case added
            RemoveHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        End Try
    End Sub

    ''' <summary>
    ''' Converts an existing log chosen by the user, starting in the last folder used or the Logs
    ''' folder beside the assembly, and remembers the chosen folder.
    ''' </summary>
    Private Sub tsConvertLogToCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsConvertLogToCSV.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "Ixbedor Log Files (*.txt)|*.txt|All Files (*.*)|*.*"
        ofd.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CSV_DIR", Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location) & "\Logs")
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveSetting("ZalvaTia", "Directories", "CSV_DIR", Path.GetDirectoryName(ofd.FileName))

            Dim csvForm As CSVCreator = New CSVCreator

            ' The folder is saved before this check, so it is remembered even when conversion is
            ' refused.
            If CANProcessorMessages.Instance.m_CANParameters.Count = 0 Then
                IxbedorMessageFrm.Show(Me, "Convert Log File", "No Parameters In iFace To Create csv File", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
                Return
            End If

            csvForm.LoadCANParams(CANProcessorMessages.Instance.m_CANParameters)
            csvForm.CurrentFile = ofd.FileName
            csvForm.ShowDialog(Me)
            If csvForm.SaveFileName <> "" Then m_SaveFileName = csvForm.SaveFileName : LoadDataView()
        End If
    End Sub
#End Region

#Region "Logging"
    ''' <summary>
    ''' Column widths here match the field widths NewCANData pads to, so logged lines line up under
    ''' the header.
    ''' </summary>
    Private Sub WriteHeader()
        Dim headerString As String = "Created: " & Now.ToString("HH:mm:ss dd/MMM/yyyy") & vbNewLine & _
            "Adapter: " & CANWrapper.Instance.DeviceName & vbNewLine & _
            "---------|-----|------|-----|-------------------------|------------|" & vbNewLine & _
            " ID      | Dir | Type | DLC | Data                    | Time ms    |" & vbNewLine & _
            "---------|-----|------|-----|-------------------------|------------|" & vbNewLine

        WriteLine(headerString)
    End Sub
    Private Sub WriteFooter()
        Dim footerString As String = "---------|-----|------|-----|-------------------------|------------|" & vbNewLine & _
            "Ended: " & Now.ToString("HH:mm:ss dd/MMM/yyyy")

        WriteLine(footerString)
    End Sub

    ''' <summary>
    ''' Formats one message as a fixed-width line, counts its characters against the cap and appends
    ''' it to the log.
    ''' </summary>
    Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
        ' Hex bytes joined by dashes; eight bytes give 23 characters, the width of the Data
        ' column.
        Dim dataString As String = BitConverter.ToString(CANMsg.Data, 0, CANMsg.DataLength)
        ' Left-pads to 23 characters: two bytes "01-A2" is 5 long, so 18 spaces are added. Data
        ' already 23 long gets none.
        For x As Integer = dataString.Length + 1 To 23
            dataString = " " & dataString
        Next

        'Try line
        Dim lineString As String = CANMsg.ID.ToString("X8") & _
            " | " & GetMsgDir(CANMsg.Recieve) & _
            "  | " & GetMsgType(CANMsg.MsgType) & _
            "  | " & CANMsg.DataLength.ToString("D1") & _
            "   | " & dataString & _
            " | " & CANTime.ToString("D10") & " |" & vbNewLine

        ' The cap check comes before the write, so the line that crosses the cap is still written,
        ' and lines keep coming until the timer tick stops logging.
        m_Written += lineString.Length
        If m_Written >= MAX_FILE_SIZE Then
            m_MaxExceeded = True
        End If
        WriteLine(lineString)
    End Sub

    ''' <summary>
    ''' Unlike MessageTypeToString, RTR gets its own label; any other type gives "N/A".
    ''' </summary>
    Private Function GetMsgType(ByVal ifaceMsgType As iFaceCANMsgType) As String
        Select Case ifaceMsgType
            Case iFaceCANMsgType.IFACE_CAN_MSG_STD
                Return "STD"
            Case iFaceCANMsgType.IFACE_CAN_MSG_EXT
                Return "EXT"
            Case iFaceCANMsgType.IFACE_CAN_MSG_RTR
                Return "RTR"
        End Select
        Return "N/A"
    End Function

    ''' <summary>
    ''' True means the message was received.
    ''' </summary>
    Private Function GetMsgDir(ByVal Dir As Boolean) As String
        If Dir Then
            Return "Rx"
        Else
            Return "Tx"
        End If
    End Function

    ''' <summary>
    ''' Encodes as ASCII, one byte per character, so the string length equals the byte count passed
    ''' to Write. Returns False after logging any exception, and writes nothing while no file is
    ''' open.
    ''' </summary>
    Private Function WriteLine(ByVal LineString As String) As Boolean
        Try
            Dim AsciiWriter As New ASCIIEncoding
            If m_LogFile IsNot Nothing Then
                m_LogFile.Write(AsciiWriter.GetBytes(LineString), 0, LineString.Length)
            End If
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function
#End Region

#Region "Snapshot"
    ''' <summary>
    ''' Copies the message list under its lock, builds the whole report in memory, then asks for a
    ''' file name. Cancelling writes nothing; on save the file is opened with its associated
    ''' program.
    ''' </summary>
    Private Sub tsSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSnapshot.Click
        Dim sfd As New SaveFileDialog

        sfd.Filter = "Ixbedor CAN Receive Log Files (*.txt)|*.txt|All Files (*.*)|*.*"
        ' "C:\" is the starting folder until a save records another.
        sfd.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CANRX_DIR", "C:\")
        sfd.OverwritePrompt = True

        Try


            Dim AllMessages() As CANProcessorMessages.CANMessageStatus
            SyncLock CANProcessorMessages.CANMsgList.SyncRoot
                AllMessages = CType(CANProcessorMessages.CANMsgList.ToArray(GetType(CANProcessorMessages.CANMessageStatus)), CANProcessorMessages.CANMessageStatus())
            End SyncLock

            Dim ms As New MemoryStream
            Dim AsciiWriter As New ASCIIEncoding

            Dim AssemblyVersionParts() = Me.GetType().Assembly.GetName().Version.ToString().Split(CChar("."))
            Dim version As String = String.Format("{0}.{1}.{2}", AssemblyVersionParts(0), AssemblyVersionParts(1), AssemblyVersionParts(2))

            Dim Content As String = ""
            Content += String.Format("Created: {0}{1}", Now.ToString("HH:mm:ss dd/MMM/yyyy"), vbNewLine)
            Content += String.Format("Username: {0}{1}", Environment.UserName, vbNewLine)
            Content += String.Format("Machine: {0}{1}", Dns.GetHostName(), vbNewLine)
            Content += String.Format("iFace Version: {0}{1}", version, vbNewLine)
            Content += String.Format("Adaptor: {0} Firmware: {1}{2}{3}", CANWrapper.Instance.DeviceName, CANWrapper.Instance.Firmware, vbNewLine, vbNewLine)

            Content += String.Format("|----------|-----|-----|----------|-------------------------|--------------|--------------|------------|--------|{0}", vbNewLine)
            Content += String.Format("| ID       | Len | Dir | Type     | Data                    | Period       | Max Period   | Count      | Active |{0}", vbNewLine)
            ' The last header line has no trailing newline; each row and block below begins with
            ' one instead.
            Content += "|----------|-----|-----|----------|-------------------------|--------------|--------------|------------|--------|"

            ms.Write(AsciiWriter.GetBytes(Content), 0, Content.Length)

            If AllMessages IsNot Nothing AndAlso AllMessages.Count > 0 Then
                For Each msg In AllMessages
                    Dim LineContent As String = ""
                    ' Each field is right-padded to the width of its header column.
                    LineContent += String.Format("{0}| {1} |", vbNewLine, msg.IdString.PadRight(8, " "c))
                    LineContent += String.Format(" {0} |", msg.CANMsg.DataLength.ToString.PadRight(3, " "c))
                    LineContent += String.Format(" {0} |", msg.Direction.PadRight(3, " "c))
                    LineContent += String.Format(" {0} |", MessageTypeToString(msg.CANMsg.MsgType).PadRight(8, " "c))
                    LineContent += String.Format(" {0} |", msg.DataString.PadRight(23, " "c))
                    LineContent += String.Format(" {0} |", (msg.TimeString & "mS").PadRight(12, " "c))
                    LineContent += String.Format(" {0} |", (msg.MaxTimeString & "mS").PadRight(12, " "c))
                    LineContent += String.Format(" {0} |", msg.Count.ToString.PadRight(10, " "c))
                    LineContent += String.Format(" {0} |", msg.IsActive.ToString.PadRight(6, " "c))

                    ms.Write(AsciiWriter.GetBytes(LineContent), 0, LineContent.Length)
                Next
            Else
                ' With no messages, a bordered "No Messages Received" block takes the place of the
                ' rows.
                Content = ""
                Content += String.Format("{0}|                                                                                                               |{1}", vbNewLine, vbNewLine)
                Content += String.Format("|                                             No Messages Received                                              |{0}", vbNewLine)
                Content += "|                                                                                                               |"

                ms.Write(AsciiWriter.GetBytes(Content), 0, Content.Length)
            End If

            Content = ""
            Content += String.Format("{0}|---------------------------------------------------------------------------------------------------------------|{1}", vbNewLine, vbNewLine)
            ' Adapter statistics on one line, each padded to a fixed width between the closing
            ' rules.
            Content += String.Format("| {0}", ("Up Time: " & CANWrapper.Instance.UpTime).PadRight(26, " "c))
            Content += String.Format(" {0}", ("Bus Load: " & CANWrapper.Instance.BusLoad.ToString("D2") & "%").PadRight(27, " "c))
            Content += String.Format(" {0}", ("Tx Errors: " & CANWrapper.Instance.TxErr).PadRight(27, " "c))
            Content += String.Format(" {0}|", ("Rx Errors: " & CANWrapper.Instance.RxErr).PadRight(27, " "c))
            Content += String.Format("{0}|---------------------------------------------------------------------------------------------------------------|{1}", vbNewLine, vbNewLine)

            ms.Write(AsciiWriter.GetBytes(Content), 0, Content.Length)

            ' Any error while building the report goes to the outer Catch before this dialog
            ' appears.
            If sfd.ShowDialog = DialogResult.OK Then
                SaveSetting("ZalvaTia", "Directories", "CANRX_DIR", Path.GetDirectoryName(sfd.FileName))
                Dim fs As New FileStream(sfd.FileName, FileMode.Create)
                Try
                    ' Writing left the stream at its end, and CopyTo copies from the current
                    ' position, so it must be rewound first.
                    ms.Position = 0
                    ms.CopyTo(fs)
                    fs.Flush()
                Finally
                    fs.Close()
                    fs.Dispose()
                End Try

                ' Kept separate so that failing to open a saved file is not reported as a failed
                ' save.
                Try
                    Process.Start(sfd.FileName)
                Catch ex As Exception
                    DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
                    IxbedorMessageFrm.Show(Me, "Save Snapshot", "Unable to open CAN Receive snapshot", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
                End Try
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            IxbedorMessageFrm.Show(Me, "Save Snapshot", "Unable to save CAN Receive snapshot", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
        End Try
    End Sub
#End Region

    Private Sub HandleCANDisconnection()
        m_Disconnected = True
        m_ReconnectName = CANWrapper.Instance.DeviceName
    End Sub
    Private Sub HandleCANConnection()
        m_Disconnected = False
    End Sub

    ''' <summary>
    ''' May be reached from a thread other than the UI thread, so it re-invokes itself through
    ''' LoadDeleg. It opens the saved file in a new DataView docked as a document in this window's
    ''' dock panel.
    ''' </summary>
    Private Sub LoadDataView()
        If InvokeRequired Then
            Dim LoadD As LoadDeleg = AddressOf LoadDataView
            Invoke(LoadD)
            Exit Sub
        End If

        Dim docList As New DataView
        docList.Show(DockPanel, WeifenLuo.WinFormsUI.Docking.DockState.Document)
        docList.OpenFile(m_SaveFileName, False)
    End Sub
    Private Delegate Sub LoadDeleg()


    ''' <summary>
    ''' Forwards to the main form's connect menu handler, sharing one connect path.
    ''' </summary>
    Public Sub CANConnectCmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CANConnectCmd.Click
        My.Forms.MainForm.ConnectToAnalyserToolStripMenuItemClick(sender, e)
    End Sub

    ''' <summary>
    ''' Detaches all three wrapper handlers, finishes any open recording with its footer, and
    ''' empties the list view.
    ''' </summary>
    Private Sub CANRxWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        RemoveHandler CalnoLin.CANWrapper.Instance.CANDisconnected, AddressOf HandleCANDisconnection
        RemoveHandler CalnoLin.CANWrapper.Instance.CANConnected, AddressOf HandleCANConnection
        RemoveHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData

        ' TsStopCAN is enabled only between a successful start and a stop, so this finishes a
        ' recording left running at close.
        If TsStopCAN.Enabled AndAlso m_LogFile IsNot Nothing Then
            WriteFooter()
            m_LogFile.Close()
            m_LogFile.Dispose()
        End If

        If CANlv IsNot Nothing Then
            CANlv.VirtualListSize = 0
            CANlv.Clear()
            CANlv = Nothing
        End If
    End Sub
End Class
