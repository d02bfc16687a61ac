' Shows the flashed configuration in list views and writes cell edits back into FlashCfg, for CAN
' inputs and logger channels, and also handles Save As and turning downloaded logger data into CSV
' files. Each Load routine rebuilds a list from FlashCfg, and the matching ItemUpdated handler
' parses the edited row back into the same FlashCfg collection. The logger list must be built in
' order: Source combo, then columns, then rows. The
' HandleMRAMLogger/HandleSDLogger/HandleSDLoggerAll callbacks move to the UI thread, close the
' progress window and then convert a temporary data file next to the executable.
Imports System.Drawing.Color
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math
Imports FileDlgExtenders
Imports PositionInfo
Imports ZalviRio
Imports CalnoLin


Partial Public Class ConfigReader
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Logger channel grid, cleared and refilled by LoadLoggerSrcsLst and read back by
    ''' LoggerSrcItemUpdated.
    ''' </summary>
    Private Loggerexlst As ExListBox.EXControls.EXListView

    ''' <summary>
    ''' Adds one row per entry of FlashCfg.m_CANInputs in collection order, so a row's index equals
    ''' its input's index, which CANInputItemUpdated relies on.
    ''' </summary>
    Private Sub LoadCANInputRows()
        For Each CANInp As ZenroZa.CANInput In FlashCfg.m_CANInputs
            Dim docInp As New ExListBox.EXControls.EXListViewItem(CANInp.Name)
            docInp.SubItems.Add(CANInp.MessageID)
            docInp.SubItems.Add(CANInp.StartBit.ToString)
            docInp.SubItems.Add(CANInp.Length.ToString)
            docInp.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(CANInp.IsExtendedID))
            docInp.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(CANInp.IsSigned))
            docInp.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(CANInp.IsBigEndian))
            ' Placeholder decimal and hex values in cells 7 and 8; CANInputUpdateLive overwrites
            ' them with live values.
            docInp.SubItems.Add("0")
            docInp.SubItems.Add("0x0000")
            Me.CANInputExlv.Items.Add(docInp)
        Next

        ' The 20x20 image list goes on InputSrcExlV, not on the CAN list, and gives its rows a
        ' 20-pixel image slot.
        Dim myImageListCAN As New ImageList()
        myImageListCAN.ImageSize = New Size(20, 20)
        Me.InputSrcExlV.SmallImageList = myImageListCAN

    End Sub

    ''' <summary>
    ''' Finds the edited row by reference and copies its cells into the CAN input at the same index,
    ''' in column order Name, MessageID, StartBit, Length, then the three flags.
    ''' </summary>
    Private Sub CANInputItemUpdated(ByVal sender As Object, ByVal e As EventArgs)
        Dim ind As Int32
        Dim itm As ExListBox.EXControls.EXListViewItem
        itm = CType(sender, ExListBox.EXControls.EXListViewItem)
        Try
            For ind = 0 To CANInputExlv.Items.Count - 1
                ' Matching is by object identity, not by text, so two inputs with the same name
                ' still map to their own rows.
                If CType(CANInputExlv.Items(ind), ExListBox.EXControls.EXListViewItem) Is itm Then
                    FlashCfg.m_CANInputs(ind).Name = itm.SubItems(0).Text
                    FlashCfg.m_CANInputs(ind).MessageID = itm.SubItems(1).Text
                    FlashCfg.m_CANInputs(ind).StartBit = CUShort(itm.SubItems(2).Text)
                    FlashCfg.m_CANInputs(ind).Length = CUShort(itm.SubItems(3).Text)
                    FlashCfg.m_CANInputs(ind).IsExtendedID = CType(itm.SubItems(4), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue
                    FlashCfg.m_CANInputs(ind).IsSigned = CType(itm.SubItems(5), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue
                    FlashCfg.m_CANInputs(ind).IsBigEndian = CType(itm.SubItems(6), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue
                    Exit For
                End If
            Next
            ' Both source lists are rebuilt from the updated configuration before it is committed.
            LoadInputSrcsLst()
            LoadLoggerSrcsLst()
            ' Writes MessageID back from the model, so the cell shows whatever value the
            ' configuration now holds.
            itm.SubItems(1).Text = FlashCfg.m_CANInputs(ind).MessageID
            FlashCfg.UpdateConfig(True)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
            ' If StartBit or Length is not numeric or is out of range, CUShort throws and control
            ' lands here, after the earlier fields of that row were already written to the model.
            CANInputExlv.Undo()
        End Try
    End Sub

    ''' <summary>
    ''' Copies each input's ValueDec/ValueHex into the row whose first cell equals its name; if
    ''' names repeat, the first matching input wins for every such row.
    ''' </summary>
    Private Sub CANInputUpdateLive()
        For Each itm As ListViewItem In CANInputExlv.Items
            For Each fcCAN As ZenroZa.CANInput In FlashCfg.m_CANInputs
                If itm.Text = fcCAN.Name Then
                    itm.SubItems(7).Text = fcCAN.ValueDec
                    itm.SubItems(8).Text = fcCAN.ValueHex
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The handler is detached while the list is rebuilt, so refilling cannot run
    ''' LoggerSrcItemUpdated against a half-built list, and it is reattached once at the end.
    ''' </summary>
    Private Sub LoadLoggerSrcsLst()
        Me.Loggerexlst.Columns.Clear()
        Me.Loggerexlst.Items.Clear()
        RemoveHandler Loggerexlst.ItemUpdated, AddressOf LoggerSrcItemUpdated
        LoadLoggerSrcCmb()
        LoadLoggerColumns()
        LoadLoggerRows()
        AddHandler Loggerexlst.ItemUpdated, AddressOf LoggerSrcItemUpdated
    End Sub

    ''' <summary>
    ''' Refills the Source editor combo with every variable name, sorted, with a single "None" entry
    ''' at the top.
    ''' </summary>
    Private Sub LoadLoggerSrcCmb()
        m_loggerCmb.Items.Clear()
        For Each myVar As ZenroZa.Variable In FlashCfg.GetVariables()
            m_loggerCmb.Items.Add(New ExListBox.EXControls.EXComboBox.EXItem(myVar.Name))
        Next
        ' Setting Sorted sorts the current items once, and clearing it again lets the later Insert
        ' put "None" at index 0 instead of re-sorting it.
        m_loggerCmb.Sorted = True
        m_loggerCmb.Sorted = False
        ' Removes a variable that is itself called "None", so the list holds that entry only once.
        For ind = 0 To m_loggerCmb.Items.Count - 1
            If m_loggerCmb.Items(ind).ToString() = "None" Then
                m_loggerCmb.Items.RemoveAt(ind)
                Exit For
            End If
        Next
        m_loggerCmb.Items.Insert(0, New ExListBox.EXControls.EXComboBox.EXItem("None"))
    End Sub

    ''' <summary>
    ''' Column layout depends on HeaderVersion: below 12 it is Channel, Name, Source, Trigger,
    ''' Trigger min, Trigger max; from 12 on, a Burst column sits at index 4 and the min/max cells
    ''' move to 5 and 6.
    ''' </summary>
    Private Sub LoadLoggerColumns()
        Loggerexlst.Items.Clear()
        Loggerexlst.Columns.Clear()
        Loggerexlst.Columns.Add(New ExListBox.EXControls.EXColumnHeader("Channel", 80))
        Loggerexlst.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Name", 80))
        ' The Source column is edited through m_loggerCmb, so LoadLoggerSrcCmb has to run before
        ' this.
        Loggerexlst.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Source", m_loggerCmb, 100))

        Dim column As New ExListBox.EXControls.EXBoolColumnHeader("Trigger", Resources.OK16, Resources.Cancel16, 80)
        column.Editable = True
        Loggerexlst.Columns.Add(column)

        If FlashCfg.HeaderVersion >= 12 Then

            column = New ExListBox.EXControls.EXBoolColumnHeader("Burst", Resources.OK16, Resources.Cancel16, 80)
            column.Editable = True
            Loggerexlst.Columns.Add(column)
        End If

        Loggerexlst.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Trigger min", 80))
        Loggerexlst.Columns.Add(New ExListBox.EXControls.EXEditableColumnHeader("Trigger max", 80))
    End Sub

    ''' <summary>
    ''' Builds one row per used logger channel and shows trigger limits as stored integers divided
    ''' by the source gain, followed by the unit.
    ''' </summary>
    Private Sub LoadLoggerRows()
        Dim i As Integer = 1
        Dim Gain As Single
        For Each loggerChan As ZenroZa.LoggerChannels In FlashCfg.m_LoggerChans

            ' The gain is looked up from the channel's source address, and this value sets the
            ' display scale below.
            Gain = FlashCfg.GetSourceGain(FlashCfg.GetSourceNameFromAddress(loggerChan.Source), True)
            ' Only channels with a name or a nonzero source get a row. i counts every channel, so
            ' "Channel n" is the channel's position in m_LoggerChans, which LoggerSrcItemUpdated
            ' matches the edited row by.
            If loggerChan.Name <> "" Or loggerChan.Source Then
                Dim row As New ExListBox.EXControls.EXListViewItem("Channel " & i)


                row.SubItems.Add(loggerChan.Name)
                Dim HasSetVar As Boolean = False
                ' The source cell gets the name of the first variable whose VarAddr equals the
                ' channel's source; "None" is shown when the source is zero or no variable
                ' matches.
                If loggerChan.Source Then
                    For Each newvar As ZenroZa.Variable In FlashCfg.GetVariables()
                        If newvar.VarAddr = loggerChan.Source Then
                            row.SubItems.Add(newvar.Name)
                            HasSetVar = True
                            Exit For
                        End If
                    Next
                End If
                If HasSetVar = False Then
                    row.SubItems.Add("None")
                End If

                row.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(loggerChan.Trigger))
                If FlashCfg.HeaderVersion >= 12 Then
                    row.SubItems.Add(New ExListBox.EXControls.EXBoolListViewSubItem(loggerChan.Burst))
                End If
                Dim dFormat As String = ""
                ' The gain picks the decimal places. For example, gain 10 and a stored TriggerMin
                ' of 125 show as "12.5" plus the unit. Any gain other than 1/10/100/1000 is
                ' treated as 1 with no decimals.
                Select Case Gain
                    Case 1
                        dFormat = "F0"
                    Case 10
                        dFormat = "F1"
                    Case 100
                        dFormat = "F2"
                    Case 1000
                        dFormat = "F3"
                    Case Else
                        Gain = 1
                        dFormat = "F0"
                End Select
                ' The value and unit are joined by a space, and LoggerSrcItemUpdated cuts the text
                ' at the first space to get the number back.
                row.SubItems.Add(((loggerChan.TriggerMin / Gain)).ToString(dFormat) & " " & FlashCfg.GetUnitFromName(FlashCfg.GetSourceNameFromAddress(loggerChan.Source)))
                row.SubItems.Add(((loggerChan.TriggerMax / Gain)).ToString(dFormat) & " " & FlashCfg.GetUnitFromName(FlashCfg.GetSourceNameFromAddress(loggerChan.Source)))
                Loggerexlst.Items.Add(row)
            End If
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Matches the edited row to a channel by its "Channel n" text (n is the 1-based position in
    ''' m_LoggerChans) and either clears that channel or stores its new source, flags and scaled
    ''' trigger limits.
    ''' </summary>
    Private Sub LoggerSrcItemUpdated(ByVal sender As Object, ByVal e As EventArgs)
        Dim UnitName As String
        Dim Gain As Single
        Try
            Dim indLogger As Integer = 1
            Dim minCell As Integer
            ' UnitName and Gain worked out in this inner loop are recomputed from the chosen
            ' variable before they are used, so only the row-matching below decides the result.
            For Each logger As ZenroZa.LoggerChannels In FlashCfg.m_LoggerChans
                For Each newvar As ZenroZa.Variable In FlashCfg.GetVariables()
                    If newvar.VarAddr = logger.Source Then
                        UnitName = FlashCfg.GetSourceUnit(newvar.Name, True)
                        Gain = FlashCfg.GetSourceGain(newvar.Name, True)
                        If UnitName = "" Then
                            UnitName = " "
                        End If
                    End If
                Next
                If TypeOf sender Is ExListBox.EXControls.EXListViewItem Then
                    Dim itm As ExListBox.EXControls.EXListViewItem
                    itm = CType(sender, ExListBox.EXControls.EXListViewItem)
                    If "Channel " & indLogger.ToString = itm.Text Then
                        ' Choosing "None" clears the source, trigger and burst, resets the name to
                        ' "Channel n" and zeroes the shown limits. The cell indexes follow the
                        ' HeaderVersion column layout.
                        If itm.SubItems(2).Text = "None" Then
                            logger.Source = Nothing
                            logger.SourceName = FlashCfg.GetSourceNameFromAddress(logger.Source)
                            logger.Name = "Channel " & indLogger
                            itm.SubItems(1).Text = "Channel " & indLogger
                            logger.Trigger = Nothing
                            logger.Burst = Nothing
                            CType(itm.SubItems(3), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = Nothing
                            logger.TriggerMin = Nothing
                            logger.TriggerMax = Nothing
                            If FlashCfg.HeaderVersion < 12 Then
                                itm.SubItems(4).Text = "0"
                                itm.SubItems(5).Text = "0"
                            Else
                                CType(itm.SubItems(4), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue = Nothing
                                itm.SubItems(5).Text = "0"
                                itm.SubItems(6).Text = "0"
                            End If
                            Exit For
                        Else
                            ' The source cell holds a variable name, and this looks up the
                            ' variable to get its address and type.
                            For Each newvar As ZenroZa.Variable In FlashCfg.GetVariables()
                                If newvar.Name = itm.SubItems(2).Text Then
                                    Dim MinVal As Double
                                    Dim MaxVal As Double

                                    logger.Source = newvar.VarAddr
                                    logger.SourceName = FlashCfg.GetSourceNameFromAddress(logger.Source)
                                    logger.Name = itm.SubItems(1).Text
                                    logger.Trigger = CType(itm.SubItems(3), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue
                                    ' minCell is the index of the "Trigger min" cell, and
                                    ' "Trigger max" follows it.
                                    If FlashCfg.HeaderVersion < 12 Then
                                        minCell = 4
                                    Else
                                        logger.Burst = CType(itm.SubItems(4), ExListBox.EXControls.EXBoolListViewSubItem).BoolValue
                                        minCell = 5
                                    End If
                                    ' Text before the first space is parsed as the number, so
                                    ' "12.5 V" and a bare "12.5" both work. Text that does not
                                    ' parse throws and reaches the Catch.
                                    If itm.SubItems(minCell).Text.IndexOf(CType(" ", Char)) <> -1 Then
                                        MinVal = Double.Parse(itm.SubItems(minCell).Text.Substring(0, itm.SubItems(minCell).Text.IndexOf(CType(" ", Char))))
                                    Else
                                        MinVal = Double.Parse(itm.SubItems(minCell).Text)
                                    End If
                                    If itm.SubItems(minCell + 1).Text.IndexOf(CType(" ", Char)) <> -1 Then
                                        MaxVal = Double.Parse(itm.SubItems(minCell + 1).Text.Substring(0, itm.SubItems(minCell + 1).Text.IndexOf(CType(" ", Char))))
                                    Else
                                        MaxVal = Double.Parse(itm.SubItems(minCell + 1).Text)
                                    End If

                                    UnitName = FlashCfg.GetSourceUnit(newvar.Name, True)
                                    Gain = FlashCfg.GetSourceGain(newvar.Name, True)

                                    Dim dFormat As String = ""
                                    ' Limits are entered in display units and stored as integers
                                    ' times the gain. With gain 100, "1.23" becomes 123 and is
                                    ' shown again as "1.23" with the unit. An unrecognised gain
                                    ' stores the number unscaled.
                                    Select Case Gain
                                        Case 1
                                            dFormat = "F0"
                                        Case 10
                                            MinVal *= 10
                                            MaxVal *= 10
                                            dFormat = "F1"
                                        Case 100
                                            MinVal *= 100
                                            MaxVal *= 100
                                            dFormat = "F2"
                                        Case 1000
                                            MinVal *= 1000
                                            MaxVal *= 1000
                                            dFormat = "F3"
                                        Case Else
                                            'The gain is set wrong
                                            Gain = 1
                                    End Select
                                    ' CInt rounds to the nearest integer, sending halves to the
                                    ' even neighbour, so digits past the gain's precision are
                                    ' lost.
                                    logger.TriggerMin = CInt(MinVal)
                                    logger.TriggerMax = CInt(MaxVal)
                                    logger.SourceType = CType(newvar.Type, UShort)
                                    itm.SubItems(minCell).Text = ((logger.TriggerMin / Gain)).ToString(dFormat) & " " & UnitName
                                    itm.SubItems(minCell + 1).Text = ((logger.TriggerMax / Gain)).ToString(dFormat) & " " & UnitName
                                    Exit For
                                End If
                            Next
                        End If
                        ' Only one row is edited per event, so the channel loop stops at the first
                        ' match.
                        Exit For
                    End If
                End If
                indLogger += 1
            Next
            ForceUpdate()

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
            ' Parse and lookup failures are logged and then passed to the list's Undo.
            Loggerexlst.Undo()
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the live-data panel of the main splitter.
    ''' </summary>
    Public Sub TsLiveSectcmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TsLiveSectcmd.Click
        Me.MasterSplit.Panel2Collapsed = Not (Me.MasterSplit.Panel2Collapsed)
    End Sub

    ''' <summary>
    ''' Ctrl+Shift+click exports the text calibration list instead of saving. Otherwise it asks for
    ''' a file, saves FlashCfg there and clears m_SaveFileNeeded.
    ''' </summary>
    Public Sub SaveAsCmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsCmd.Click
        Try
            If ((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift) AndAlso ((System.Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control) Then
                ExportTxtCalList()
                Exit Sub
            End If
            'Save the config file... In case of errors, then cancel the complite process
            Dim dlg As IxbedorSaveDlg

            dlg = New IxbedorSaveDlg
            dlg.FileDlgFilter = "Ixbedor iFace Calibration File (*.sic)|*.sic"
            ' The last used folder is read from, and saved back to, the per-user VB application
            ' settings under the Directories section.
            dlg.FileDlgInitialDirectory = GetSetting("ZalvaTia", "Directories", "CalDir", "C:\")
            dlg.FileDlgFileName = FlashCfg.ConfigName
            dlg.FileDlgCheckFileExists = True
            dlg.SWBuild = FlashCfg.BuildDate & " " & FlashCfg.BuildTime
            dlg.SWVer = FlashCfg.CodeLevel
            dlg.UnitInfo = FlashCfg.ProductName
            dlg.CalNotes = FlashCfg.CalibrationNotes.CalNotes

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                SaveSetting("ZalvaTia", "Directories", "CalDir", IO.Path.GetDirectoryName(dlg.FileDlgFileName))
                ' Notes edited in the dialog are copied into the configuration before SaveConfig,
                ' so they are written to the file.
                If dlg.CalNotes <> FlashCfg.CalibrationNotes.CalNotes Then
                    FlashCfg.CalibrationNotes.CalNotes = dlg.CalNotes
                End If
                FlashCfg.SaveConfig(dlg.FileDlgFileName)
                m_SaveFileName = dlg.FileDlgFileName
                m_SaveFileNeeded = False
            End If
            ' This runs whether or not the dialog was accepted, so after a cancel the labels are
            ' still refreshed; m_SaveFileNeeded is cleared only by a save.
            CompanyNameLbl.Text = FlashCfg.CompanyName
            ProductNameLbl.Text = FlashCfg.ProductName
            ProductSerialLbl.Text = FlashCfg.SerialNumber
            CalNameTxt.Text = FlashCfg.ConfigName
            SWVerLbl.Text = FlashCfg.CodeLevel
            SWBuildLbl.Text = FlashCfg.BuildDate & " " & FlashCfg.BuildTime
            CalNotesTxt.Text = FlashCfg.CalibrationNotes.CalNotes
            tsCalLbl.Text = "SW: " & FlashCfg.CodeLevel & " Cal: " & FlashCfg.ConfigName
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
        End Try
    End Sub

    Private Delegate Sub HandleMRAMLoggerDeleg()
    ''' <summary>
    ''' Invoke blocks the calling thread until the UI thread has finished the conversion.
    ''' HandleSDLogger uses BeginInvoke and does not wait.
    ''' </summary>
    Private Sub HandleMRAMLogger()
        If Me.InvokeRequired Then
            Dim deleg As New HandleMRAMLoggerDeleg(AddressOf HandleMRAMLogger)
            Me.Invoke(deleg)
            Exit Sub
        End If
        ' The progress handler is detached before the window is closed, so later progress events
        ' do not reach a closed form.
        If Not m_DownloadProg Is Nothing Then
            RemoveHandler CANWrapper.Instance.MRAMDownloadProgress, AddressOf m_DownloadProg.SetProgress
            m_DownloadProg.Close()
            m_DownloadProg = Nothing
        End If
        MakeCSVFromTempFile()
    End Sub

    Private Delegate Sub HandleSDLoggerDeleg()
    Private Sub HandleSDLogger()
        If Me.InvokeRequired Then
            Dim deleg As New HandleSDLoggerDeleg(AddressOf HandleSDLogger)
            Me.BeginInvoke(deleg)
            Exit Sub
        End If
        If Not m_DownloadProg Is Nothing Then
            RemoveHandler CANWrapper.Instance.MRAMDownloadProgress, AddressOf m_DownloadProg.SetProgress
            m_DownloadProg.Close()
            m_DownloadProg = Nothing
        End If
        ' Resets m_InhibitSD and m_LogTimeChk after the download.
        m_InhibitSD = False
        m_LogTimeChk = 0
        ' A product name containing "logger" in any case sends the SD file to CanLoggerHelper.
        ' Other products go through the plain SD-to-CSV path.
        If FlashCfg.ProductName.ToLower().Contains("logger") Then
            CanLoggerHelper.DoAllCANLoggerMaking(IO.Path.GetDirectoryName(Application.ExecutablePath()) & "\TempSDData.Dat", Me)
        Else
            MakeCSVFromSDTempFile()
        End If
    End Sub

    Private Delegate Sub HandleSDLoggerAllDeleg()
    ''' <summary>
    ''' Same cleanup as HandleSDLogger, but it marshals synchronously and always uses the full-SD
    ''' conversion.
    ''' </summary>
    Private Sub HandleSDLoggerAll()
        If Me.InvokeRequired Then
            Dim deleg As New HandleSDLoggerAllDeleg(AddressOf HandleSDLoggerAll)
            Me.Invoke(deleg)
            Exit Sub
        End If
        If Not m_DownloadProg Is Nothing Then
            RemoveHandler CANWrapper.Instance.MRAMDownloadProgress, AddressOf m_DownloadProg.SetProgress
            m_DownloadProg.Close()
            m_DownloadProg = Nothing
        End If
        m_InhibitSD = False
        m_LogTimeChk = 0
        MakeCSVFromSDAllTempFile()
    End Sub

    ''' <summary>
    ''' Reads TempData.Dat in fixed 32-byte records and writes each data record as a CSV line. A
    ''' leading UInt16 of &amp;HE0F closes the current CSV, so each run between such records can go
    ''' to its own file. Reading stops at a record starting with &amp;HFFFF or at the end of the
    ''' stream.
    ''' </summary>
    Private Sub MakeCSVFromTempFile()
        Try
            Dim tempData(31) As Byte
            Dim tmpFile As IO.FileStream

            tmpFile = New IO.FileStream(IO.Path.GetDirectoryName(Application.ExecutablePath()) & "\TempData.Dat", IO.FileMode.Open)
            Dim csvFile As IO.TextWriter = Nothing

            ' For example, records A, B, &HE0F, C, &HFFFF give a prompt, A and B written, the file
            ' closed, a new prompt with C written, then a stop.
            tmpFile.Read(tempData, 0, 32)
            While BitConverter.ToUInt16(tempData, 0) <> &HFFFF And (tmpFile.Position <> tmpFile.Length)

                If csvFile Is Nothing Then
                    Do
                        Dim logDlg As New Windows.Forms.SaveFileDialog
                        logDlg.InitialDirectory = GetSetting("ZalvaTia", "Directories", "SDLogDir", IO.Path.GetDirectoryName(Application.ExecutablePath()) & "\RAMLog")
                        logDlg.Filter = "Comma Seperated File (*.csv)|*.csv|All Files (*.*)|*.*"
                        ' Cancelling the dialog skips records up to the next &HE0F and reads the
                        ' record after it, then the Do loop asks again for that next section.
                        ' Reaching the end of the stream leaves the outer loop.
                        If logDlg.ShowDialog <> DialogResult.OK Then
                            While BitConverter.ToUInt16(tempData, 0) <> &HE0F And (tmpFile.Position <> tmpFile.Length)
                                tmpFile.Read(tempData, 0, 32)
                            End While
                            If tmpFile.Position = tmpFile.Length Then
                                Exit While
                            End If
                            tmpFile.Read(tempData, 0, 32)
                        Else
                            SaveSetting("ZalvaTia", "Directories", "SDLogDir", IO.Path.GetDirectoryName(logDlg.FileName))
                            csvFile = New IO.StreamWriter(logDlg.FileName)
                            ' The CSV header is chosen by firmware code level: from 21 on it has a
                            ' Diag1 column and a TMotor column in place of the two switch columns.
                            ' CreateRAMLogLine must write fields in the same order.
                            If FlashCfg.CodeLevelByte >= 21 Then
                                csvFile.WriteLine("Time, Diag1, VBatt1, VBatt2, Vbatt3, VMotor, TBatteries, TController, TPowerStage, MotorCurrent, Speed, TMotor, Duty")
                            Else
                                csvFile.WriteLine("Time, Switch1, Switch2, VBatt1, VBatt2, Vbatt3, VMotor, TBatteries, TController, TPowerStage, MotorCurrent, Speed, Duty")
                            End If
                            Exit Do
                        End If
                    Loop
                End If
                ' The section-closing record itself is never written to the CSV.
                If BitConverter.ToUInt16(tempData, 0) = &HE0F Then
                    csvFile.Close()
                    csvFile = Nothing
                ElseIf Not csvFile Is Nothing Then
                    csvFile.WriteLine(CreateRAMLogLine(tempData))
                End If
                tmpFile.Read(tempData, 0, 32)
            End While
            If Not csvFile Is Nothing Then
                csvFile.Close()
                csvFile = Nothing
            End If
            If Not tmpFile Is Nothing Then
                tmpFile.Close()
                tmpFile = Nothing
            End If
            ' Clicks the clear-MRAM command only when the whole file was converted without an
            ' exception.
            ClearMRAMCmd.PerformClick()
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName(), ex)
            MessageBox.Show(ex.Message)
        End Try

    End Sub
End Class
