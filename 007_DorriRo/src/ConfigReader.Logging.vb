' Exports logger data downloaded from an SD card over CAN into CSV files, and handles the logger,
' calibration and connection controls of the form. SaveSingleCmdClick and SaveAllCmdClick
' deep-clone the live logger channel and bit-field settings. They attach download handlers and
' progress events on CANWrapper, start the download and show the shared progress window modally.
' The two MakeCSV routines read the temporary .Dat files in 64-byte records, write a header built
' from the cloned settings, and turn each record into a row with CreateSDLogLine. CreateSDLogLine
' uses the shared m_LogTimeChk and m_Delta fields to drop records whose timestamp does not
' increase. Because those fields persist between calls, they are reset for each file.
Imports WeifenLuo.WinFormsUI.Docking
Imports CalnoLin
Imports Multimedia
Imports ZenroZa
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Reflection

Partial Public Class ConfigReader
    Inherits DockContent


#Region "Private Member Variables"
    ''' <summary>
    ''' Shows the calibration size text that ProgTmrTick updates.
    ''' </summary>
    Private DownLoadInfo As Label
    Private Logger As TabPage

    ''' <summary>
    ''' Progress window shared by the download click handlers and the CSV export routines; each
    ''' export closes it and sets it to Nothing, so the next use creates a fresh one.
    ''' </summary>
    Private m_DownloadProg As MRAMProgress
    ''' <summary>
    ''' Snapshot of FlashCfg.m_LoggerChans taken when a download is requested; the CSV header
    ''' columns are built from it, not from the live list.
    ''' </summary>
    Private m_LoggerConfCopy As List(Of LoggerChannels)
    ''' <summary>
    ''' Snapshot of FlashCfg.m_BitFields taken with m_LoggerConfCopy; it supplies the bit-field
    ''' column names in the header.
    ''' </summary>
    Private m_BitsConfCopy As List(Of BitMasks)
#End Region

#Region "SD Logger"

    ''' <summary>
    ''' Creates a comma seperated file from the SD data in DataView format
    ''' </summary>
    Private Sub MakeCSVFromSDTempFile()
        ' Declared outside the Try so that the Catch block can close whichever of them was opened.
        Dim SDTempFile As FileStream = Nothing
        Dim LogWriter As TextWriter = Nothing
        Dim CsvFileName As String = ""
        Try
            'Create simple ram download in csv file from a current log
            Dim Line(63) As Byte
            ' The header always starts with the time column; channel and bit-field names are
            ' appended after it.
            Dim OutputLine As String = "Time ms,"
            ' FileMode.Open throws if the temporary file is absent; the Catch below then reports
            ' that the log file could not be created.
            SDTempFile = New FileStream(Path.GetDirectoryName(Application.ExecutablePath) & "\TempSDData.Dat", FileMode.Open)
            ' Each 64-byte record holds one sample; the first is read before the loop so the loop
            ' condition can test it.
            Dim BytesRead As Integer = SDTempFile.Read(Line, 0, 64)
            LogWriter = Nothing

            'Detach SD logger handler
            RemoveHandler CANWrapper.Instance().SDLogDataDownloaded, AddressOf HandleSDLogger

            ' A record whose first two bytes read as 0xFFFF (little-endian UInt16) ends the
            ' export, and so does a read shorter than 64 bytes at the end of the file.
            Do While ((BitConverter.ToUInt16(Line, 0) <> &HFFFF) And BytesRead = 64)
                ' The save dialog and header are produced only once, when the first valid record
                ' is reached.
                If (LogWriter Is Nothing) Then
                    Dim SaveDlg As New SaveFileDialog
                    SaveDlg.InitialDirectory = GetSetting("ZalvaTia", "Directories", "SDLogDir", Path.GetDirectoryName(Application.ExecutablePath) & "\RAMLog")
                    SaveDlg.Filter = "Comma Seperated File (*.csv)|*.csv|All Files (*.*)|*.*"
                    ' Raised for the duration of the export and cleared once it finishes.
                    m_SaveDlg = True
                    If (SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        ' Stores the chosen folder under the same setting key read above, so the
                        ' next dialog opens there.
                        SaveSetting("ZalvaTia", "Directories", "SDLogDir", Path.GetDirectoryName(SaveDlg.FileName))
                        LogWriter = New StreamWriter(SaveDlg.FileName)
                        CsvFileName = SaveDlg.FileName
                        ' Reuses a progress window that already exists, otherwise creates one.
                        If m_DownloadProg Is Nothing Then
                            m_DownloadProg = New MRAMProgress
                        End If

                        ' Progress is measured in bytes of the temporary file, matching the stream
                        ' position.
                        m_DownloadProg.SetMaxSize(SDTempFile.Length)
                        m_DownloadProg.SetLabelTxt("Creating log file")
                        m_DownloadProg.SetProgTxt("Exporting")
                        m_DownloadProg.Cancelled = False
                        m_DownloadProg.Show()
                        ' Centres the window on MainForm using integer division; for example, a
                        ' 1000-wide main form and a 300-wide window give x = 500 - 150 = 350.
                        m_DownloadProg.Location = New Point(MainForm.Width \ 2 - m_DownloadProg.Width \ 2, MainForm.Height \ 2 - m_DownloadProg.Height \ 2)
                        ' Builds one column per channel with a name and a non-zero source,
                        ' followed by one column per bit field sharing that source address. This
                        ' mirrors CreateSDLogLine, which emits each channel's value followed by
                        ' its bit fields.
                        For Each LogCh As LoggerChannels In m_LoggerConfCopy
                            If (LogCh.Name <> "") And (LogCh.Source <> 0) Then
                                ' Names containing "Channel " are treated as default names and
                                ' replaced by the source name looked up from the channel's
                                ' address.
                                If (LogCh.Name.Contains("Channel ")) Or (LogCh.Name = "") Then
                                    OutputLine = OutputLine & FlashCfg.GetSourceNameFromAddress(LogCh.Source) & ","
                                Else
                                    OutputLine = OutputLine & LogCh.Name & ","
                                End If
                                'Now for the bit fields!
                                For Each Bit As BitMasks In m_BitsConfCopy
                                    If (LogCh.Source <> 0) And (Bit.SrcAddress = LogCh.Source) Then
                                        OutputLine = OutputLine & Bit.Name & ","
                                    End If
                                Next
                            End If
                        Next
                        'Remove the last comma!
                        OutputLine = OutputLine.Substring(0, OutputLine.Length - 1)
                        LogWriter.WriteLine(OutputLine)

                    Else
                        'Flash operation cancelled so close the stream!
                        If LogWriter IsNot Nothing Then
                            LogWriter.Close()
                            LogWriter = Nothing
                        End If
                        If SDTempFile IsNot Nothing Then
                            SDTempFile.Close()
                            SDTempFile = Nothing
                        End If
                        Exit Sub
                    End If
                End If

                ' Cancel is tested before each record is written; leaving the loop keeps the rows
                ' written so far, and the file is closed below.
                If m_DownloadProg.Cancelled = True Then
                    Exit Do
                End If
                ' Repaints only when the position is a multiple of 8192, which is once every 128
                ' records of 64 bytes.
                If (SDTempFile.Position Mod 8192) = 0 Then
                    m_DownloadProg.Refresh()
                End If
                ' CreateSDLogLine returns an empty string for records with a zero or
                ' non-increasing timestamp, so such records produce empty lines.
                LogWriter.WriteLine(CreateSDLogLine(Line))
                ' Reads the next record at the end of the pass so the loop condition checks it
                ' before it is written.
                BytesRead = SDTempFile.Read(Line, 0, 64)
            Loop

            m_DownloadProg.Close()
            m_DownloadProg = Nothing

            If LogWriter IsNot Nothing Then
                LogWriter.Close()
                LogWriter = Nothing
            End If
            If SDTempFile IsNot Nothing Then
                SDTempFile.Close()
                SDTempFile = Nothing
            End If

            ' Clears the flag raised when the dialog was shown, before offering to open the
            ' result.
            m_SaveDlg = False
            ' On Yes, opens the new CSV in a DataView docked as a document in this form's
            ' DockPanel.
            If IxbedorMessageFrm.Show(Me, "Open in Data view", "Open CSV file in DataView?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes Then
                Dim MyForm As New DataView
                MyForm.Show(DockPanel, DockState.Document)
                MyForm.OpenFile(CsvFileName, False)
            End If
        Catch ex As Exception
            ' On any failure, both files are closed, the exception is logged and an error box is
            ' shown.
            If SDTempFile IsNot Nothing Then
                SDTempFile.Close()
                SDTempFile = Nothing
            End If
            If LogWriter IsNot Nothing Then
                LogWriter.Close()
                LogWriter = Nothing
            End If
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
            MessageBox.Show("Unable to create SD Log File", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a comma seperated file from the SD data in DataView format
    ''' </summary>
    Private Sub MakeCSVFromSDAllTempFile()

        ' Dialogs and the progress window must run on the UI thread, so a call from another thread
        ' is re-issued through Invoke, which waits for it to complete; the delegate type only
        ' serves as a parameterless Sub.
        If Me.InvokeRequired Then
            Dim myDelegate As New CrossAppDomainDelegate(AddressOf MakeCSVFromSDAllTempFile)
            Invoke(myDelegate)
        Else
            Try
                'Create simple ram download in csv file from a current log
                Dim Line(63) As Byte
                ' The temporary file holds the records of every SD file back to back, in the order
                ' of m_SDFileHandler.SDFiles.
                Dim SDTempAllFile As New FileStream(Path.GetDirectoryName(Application.ExecutablePath) & "\TempSDAllData.Dat", FileMode.Open)
                Dim LogWriter As TextWriter
                LogWriter = Nothing
                ' Counts the bytes consumed within the current SD file; it is compared with that
                ' file's LogSize to find where the next file begins.
                Dim count As Int32 = 0
                Dim OutputLine As String = "Time ms,"
                Dim AutoDir As String = ""

                ' With auto naming, a single folder is chosen up front; cancelling that dialog
                ' falls back to one save dialog per file by clearing m_UseAutoNames.
                If m_UseAutoNames Then
                    Dim SaveDlg As New FolderBrowserDialog
                    Dim DirName As String
                    DirName = GetSetting("ZalvaTia", "Directories", "SDLogDir", Path.GetDirectoryName(Application.ExecutablePath) & "\RAMLog")
                    ' GetDirectoryName of the stored folder gives its parent, so the browser opens
                    ' one level up; a stored "C:\Logs\Run" starts at "C:\Logs".
                    SaveDlg.SelectedPath = Path.GetDirectoryName(DirName)
                    m_SaveDlg = True
                    If (SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        AutoDir = SaveDlg.SelectedPath
                        SaveSetting("ZalvaTia", "Directories", "SDLogDir", AutoDir)
                    Else
                        m_UseAutoNames = False
                    End If

                End If

                'Detach SD logger handler
                RemoveHandler CANWrapper.Instance().SDLogDataDownloadedAll, AddressOf HandleSDLoggerAll

                If m_DownloadProg Is Nothing Then
                    m_DownloadProg = New MRAMProgress
                End If


                ' Progress spans the whole combined temporary file, and SetProgress is fed the
                ' stream position.
                m_DownloadProg.SetMaxSize(SDTempAllFile.Length)
                m_DownloadProg.SetLabelTxt("Creating log files")
                m_DownloadProg.SetProgTxt("Exporting")
                m_DownloadProg.Cancelled = False
                m_DownloadProg.Show()
                m_DownloadProg.Location = New Point(MainForm.Width \ 2 - m_DownloadProg.Width \ 2, MainForm.Height \ 2 - m_DownloadProg.Height \ 2)

                ' Each SD file becomes its own CSV; m_Delta restarts at 0 so the gap tracking in
                ' CreateSDLogLine starts afresh.
                For Each File As SDFiles.SDFile_t In m_SDFileHandler.SDFiles
                    m_Delta = 0
                    ' The first record of the file is loaded before the inner loop, so count is
                    ' already 64 when the loop starts.
                    SDTempAllFile.Read(Line, 0, 64)
                    count += 64
                    'Create file for wach file on SD card
                    Do While (SDTempAllFile.Position <> SDTempAllFile.Length())
                        m_DownloadProg.SetProgress(SDTempAllFile.Position)
                        ' Refreshes once per 8192 bytes of the current file.
                        If (count Mod 8192) = 0 Then
                            m_DownloadProg.Refresh()
                        End If
                        ' Exit For leaves the loop over all files, so cancelling stops every
                        ' remaining file; an open writer is closed after the loop.
                        If (m_DownloadProg.Cancelled = True) Then
                            Exit For
                        End If
                        ' LogSize is matched by equality, so count must step onto it in 64-byte
                        ' steps. For a LogSize of 192, records 1 and 2 are written here; record 3
                        ' is loaded when count becomes 192 and is written after the loop.
                        If (count = File.LogSize) Then
                            Exit Do
                        End If
                        ' Each file's writer is opened when its first record is reached.
                        If LogWriter Is Nothing Then
                            Dim SaveDlg As New SaveFileDialog
                            SaveDlg.InitialDirectory = GetSetting("ZalvaTia", "Directories", "SDLogDir", Path.GetDirectoryName(Application.ExecutablePath) & "\RAMLog")
                            SaveDlg.Filter = "Comma Seperated File (*.csv)|*.csv|All Files (*.*)|*.*"

                            If m_UseAutoNames Then
                                ' Auto naming takes the next free LogNNNN.csv in the chosen folder
                                ' without showing a dialog.
                                LogWriter = New StreamWriter(GetNextLogFileName(AutoDir))
                            Else
                                If (SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                                    SaveSetting("ZalvaTia", "Directories", "SDLogDir", Path.GetDirectoryName(SaveDlg.FileName))
                                    LogWriter = New StreamWriter(SaveDlg.FileName)
                                Else
                                    ' If the save dialog is cancelled, the rest of this file's
                                    ' records are read and discarded until count reaches LogSize,
                                    ' so the next file starts at its own first record.
                                    Do
                                        If (count = File.LogSize) Then
                                            Exit Do
                                        Else
                                            SDTempAllFile.Read(Line, 0, 64)
                                            count += 64
                                        End If
                                    Loop
                                    ' With no writer open, the trailing write after the loop is
                                    ' skipped for this file.
                                    Exit Do
                                End If
                            End If

                            For Each LogCh As LoggerChannels In m_LoggerConfCopy
                                If (LogCh.Name <> "") And (LogCh.Source <> 0) Then
                                    If (LogCh.Name.Contains("Channel ")) Or (LogCh.Name = "") Then
                                        OutputLine = OutputLine & FlashCfg.GetSourceNameFromAddress(LogCh.Source) & ","
                                    Else
                                        OutputLine = OutputLine & LogCh.Name & ","
                                    End If
                                    'Now for the bit fields!
                                    For Each Bit As BitMasks In m_BitsConfCopy
                                        If (LogCh.Source <> 0) And (Bit.SrcAddress = LogCh.Source) Then
                                            OutputLine = OutputLine & Bit.Name & ","
                                        End If
                                    Next
                                End If
                            Next
                            'Remove the last comma!
                            OutputLine = OutputLine.Substring(0, OutputLine.Length - 1)
                            LogWriter.WriteLine(OutputLine)

                        End If

                        ' Writes the record currently held in Line, then loads the next one.
                        LogWriter.WriteLine(CreateSDLogLine(Line))

                        SDTempAllFile.Read(Line, 0, 64)
                        count += 64
                    Loop

                    If LogWriter IsNot Nothing Then
                        'Write the last line so we donts loose the last measure...
                        LogWriter.WriteLine(CreateSDLogLine(Line))
                        LogWriter.Close()
                        LogWriter = Nothing
                    End If

                    ' Resets the per-file state so the next file gets its own byte count and
                    ' header. Without the m_LogTimeChk reset, the next file's first timestamps
                    ' would be dropped as not increasing.
                    count = 0
                    OutputLine = "Time ms,"
                    'Now reset the logtime chack value...
                    m_LogTimeChk = 0
                Next

                If LogWriter IsNot Nothing Then
                    LogWriter.Close()
                    LogWriter = Nothing
                End If

                m_DownloadProg.Close()
                m_DownloadProg = Nothing
                If SDTempAllFile IsNot Nothing Then
                    SDTempAllFile.Close()
                    SDTempAllFile = Nothing
                End If

                ' Raises the ClearMRAMCmd button's click handler once all files are exported.
                ClearMRAMCmd.PerformClick()
                m_SaveDlg = False
            Catch ex As Exception
                ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
                MessageBox.Show("Unable to create SD Log File", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Converts a block of Raw SD data into a string formated as CSV
    ''' </summary>
    ''' <param name="LineData">Input block format as RAM Variables</param>
    ''' <returns>String CSV format</returns>
    Private Function CreateRAMLogLine(ByVal LineData() As Byte) As String
        ' Only records whose timestamp, a UInt32 at offset 2, exceeds the last accepted one are
        ' converted, and that value becomes the new reference; anything else returns an empty
        ' string.
        If (m_LogTimeChk < BitConverter.ToUInt32(LineData, 2)) Then
            m_LogTimeChk = BitConverter.ToUInt32(LineData, 2)
        Else
            Return ""
        End If

        If (BitConverter.ToUInt32(LineData, 2) = 0) Then
            Return ""
        End If
        Dim OutPutString As String
        ' Milliseconds are written as seconds with three decimals; 12345 becomes "12.345".
        Dim Time As Double = BitConverter.ToUInt32(LineData, 2) / 1000
        OutPutString = Time.ToString("F3") & ","
        ' Twelve raw UInt16 values follow at offsets 6, 8, up to 28, written without scaling.
        For Idx = 0 To 11
            OutPutString = OutPutString & BitConverter.ToUInt16(LineData, Idx * 2 + 6) & ","
        Next
        'Remove the last comma!
        OutPutString = OutPutString.Substring(0, OutPutString.Length - 1)
        Return OutPutString
    End Function

    ''' <summary>
    ''' Converts a block of Raw SD data into a string formated as CSV
    ''' </summary>
    ''' <param name="LineData">Input block format as SD Encoded</param>
    ''' <returns>String CSV format</returns>
    Private Function CreateSDLogLine(ByVal LineData() As Byte) As String
        Dim OutPutString As String = ""
        Dim Item As Single
        Dim Idx As Integer = 0
        ' Uses the same rule as CreateRAMLogLine: a timestamp that is not greater than the last
        ' accepted one yields an empty string and leaves the state unchanged.
        If m_LogTimeChk < BitConverter.ToUInt32(LineData, 2) Then
            'Calc the time Delta
            If m_Delta <> 0 Then
                If (BitConverter.ToUInt32(LineData, 2) - m_LogTimeChk) > m_Delta Then m_Delta = (BitConverter.ToUInt32(LineData, 2) - m_LogTimeChk)
            Else
                m_Delta = 1
            End If
            m_LogTimeChk = BitConverter.ToUInt32(LineData, 2)
        Else
            Return ""
        End If
        If (BitConverter.ToUInt32(LineData, 2) = 0) Then
            Return ""
        End If
        Dim Time As Double = BitConverter.ToUInt32(LineData, 2) / 1000
        OutPutString = OutPutString & Time.ToString("F3") & ","
        ' Values are packed in the order of the named channels in the live configuration; Idx
        ' counts only named channels, so the third named channel is read from offset 6 + 2*2 = 10.
        For Each LogCh As LoggerChannels In FlashCfg.m_LoggerChans
            If LogCh.Name <> "" Then
                ' The channel is matched to the first variable with the same address. If no
                ' variable matches, Idx still advances and no column is written for that channel.
                For Each Variable As Variable In FlashCfg.GetVariables()
                    If Variable.VarAddr = LogCh.Source Then
                        'Check if the channel its a table output.
                        If Variable.m_Variable.VaribleInfo.InputLink <> 0 Then
                            Dim IsSignedNeeded As Boolean = False
                            'Yes so we need to check if its signed.
                            For Index = 12 To 21
                                If FlashCfg.m_Inputs(Variable.m_Variable.VaribleInfo.InputLink - 1).Table(Index) < 0 Then
                                    IsSignedNeeded = True
                                    Exit For
                                End If
                            Next

                            If IsSignedNeeded = True Then
                                Item = BitConverter.ToInt16(LineData, Idx * 2 + 6)
                            Else
                                Item = BitConverter.ToUInt16(LineData, Idx * 2 + 6)
                            End If

                        Else
                            ' For other variables, bit 15 of the type flags selects a signed read.
                            If (Variable.m_Variable.VaribleInfo.Type And &H8000) Then
                                Item = BitConverter.ToInt16(LineData, Idx * 2 + 6)
                            Else
                                Item = BitConverter.ToUInt16(LineData, Idx * 2 + 6)
                            End If
                        End If
                        ' The value written is the raw reading divided by the variable's
                        ' MagicGain.
                        OutPutString = OutPutString & (Item / Variable.MagicGain).ToString & ","
                        For Each Bit As BitMasks In FlashCfg.m_BitFields
                            If (Bit.SrcAddress = LogCh.Source) Then
                                Dim iTemp As UInt16
                                ' Bit fields are taken from the unscaled reading as (value And
                                ' Mask) >> Shift; for example, 244 (0xF4) with mask 0xF0 and shift
                                ' 4 gives 15.
                                iTemp = Item
                                OutPutString = OutPutString & CStr((iTemp And Bit.Mask) >> Bit.Shift) & ","
                            End If
                        Next
                        ' Stops after the first matching variable so a channel contributes only
                        ' one value column.
                        Exit For
                    End If
                Next
                Idx += 1
            End If
        Next
        'Remove the last comma!
        OutPutString = OutPutString.Substring(0, OutPutString.Length - 1)
        Return OutPutString
    End Function

    ''' <summary>
    ''' We run this until we get a directory thats OK!
    ''' </summary>
    ''' <param name="LogName">The directory name we want to try</param>
    ''' <returns>Success or failure</returns>
    Private Function GetNextLogName(ByRef LogName As String) As Boolean
        Dim SDCardPath As String
        Dim FolderBrowse As FolderBrowserDialog

        ' Uses the MRAMDir setting, separate from the SDLogDir setting used by the SD exports.
        SDCardPath = GetSetting("ZalvaTia", "Directories", "MRAMDir", Path.GetDirectoryName(Application.ExecutablePath) & "\RAMLog")
        FolderBrowse = New FolderBrowserDialog()
        FolderBrowse.ShowNewFolderButton = True
        FolderBrowse.SelectedPath = SDCardPath
        ' On cancel, returns False and leaves LogName unchanged.
        If (FolderBrowse.ShowDialog() <> Windows.Forms.DialogResult.OK) Then
            Return False
        End If
        SaveSetting("ZalvaTia", "Directories", "MRAMDir", FolderBrowse.SelectedPath)
        ' GetNextLogFileName returns an empty string on error, in which case LogName is empty
        ' while True is still returned.
        LogName = GetNextLogFileName(FolderBrowse.SelectedPath)
        Return True
    End Function

    ''' <summary>
    ''' Automaticaly gets the next file name for iteritive file makers.
    ''' </summary>
    ''' <param name="Folder">The folder to look in</param>
    ''' <returns>The path and filename of the next avaliable name or an empty string if an error has occured </returns>
    Private Function GetNextLogFileName(ByVal Folder As String) As String
        'Logs will be in the folder RAMLog with the name format Log0000 autoincrementing the number on each new one.
        'find the last value!
        Dim LogDir As DirectoryInfo

        Dim LargestLogFoundidx As Integer
        Try
            ' The folder is created if it does not exist, so the returned path always points into
            ' an existing directory unless an exception occurs.
            LogDir = New DirectoryInfo(Folder)
            If Not LogDir.Exists Then
                LogDir.Create()
            End If
            For Each LogFileName As FileInfo In LogDir.GetFiles
                Dim LogIDx As Integer
                ' Any file name containing "Log" is examined, and characters 3 to 6 are parsed as
                ' its number. Substring needs at least seven characters; a shorter matching name
                ' raises an exception that ends in the Catch and yields an empty string.
                If (LogFileName.Name.Contains("Log")) Then
                    If Integer.TryParse(LogFileName.Name.Substring(3, 4), LogIDx) Then
                        If LogIDx > LargestLogFoundidx Then
                            LargestLogFoundidx = LogIDx
                        End If
                    End If
                End If
            Next
            ' The highest number starts at 0, so an empty folder gives Log0001.csv; with
            ' Log0007.csv and Log0012.csv present, the result is Log0013.csv.
            LargestLogFoundidx += 1
            Return LogDir.FullName & "\Log" & LargestLogFoundidx.ToString("D4") & ".csv"
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' This routine blocks the thread until the logger state is OK
    ''' </summary>
    Private Sub CheckInhibit()
        ' In the HIDE state, returns at once without waiting.
        If m_LoggerState = Logger_t.HIDE Then Exit Sub

        ' Pumps the message loop until m_LoggerState becomes OK, setting m_InhibitSD on every
        ' pass; the state has to be changed by code run from that message loop, or this loop never
        ' ends.
        While m_LoggerState <> Logger_t.OK
            Application.DoEvents()
            m_InhibitSD = True
        End While
    End Sub
#End Region

#Region "SD Logger Controls"

    ''' <summary>
    ''' Downloads the single SD file selected in the list and shows progress until the window is
    ''' closed.
    ''' </summary>
    Public Sub SaveSingleCmdClick(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles SaveSingleCmd.Click
        Dim SelIdx As Integer = SDFilesLst.SelectedIndex
        'Create copies of the current config so we can escape out of inconsitant files
        m_LoggerConfCopy = Nothing
        m_BitsConfCopy = Nothing
        ' The cloned configuration keeps the CSV header fixed even if the live configuration
        ' changes during the download.
        m_LoggerConfCopy = ZalviRio.Cloning.DeepClone(FlashCfg.m_LoggerChans)
        m_BitsConfCopy = ZalviRio.Cloning.DeepClone(FlashCfg.m_BitFields)

        ' Does nothing unless the list holds files and one is selected.
        If (m_SDFileHandler.SDFiles.Count <> 0) And (SelIdx <> -1) Then
            CheckInhibit()
            'Ok we gonna download so we need a progress bar now
            m_DownloadProg = New MRAMProgress
            ' Keeps the exact progress instance whose SetProgress was attached, so that the
            ' handler can still be removed after m_DownloadProg has been replaced or set to
            ' Nothing.
            Dim ShownProg As MRAMProgress = m_DownloadProg

            If MessageBox.Show("Download " & SDFilesLst.SelectedItem.ToString, "SD Logger download", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' Removing before adding keeps repeated clicks from attaching the handlers twice.
                RemoveHandler CANWrapper.Instance().SDLogDataDownloaded, AddressOf HandleSDLogger
                RemoveHandler CANWrapper.Instance().MRAMDownloadProgress, AddressOf m_DownloadProg.SetProgress
                AddHandler CANWrapper.Instance().SDLogDataDownloaded, AddressOf HandleSDLogger
                AddHandler CANWrapper.Instance().MRAMDownloadProgress, AddressOf m_DownloadProg.SetProgress
                m_DownloadProg.SetMaxSize(m_SDFileHandler.SDFiles(SelIdx).LogSize)
                ' The device numbers its files from 1, while the list index starts at 0.
                CANWrapper.Instance().DownloadSingle((SelIdx + 1))
                m_DownloadProg.SetProgTxt("Downloading")
                ' Modal; the code below runs only after the progress window closes.
                m_DownloadProg.ShowDialog(Me)
                RemoveHandler CANWrapper.Instance().MRAMDownloadProgress, AddressOf ShownProg.SetProgress
                m_DownloadProg = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads every SD file into one temporary stream and lets the export split it into separate
    ''' CSV files.
    ''' </summary>
    Public Sub SaveAllCmdClick(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles SaveAllCmd.Click
        'Create copies of the current config so we can escape out of inconsitant files
        m_LoggerConfCopy = Nothing
        m_BitsConfCopy = Nothing
        m_LoggerConfCopy = ZalviRio.Cloning.DeepClone(FlashCfg.m_LoggerChans)
        m_BitsConfCopy = ZalviRio.Cloning.DeepClone(FlashCfg.m_BitFields)

        If m_SDFileHandler.SDFiles.Count <> 0 Then
            Dim TotalLength As Integer = 0
            'Ok we gonna download so we need a progress bar now
            m_DownloadProg = New MRAMProgress
            Dim ShownProg As MRAMProgress = m_DownloadProg
            CheckInhibit()

            ' Sums the sizes of all files so the progress bar covers the whole download.
            For Index = 0 To m_SDFileHandler.SDFiles.Count - 1
                TotalLength += m_SDFileHandler.SDFiles.Item(Index).LogSize
            Next
            If MessageBox.Show("Download all SD Card Data?", "SD Logger download", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The answer is read by MakeCSVFromSDAllTempFile to decide between a folder with
                ' numbered names and a save dialog per file.
                If MessageBox.Show("Do you want to auto name files?", "Auto name files", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    m_UseAutoNames = True
                Else
                    m_UseAutoNames = False
                End If
                AddHandler CANWrapper.Instance().SDLogDataDownloadedAll, AddressOf HandleSDLoggerAll
                AddHandler CANWrapper.Instance().MRAMDownloadProgress, AddressOf m_DownloadProg.SetProgress
                m_DownloadProg.SetMaxSize(TotalLength)
                Call CANWrapper.Instance().DownLoadData()
                m_DownloadProg.SetProgTxt("Downloading")
                m_DownloadProg.ShowDialog(Me)
                RemoveHandler CANWrapper.Instance().MRAMDownloadProgress, AddressOf ShownProg.SetProgress
                m_DownloadProg = Nothing
            End If
        Else
            MessageBox.Show("No Data to downlaoad", "SD Logger download", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Public Sub DeleteAllCmdClick(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles DeleteAllCmd.Click
        If MessageBox.Show("Erase all SD Card Data?", "SD Logger Erase", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Erases the card first, then clears the local file list and the list box so they
            ' match the empty card.
            CANWrapper.Instance().EraseData()
            m_SDFileHandler.ClearSDFiles()
            SDFilesLst.Items.Clear()
        End If
    End Sub

    Public Sub ClearToolStripMenuItemClick(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) Handles clearToolStripMenuItem.Click
        ShiftLogLV.Items.Clear()
    End Sub

    Public Sub TshelpClick(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles tshelp.Click
        ' Brings an existing help pane to the front instead of opening a second one.
        For Each content As DockContent In DockPanel.Contents
            If TypeOf content Is HelpCntx Then
                content.Show()
                Exit Sub
            End If
        Next

        Dim HelpPage As New HelpCntx
        HelpPage.Show(DockPanel)

    End Sub

    Public Sub TsFlashCmdClick(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles tsFlashCmd.Click


        ' The bootloader receives on m_CfgID and transmits on the ID one below it.
        Dim bootloader As New CANBootLoader(FlashCfg.ProductName) With {.CANRxID = m_CfgID, .CANTxID = m_CfgID - 1, .IsFlashCfg = True}
        bootloader.ControllerName = AvailConnsLst.SelectedItem
        bootloader.FlashCal = Me.FlashCfg
        ' Live updates and the refresh timer are stopped while the firmware is flashed and
        ' restored afterwards.
        UpdateTmr.Enabled = False
        FlashCfg.Live = False

        bootloader.USBDirect = m_IsUSBLink

        ' Holding Ctrl when clicking sets AllFiles on the bootloader.
        If (Control.ModifierKeys = Keys.Control) Then
            bootloader.AllFiles = True
        End If

        If (IxbedorMessageFrm.Show(Me, "Save current calibration", "It is highly recommend to save the current calibration as this will be lost during a firmware upgrade. Click yes to save the current calibration to disk", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = Windows.Forms.DialogResult.Yes) Then
            Try
                Dim SaveDlg As New SaveFileDialog
                SaveDlg.Filter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
                SaveDlg.InitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
                SaveDlg.FileName = FlashCfg.ConfigName
                SaveDlg.OverwritePrompt = True

                If SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    SaveSetting("ZalvaTia", "Directories", "CalDir", Path.GetDirectoryName(SaveDlg.FileName))
                    FlashCfg.SaveConfig(SaveDlg.FileName)
                End If

                SaveDlg.Dispose()
                SaveDlg = Nothing

            Catch ex As Exception
                ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
                MessageBox.Show("Unable to save the calibration", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                FlashCfg.Live = True
                UpdateTmr.Enabled = True
                Exit Sub
            End Try
        End If

        ' Set before the bootloader dialog is shown, whatever its outcome.
        m_HasFWUpdated = True
        bootloader.ShowDialog(Me)

        ' FlashCfg is checked for Nothing before live updates are re-enabled.
        If (Not FlashCfg Is Nothing) Then
            FlashCfg.Live = True
        End If
        UpdateTmr.Enabled = True
    End Sub

    Public Sub AllowSDChkCheckedChanged(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles AllowSDChk.CheckedChanged
        If AllowSDChk.Checked Then
            AllowSDChk.Image = My.Resources.Go
        Else
            AllowSDChk.Image = My.Resources.noGo
        End If
    End Sub

    ''' <summary>
    ''' On Enter, applies a changed name, cut to at most 15 characters, to the configuration and to
    ''' the status label.
    ''' </summary>
    Public Sub CalNameTxtKeyUp(ByVal sender As System.Object, _
                               ByVal e As System.Windows.Forms.KeyEventArgs) Handles CalNameTxt.KeyUp
        If e.KeyData = Keys.Enter Then
            If CalNameTxt.Text <> FlashCfg.ConfigName Then
                Dim Text As String
                ' A 20-character entry keeps only its first 15 characters, and the text box is
                ' updated to show the shortened name.
                If CalNameTxt.Text.Length > 15 Then
                    Text = CalNameTxt.Text.Substring(0, 15)
                Else
                    Text = CalNameTxt.Text
                End If
                FlashCfg.ConfigName = Text
                CalNameTxt.Text = Text
                FlashCfg.UpdateConfig(True)
                tsCalLbl.Text = "Calibration " & CalNameTxt.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same 15-character rule as the Enter key when the text box loses focus.
    ''' </summary>
    Public Sub CalNameTxtLeave(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles CalNameTxt.Leave
        If CalNameTxt.Text <> FlashCfg.ConfigName Then
            Dim Text As String
            If CalNameTxt.Text.Length > 15 Then
                Text = CalNameTxt.Text.Substring(0, 15)
            Else
                Text = CalNameTxt.Text
            End If
            FlashCfg.ConfigName = Text
            CalNameTxt.Text = Text
            FlashCfg.UpdateConfig(True)
            tsCalLbl.Text = "Calibration " & CalNameTxt.Text
        End If
    End Sub

    Public Sub ProgTmrTick(ByVal sender As Object, _
                           ByVal e As System.EventArgs) Handles ProgTmr.Tick

        ' The maximum is set only when a size is known, so a zero size leaves the previous maximum
        ' in place.
        If (m_CfgSize <> 0) Then
            CommsProgress.MaxValue = m_CfgSize
        End If
        CommsProgress.Value = m_ConfigIndx
        ' The size is shown in whole kilobytes with at least two digits; 5000 bytes gives "04KB".
        DownLoadInfo.Text = "Calibration size " & (m_CfgSize \ 1024).ToString("D2") & "KB"

    End Sub

    Public Sub AvailConnsLstDoubleClick(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles AvailConnsLst.DoubleClick
        ' A Ctrl-double-click sets m_IgnoreCSUM before connecting; a plain double-click clears it.
        If (Control.ModifierKeys = Keys.Control) Then
            m_IgnoreCSUM = True
        Else
            m_IgnoreCSUM = False
        End If

        Me.LoadCalibCmd.Enabled = False
        If (AvailConnsLst.SelectedItem IsNot Nothing) Then
            Call DoConnectToCalibration(AvailConnsLst.SelectedItem)
        End If
    End Sub

    Public Sub ConfigReaderShown(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles Me.Shown
        ' For a calibration loaded from a file, the layout is built and the group boxes placed
        ' directly on each tab are enabled, since there is no live connection.
        If m_ConfigFromFile Then
            DoConfigLayout()
            For Each Tab As TabPage In Me.CfgTabs.TabPages
                For Each Ctrl As Control In Tab.Controls
                    If TypeOf Ctrl Is GroupBox Then
                        Ctrl.Enabled = True
                    End If
                Next
            Next
            MasterSplit.Visible = True
            MasterSplit.BringToFront()
            Me.Text = "Offline Calibration"
        End If
    End Sub

#End Region

End Class
