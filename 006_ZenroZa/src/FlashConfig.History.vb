Option Strict On
Imports System.Runtime.InteropServices
Imports ZalviRio.ComponentConfiguration
Imports System.IO
Imports ZalviRio
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Xml

Partial Public Class FlashConfig

#Region "Making Tables Exclusive"

    ''' <summary>This routine reads the information contained within the xml document calibration history entry. __
    ''' It returns a SaveConfigHistoryEntry object containing these information or nothing if it cannot find the specified history entry.</summary>
    ''' <param name="oXMLDocument">This is the Calibratation history document that will be read.</param>
    ''' <param name="sHistoryEntry">This is the history entry within the document that will be read and its information will be returned.</param>
    ''' <returns>This routine returns a SaveConfigHistoryEntry object containing the history information. __
    ''' If it doesn't find the specified history item it will return nothing.</returns>
    Public Function ReadCalibrationHistory(ByVal oXMLDocument As XmlDocument, ByVal sHistoryEntry As String) As SaveConfigHistoryEntry
        Dim oSC_History As SaveConfigHistoryEntry = Nothing
        Dim sXMLValue As String
        Dim sHistoryDateArray() As String
        Dim sHistoryTimeArray() As String
        Dim sTimeZoneArray() As String
        Dim sLocalTimeZone As TimeSpan
        Dim sHistoryiFaceArray_1D() As String
        Dim iXMLNumber As Integer

        ' The XMLAccess object is created on first use and shared with ImportCalibrationHistory.
        If m_oXMLAccess Is Nothing Then
            m_oXMLAccess = New XMLAccess("Ixbedor_iFace_Calibration_History")
        End If

        'check if the history entry exists
        If m_oXMLAccess.CheckLocationExists(oXMLDocument, sHistoryEntry & ".Description") Then
            ' Whether an entry exists is decided only by its Description. The other fields are
            ' then read on the assumption that they are present.
            oSC_History = New SaveConfigHistoryEntry

            'read the date and time that was written to the file. It's stored with date<space>time
            '  1. First read everything in one string
            sXMLValue = m_oXMLAccess.ReadValue(oXMLDocument, sHistoryEntry & ".LocalDateTime")
            '  2. Split the date and time by a space. Then split the date by / and the time by :
            sHistoryDateArray = (sXMLValue.Split(Convert.ToChar(" ")))(0).Split(Convert.ToChar("/"))
            ' The date must be stored year/month/day and the time as four parts
            ' hour:minute:second:millisecond, because that is the argument order DateTimeOffset
            ' takes below. A value without a space or with fewer parts throws
            ' IndexOutOfRangeException. Nothing in this routine catches it.
            sHistoryTimeArray = (sXMLValue.Split(Convert.ToChar(" ")))(1).Split(Convert.ToChar(":"))
            sTimeZoneArray = m_oXMLAccess.ReadValue(oXMLDocument, sHistoryEntry & ".LocalTimeZone").Split(Convert.ToChar(":"))
            ' The time zone is stored as hours:minutes:seconds. DateTimeOffset only accepts an
            ' offset in whole minutes within plus or minus 14 hours, so a non-zero seconds part or
            ' a larger offset throws ArgumentException here.
            sLocalTimeZone = New TimeSpan(CInt(sTimeZoneArray(0)), CInt(sTimeZoneArray(1)), CInt(sTimeZoneArray(2)))
            '  3. Now set the date and time to the history entry object
            oSC_History.DateTimeOffset = New DateTimeOffset(CInt(sHistoryDateArray(0)), CInt(sHistoryDateArray(1)), CInt(sHistoryDateArray(2)), _
                                                            CInt(sHistoryTimeArray(0)), CInt(sHistoryTimeArray(1)), CInt(sHistoryTimeArray(2)), CInt(sHistoryTimeArray(3)), sLocalTimeZone)

            'read and write the rest of the calibration history data to the history entry object
            oSC_History.Description = m_oXMLAccess.ReadValue(oXMLDocument, sHistoryEntry & ".Description")
            oSC_History.UserName = m_oXMLAccess.ReadValue(oXMLDocument, sHistoryEntry & ".UserName")
            oSC_History.MachineName = m_oXMLAccess.ReadValue(oXMLDocument, sHistoryEntry & ".PCName")
            'get the calibrations data array 
            sHistoryiFaceArray_1D = m_oXMLAccess.ReadArray_1D(oXMLDocument, sHistoryEntry & ".CalibrationData")
            'now add it the history entry object
            For iXMLNumber = 0 To sHistoryiFaceArray_1D.Length - 1
                ' Each calibration byte is stored as hexadecimal text, e.g. "1F" gives 31. Text
                ' that is not hexadecimal throws FormatException, and values above FF throw
                ' OverflowException.
                oSC_History.AddCalHistoryDataItem(Convert.ToByte(sHistoryiFaceArray_1D(iXMLNumber), 16))
            Next
        End If

        ' This returns Nothing when the entry has no Description, and callers must check for it.
        Return oSC_History
    End Function

    ''' <summary>This routine will import item from one history file (the import file) to another history file (main calibration history file) if they do not already exist.</summary>
    ''' <param name="sImportHistoryFilePath">This is the file path to the file that will be used to import form</param>
    Public Sub ImportCalibrationHistory(ByVal sImportHistoryFilePath As String)
        Dim sCalibrationHistoryFileName As String = ""
        Dim sCalibrationHistoryFilePath As String
        Dim iFileNameChars() As Char = Path.GetInvalidFileNameChars()
        Dim bInvalidFileName As Boolean = False
        Dim sHistoryArray_1D() As String
        Dim sImportArray_1D() As String
        Dim bFoundHistoryItem As Boolean
        Dim oSC_History As SaveConfigHistoryEntry

        'get the path to the calibration history files we want to save to or read from. (Note section defined inside this call)
        sCalibrationHistoryFilePath = GetSaveHistoryFilePath(sCalibrationHistoryFileName)


        ' The file name is built from ProductName and SerialNumber. If either holds a character
        ' that is not allowed in a file name, nothing is imported and only a warning is logged.
        For Each sFileCharacter As Char In iFileNameChars
            If sCalibrationHistoryFileName.Contains(sFileCharacter) Then
                bInvalidFileName = True
            End If
        Next

        Dim oError As XMLAccess.enumXMLAccessResult

        If Not bInvalidFileName Then
            '-----------------------------------------------------------------------------------------------------------------------------------------------------
            'import any calibration history entries from a calibration history file we have dropped on to OR into this main calibration application
            If Path.GetFileName(sImportHistoryFilePath) Like "*.sch" Then
                If m_oXMLAccess Is Nothing Then
                    m_oXMLAccess = New XMLAccess("Ixbedor_iFace_Calibration_History")
                End If
                'check the Main calibration history and import calibration history exists
                If m_oXMLAccess.CheckXMLAccess(sCalibrationHistoryFilePath, oError) Then
                    If m_oXMLAccess.CheckXMLAccess(sImportHistoryFilePath, oError) Then
                        'open these config files
                        Dim oSCHist_XMLDoc As XmlDocument = m_oXMLAccess.OpenXMLDocument(sCalibrationHistoryFilePath)
                        Dim oImportSCHist_XMLDoc As XmlDocument = m_oXMLAccess.OpenXMLDocument(sImportHistoryFilePath)

                        'now check if any history items in the import list exists in the main list
                        sHistoryArray_1D = m_oXMLAccess.ReadArray_1D(oSCHist_XMLDoc, "HistoryList")
                        sImportArray_1D = m_oXMLAccess.ReadArray_1D(oImportSCHist_XMLDoc, "HistoryList")

                        'close the config files
                        m_oXMLAccess.CloseXMLDocument(sImportHistoryFilePath)
                        m_oXMLAccess.CloseXMLDocument(sCalibrationHistoryFilePath)

                        'now check the import item is already contained within the main list
                        If (Not sHistoryArray_1D Is Nothing) AndAlso (Not sImportArray_1D Is Nothing) Then
                            ' sHistoryArray_1D is a snapshot taken before any entry is added and
                            ' is never refreshed. If the import list names the same entry twice,
                            ' it is added to the main file twice. Matching is by exact,
                            ' case-sensitive string equality.
                            For Each sImportHistoryItem As String In sImportArray_1D
                                'loop through the history list and check for a match
                                bFoundHistoryItem = False
                                For Each sMainHistoryitem As String In sHistoryArray_1D
                                    If sImportHistoryItem = sMainHistoryitem Then
                                        bFoundHistoryItem = True
                                        Exit For
                                    End If
                                Next
                                'if we do not find a history item to match with create a new history entry in the main history file
                                'and add the new history data.
                                If Not bFoundHistoryItem Then
                                    ' ImportCalibrationHistory has no Try block, so a malformed
                                    ' entry that throws in ReadCalibrationHistory ends the import
                                    ' before the save below. Entries already added to the
                                    ' in-memory main document are then not written to disk.
                                    oSC_History = ReadCalibrationHistory(oImportSCHist_XMLDoc, sImportHistoryItem)
                                    If Not oSC_History Is Nothing Then
                                        'if this returns ok we can add a new history item
                                        AddHistoryItem(oSCHist_XMLDoc, oSC_History)
                                    End If
                                End If
                            Next
                        End If

                        m_oXMLAccess.SaveXMLDocument(sCalibrationHistoryFilePath, oSCHist_XMLDoc)

                        'close these config files
                        m_oXMLAccess.CloseXMLDocument(sImportHistoryFilePath)
                        m_oXMLAccess.CloseXMLDocument(sCalibrationHistoryFilePath)
                    End If
                End If
            End If
        Else
            DebugLog.Instance.LogEvent(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, "ImportCalibrationHistory", "Calibration history cannot be accessed due to the controller having either an invalid serial number or product name", DebugLog.enumDebugEventType.Warning)
        End If
    End Sub

    ''' <summary>This routine passes back the name (sFileName) and path (sCalibrationHistoryFilePath) to the calibration history file</summary>
    ''' <param name="sFileName">This is the name of the save configuration file, passed by reference to return the file name to the calling routine.</param>
    ''' <returns>This returns the file path to the file that is generated or found. It is also passed via the sFilename parameter</returns>
    Public Function GetSaveHistoryFilePath(ByRef sFileName As String) As String
        Dim sCalibrationHistoryFilePath As String

        'we need to get the name of the file that we want to read. The file will be identified by the product name, and serial number
        sFileName = ProductName & "_" & SerialNumber & ".sch"

        'the file is located in a sub folder of the application directory
        sCalibrationHistoryFilePath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\CalHistory"
        'now everything we want is longer
        '1. name of the xml config file that stores the calibration history
        '2. the entire path and file name for this xml config file
        Return sCalibrationHistoryFilePath & "\" & sFileName
    End Function

    ''' <summary>This class copies the non compatibility components from one configuration (CompCfgObj) to another</summary>
    ''' <param name="CompCfgObj">This contains the new configuration that contains non-comp source device components (e.g. filter values, table data) that will be used to update this configuration</param>
    ''' <returns>This routine returns true when completed performing any updates, false otherwise</returns>
    ''' <remarks>
    ''' This class performs the following:
    ''' 1. Set any sources that are compatible with the id pin.
    ''' 2. Updates the NVM, interpolation tables, gear tables and non_comp inputs to the new values
    ''' </remarks>
    Public Function UpdateFromPartialCfg(ByVal CompCfgObj As List(Of Object)) As Boolean
        ' Any exception is logged and gives False. Changes already applied to this configuration
        ' before the failure stay in place, and UpdateConfig is not called.
        Try
            'loop through the saved config list and
            ' 1. get the sources that are compatible with the id pin
            ' 2. carry out component updates to the p_static (Non comp source elements identified in the updated config with those in the NVM of this controller)
            For Each Cfg As Object In CompCfgObj
                ' Objects are dispatched on their exact runtime type. An object of any other type,
                ' including a derived type, matches no branch and is skipped without notice.
                Dim ObjType As Type = Cfg.GetType
                ' The header replaces m_Hdr as a whole, so a header later in CompCfgObj overwrites
                ' one applied earlier.
                If ObjType Is GetType(Header_t) Then
                    '#################################################################################################################################################
                    'This section updates the NVM
                    'Some configurations cannot include fully customisable channels as these vary with the serial number. We have decided that when we export 
                    'configs we can use the NVM info not that contained within the device. This allows a config to be transfered using ixbedor telemetry from
                    'on gateway to another.
                    'In this section we are updating the NVM with congif data in the cfg file.

                    'Here we will upate the NVM of the this config to the NVM of the config we are opening
                    'So any custom channels will be changed. This is why we need to make sure packet formats do not change
                    'and therefore block recognition dont change.
                    m_Hdr = CType(Cfg, Header_t)


                ElseIf ObjType Is GetType(CANInput) Then
                    '#################################################################################################################################################
                    'In some some channels will be updated to match the CAN source devices use for that channel.
                    'For example if the saved file channel is for a temperature sensor, but on the gateway we are using an output from the registration block. This will allow that to happen.
                    Dim CANInput As CANInput = CType(Cfg, CANInput)
                    'here what we do is update the canpin from this config to that contained in the file.
                    'This gives us the stid, bits and filter information which will be stored in the channel from the import file
                    Me.m_CANInputs(CANInput.CANRxIndex).m_CANInput = CANInput.m_CANInput

                ElseIf ObjType Is GetType(Input) Then

                    '#################################################################################################################################################
                    'p_static section
                    'Now we have done all the custom stuff we can address the a source type, and really just update any of the non compatible pins
                    Dim Input As Input = CType(Cfg, Input)
                    ' Inputs are matched by name only and only the first match is updated (see the
                    ' Exit For below). An imported input with no matching name is ignored.
                    For Each pin As Input In Me.m_Inputs
                        If pin.Name = Input.Name Then
                            pin.Name = Input.Name
                            pin.ErrorMin = Input.ErrorMin
                            pin.ErrorMax = Input.ErrorMax

                            pin.Divider = Input.Divider 'ignore master gain setting here
                            'initialise source to none
                            pin.CANTimeoutPos = 0

                            '******************************************************************************************
                            'Sort out c_static elements we need to identify those inputs that are different to the new config. 
                            For Each pinSOURCEu As Source In m_Sources

                                'for each source in the is config
                                For Each pinSOURCE As Source In m_Sources
                                    'we check if the new config matches it. We match on source location
                                    If pinSOURCE.VarAddr = Input.Source Then
                                        ' Both loops walk m_Sources, so this picks the first
                                        ' source sharing the matched source's name. The GoTo skips
                                        ' the "none" fallback below.
                                        For Each pinSOURCEall As Source In m_Sources
                                            If pinSOURCEall.Name = pinSOURCE.Name Then
                                                pin.Source = pinSOURCEall.VarAddr
                                                GoTo EndSources
                                            End If
                                        Next pinSOURCEall
                                    End If
                                Next pinSOURCE
                                For Each pinSOURCE As CANInput In Me.m_CANInputs
                                    If pinSOURCE.m_CANInput.DataAddr = Input.Source Then
                                        'we have a match to a previously existing CANInput we will reuse location for pin if there is a match in the source names
                                        For index As Integer = 0 To m_CANInputs.Count - 1
                                            If Me.m_CANInputs(index).Name = pinSOURCE.Name Then
                                                pin.Source = Me.m_CANInputs(index).m_CANInput.DataAddr
                                                ' CANTimeoutPos becomes a one-bit mask of the
                                                ' matched CAN input's position, e.g. index 3 gives 1
                                                ' << 3 = 8. Only indices 0 to 15 fit a UShort; index
                                                ' 16 gives 65536 and CUShort throws
                                                ' OverflowException, which ends up in the Catch
                                                ' below and makes the whole update return False.
                                                pin.CANTimeoutPos = CUShort(1 << index)
                                                GoTo EndSources
                                            End If
                                        Next
                                    End If
                                Next
                            Next pinSOURCEu
                            'if we can not find a match then we go to the last source in the new config list of sources which is "None_None"
                            For Each pinSOURCEall As Source In m_Sources
                                ' This is the fallback when no source or CAN input matched: the
                                ' first source whose name contains "none", in any case. If no such
                                ' source exists, pin.Source keeps whatever value it already had.
                                If pinSOURCEall.Name.ToLower().Contains("none") Then
                                    pin.Source = pinSOURCEall.VarAddr
                                    Exit For
                                End If
                            Next pinSOURCEall
EndSources:

                            '******************************************************************************************
                            'Set Master Gain, and link gain
                            If Not pin.MasterGain = Input.MasterGain Then
                                ' Only the imported Input object is changed here. pin.MasterGain
                                ' is never assigned in this routine, so the pin keeps its current
                                ' master gain. CByte throws if that gain is above 255.
                                If Input.MasterGain = 0 Then
                                    'we are changing from a source with no master gain to a source with master gain
                                    Input.m_Input.MasterGain = CByte(pin.MasterGain)
                                End If
                            End If
                            ' This runs after the pin's source has been resolved above but before
                            ' the table, filter and units below are copied from the import.
                            Me.CheckInputLinkGains(pin)

                            '******************************************************************************************
                            'at the moment we will update
                            'the interpolation and gear tables addressed, divider, filter,erro type, uses error, units.
                            pin.Table = Input.Table
                            pin.Filter = Input.Filter
                            pin.ErrorType = Input.ErrorType
                            pin.UseError = Input.UseError
                            pin.Units = Input.Units
                            pin.DefaultValue = Input.DefaultValue

                            '******************************************************************************************
                            'maybe here we set all pins with the same name as those in the config table, as pins set to single automa will not be set correct
                            If Me.HeaderVersion > CShort(5) And (Me.HeaderVersion = CShort(CFG_NONCOMP_FILE_HEADER_VER)) Then
                                pin.AliasName = Input.AliasName
                                pin.AlarmMin = Input.AlarmMin
                                pin.AlarmMax = Input.AlarmMax
                            End If
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(Configureable8Bit) Then

                    '#################################################################################################################################################
                    'Enable/disable any configurable flags
                    Dim Configureable8Bit As Configureable8Bit = CType(Cfg, Configureable8Bit)

                    'now find the configurable in the current list which is not compatible.
                    For Each conf8bit As Configureable8Bit In m_Confs8bit
                        ' The whole m_Configurable value is replaced for the first name match.
                        ' Names that are not in this config are skipped without notice.
                        If conf8bit.Name = Configureable8Bit.Name Then
                            conf8bit.m_Configurable = Configureable8Bit.m_Configurable
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(Configureable16Bit) Then

                    Dim Configureable16Bit As Configureable16Bit = CType(Cfg, Configureable16Bit)

                    'now find the configurable in the current list which is not compatible.
                    For Each conf16bit As Configureable16Bit In m_Confs16bit
                        If conf16bit.Name = Configureable16Bit.Name Then
                            conf16bit.m_Configurable = Configureable16Bit.m_Configurable
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(Configureable32Bit) Then

                    Dim Configureable32Bit As Configureable32Bit = CType(Cfg, Configureable32Bit)

                    'now find the configurable in the current list which is not compatible.
                    For Each conf32bit As Configureable32Bit In m_Confs32bit
                        If conf32bit.Name = Configureable32Bit.Name Then
                            conf32bit.m_Configurable = Configureable32Bit.m_Configurable
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(InterpolationTable) Then

                    Dim InterpTable As InterpolationTable = CType(Cfg, InterpolationTable)

                    'now find the interpolation in the current list which is not compatible.
                    For Each Interp As InterpolationTable In m_InterpTables
                        If Interp.Name = InterpTable.Name Then
                            Interp.m_InterpTable = InterpTable.m_InterpTable
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(GearTable) Then

                    Dim GearTable As GearTable = CType(Cfg, GearTable)

                    'now find the gear in the current list which is not compatible.
                    For Each Gear As GearTable In m_GearTables
                        If Gear.Name = GearTable.Name Then
                            Gear.m_GearTable = GearTable.m_GearTable
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(GearMap) Then

                    Dim GearMap As GearMap = CType(Cfg, GearMap)

                    'now find the gear map in the current list which is not compatible.
                    For Each Map As GearMap In m_GearMaps
                        If Map.Name = GearMap.Name Then
                            Map.m_GearMap = GearMap.m_GearMap
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(_3DMap) Then

                    Dim Map3D As _3DMap = CType(Cfg, _3DMap)

                    'now find the interpolation in the current list which is not compatible.
                    For Each Map As _3DMap In m_3DMaps
                        ' There is no Exit For here, unlike the other tables, so every map with
                        ' this name receives the imported table.
                        If Map.Name = Map3D.Name Then
                            Map.Table = Map3D.Table
                        End If
                    Next

                ElseIf ObjType Is GetType(CANOutput) Then
                    ' CANTxIndex is used directly as a list position rather than matched by name.
                    ' An index outside m_CANOutputs throws, and the Catch below turns that into a
                    ' False return.
                    Dim CANOutput As CANOutput = CType(Cfg, CANOutput)
                    'here what we do is update all the information contained within this object.
                    Me.m_CANOutputs(CANOutput.CANTxIndex).MessageExtended = CANOutput.MessageExtended
                    Me.m_CANOutputs(CANOutput.CANTxIndex).MessageID = CANOutput.MessageID
                    Me.m_CANOutputs(CANOutput.CANTxIndex).MessageName = CANOutput.MessageName
                    Me.m_CANOutputs(CANOutput.CANTxIndex).MessageRate = CANOutput.MessageRate

                    ' Configs with header version 12 or below always get DLC 8, whatever the
                    ' imported value is.
                    If (Me.HeaderVersion <= 12) Then
                        Me.m_CANOutputs(CANOutput.CANTxIndex).DLC = CByte(8)
                    Else
                        Me.m_CANOutputs(CANOutput.CANTxIndex).DLC = CANOutput.DLC
                    End If
                    ' There are ten signal slots, 0 to 9, so every MessageSource and related array
                    ' on both objects must hold at least ten elements.
                    For index As Integer = 0 To 9
                        For Each varsrc As Variable In Me.m_Vars
                            ' The imported address is mapped back to this config through the
                            ' variable's name, taking the first variable with that name. If no
                            ' variable here has the imported address, MessageSource(index) keeps
                            ' its current value rather than the imported one.
                            If varsrc.VarAddr = CANOutput.MessageSource(index) Then
                                For Each varsrcall As Variable In Me.m_Vars
                                    If varsrc.Name = varsrcall.Name Then
                                        Me.m_CANOutputs((CANOutput.CANTxIndex)).MessageSource(index) = varsrcall.VarAddr
                                        Exit For
                                    End If
                                Next
                            End If
                        Next

                        Me.m_CANOutputs(CANOutput.CANTxIndex).MessageSourceSize(index) = CANOutput.MessageSourceSize(index)
                        Me.m_CANOutputs(CANOutput.CANTxIndex).MessageIsBigEndian(index) = CANOutput.MessageIsBigEndian(index)
                        Me.m_CANOutputs(CANOutput.CANTxIndex).MessageLengthBits(index) = CANOutput.MessageLengthBits(index)
                        Me.m_CANOutputs(CANOutput.CANTxIndex).MessageMask(index) = CANOutput.MessageMask(index)
                        Me.m_CANOutputs(CANOutput.CANTxIndex).MessageStartBit(index) = CANOutput.MessageStartBit(index)
                    Next

                ElseIf ObjType Is GetType(StringTable) Then
                    '#################################################################################################################################################
                    'Now do a strings as well.
                    Dim StringTable As StringTable = CType(Cfg, StringTable)
                    'now find the configurable in the current list which is not compatible.
                    For Each stringtbl As StringTable In m_StrTables
                        ' Only the first string table with a matching name is replaced.
                        If stringtbl.Name = StringTable.Name Then
                            stringtbl.m_StringTable = StringTable.m_StringTable
                            Exit For
                        End If
                    Next

                ElseIf ObjType Is GetType(LoggerChannels) Then
                    '#################################################################################################################################################
                    'Now do any logging channels.
                    Dim loggerchan As LoggerChannels = CType(Cfg, LoggerChannels)
                    'now find the configurable in the current list which is not compatible.
                    Me.m_LoggerChans(loggerchan.Indx).m_LoggerChan = loggerchan.m_LoggerChan
                End If
            Next

            ' This runs only after every object has been applied without an exception.
            UpdateConfig(True) 'at end just call a local pack so all values pass through the updated code.

            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

#End Region

End Class
