' Turns the FlashConfig model into the controller's calibration byte image, moves that image to
' and from disk, and keeps an XML history of calibration changes. UpdateConfig rebuilds the image
' section by section in the header's order, then compares it with the previous image word by word
' and raises change events; SaveConfig calls it and waits for the Updating flag to clear before
' writing the file. LoadConfigFromFile only reads raw bytes and marks the object offline.
' SaveConfigChangeToHistoryFile and AddHistoryItem append timestamped entries to an XML history
' file, and GetLastSavedCalibration reads the newest entry back. The methods share m_CfgBytes,
' m_Hdr, the Offline and Updating flags, and an m_oXMLAccess that is created on first use.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ZalviRio
''' <summary>
''' The all singing all dancing file that has all of the all the records needed to call the unit all bases covered :D
''' </summary>
''' <remarks></remarks>
Partial Public Class FlashConfig

#Region "Public Variables"
    'This block is used to store/load the whole structure


#End Region

#Region "Privates"



#End Region

#Region "Events"
#End Region

#Region "Outgoing Config"

    ''' <summary>
    ''' Builds a new image in a local buffer and assigns it to m_CfgBytes only at the end. Until
    ''' then, comparison and history can still see the previous image, and on any exception
    ''' m_CfgBytes stays as it was and False is returned. Progress events count one step per record
    ''' written, plus one for the tail copy or trim and one for the checksum.
    ''' </summary>
    Public Function UpdateConfig(bSaveChangeToHistory As Boolean) As Boolean

        Try
            Dim bNew As Boolean = False
            Dim btNewCfgBytes() As Byte
            ' An existing image fixes the output length, so any bytes past the serialized sections
            ' can be carried over from it later.
            If Not m_CfgBytes Is Nothing Then
                ReDim btNewCfgBytes(m_CfgBytes.Length - 1)
            Else
                bNew = True
                ' With no previous image, the buffer gets 100001 bytes of room and is trimmed to
                ' the bytes actually written once every section is in place.
                ReDim btNewCfgBytes(100000)
            End If

            Dim ipos As Integer = 0
            CheckMagicGain()

            'Header
            'Marshal it over into bytes - then write them over in the byte array
            Dim pHeaderbuffer As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(m_Hdr))
            ' Fixed-layout structures are marshalled to unmanaged memory and copied back out as
            ' raw bytes, so their on-wire layout follows their marshalling attributes. The same
            ' pattern repeats for tabs, groups, inputs, 8-bit and float configurables, CAN
            ' messages and string tables.
            Dim btHeaderBytes(Marshal.SizeOf(m_Hdr) - 1) As Byte
            Marshal.StructureToPtr(m_Hdr, pHeaderbuffer, False)
            Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_Hdr))
            Marshal.FreeHGlobal(pHeaderbuffer)

            Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
            ipos += btHeaderBytes.Length

            ' Sections written through ToByteArray receive ipos and the header version, and this
            ' method does not advance ipos for them itself.
            CalibrationNotes.ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)

            Dim iProgress As Integer = 0

            ' Record counts come from m_Hdr, not from the collections, so each collection must
            ' hold at least as many items as its header count says. The sections follow one
            ' another with no gaps, in exactly this order.
            For i = 0 To m_Hdr.TabsSize - 1

                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_TabsCol(i).m_Tab))
                ReDim btHeaderBytes(Marshal.SizeOf(m_TabsCol(i).m_Tab) - 1)
                Marshal.StructureToPtr(m_TabsCol(i).m_Tab, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_TabsCol(i).m_Tab))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.GroupsSize - 1
                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_Groups(i).m_Group))
                ReDim btHeaderBytes(Marshal.SizeOf(m_Groups(i).m_Group) - 1)
                Marshal.StructureToPtr(m_Groups(i).m_Group, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_Groups(i).m_Group))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.SourceSize - 1

                m_Sources(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)

            Next

            For i = 0 To m_Hdr.InputLinkSize - 1


                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_Inputs(i).m_Input))
                ReDim btHeaderBytes(Marshal.SizeOf(m_Inputs(i).m_Input) - 1)
                Marshal.StructureToPtr(m_Inputs(i).m_Input, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_Inputs(i).m_Input))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)

            Next

            ' Variables are the one section driven by the collection itself rather than by a
            ' header count, so every item in m_Vars is written.
            For Each oVariable In m_Vars
                oVariable.ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.Config8bitSize - 1
                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_Confs8bit(i).m_Configurable))
                ReDim btHeaderBytes(Marshal.SizeOf(m_Confs8bit(i).m_Configurable) - 1)
                Marshal.StructureToPtr(m_Confs8bit(i).m_Configurable, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_Confs8bit(i).m_Configurable))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.Config16bitSize - 1

                m_Confs16bit(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.Config32bitSize - 1

                m_Confs32bit(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.ConfigFloatSize - 1
                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_ConfsFloat(i).m_Configurable))
                ReDim btHeaderBytes(Marshal.SizeOf(m_ConfsFloat(i).m_Configurable) - 1)
                Marshal.StructureToPtr(m_ConfsFloat(i).m_Configurable, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_ConfsFloat(i).m_Configurable))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.GearTableSize - 1

                m_GearTables(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.InterpTableSize - 1

                m_InterpTables(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.CANInputNum - 1


                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_CANInputs(i).m_CANInput))
                ReDim btHeaderBytes(Marshal.SizeOf(m_CANInputs(i).m_CANInput) - 1)
                Marshal.StructureToPtr(m_CANInputs(i).m_CANInput, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_CANInputs(i).m_CANInput))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)

            Next

            For i = 0 To m_Hdr.CanOutputNum - 1


                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_CANOutputs(i).m_CANOuput))
                ReDim btHeaderBytes(Marshal.SizeOf(m_CANOutputs(i).m_CANOuput) - 1)
                Marshal.StructureToPtr(m_CANOutputs(i).m_CANOuput, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_CANOutputs(i).m_CANOuput))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)

            Next

            For i = 0 To m_Hdr.StringTableSize - 1


                pHeaderbuffer = Marshal.AllocHGlobal(Marshal.SizeOf(m_StrTables(i).m_StringTable))
                ReDim btHeaderBytes(Marshal.SizeOf(m_StrTables(i).m_StringTable) - 1)
                Marshal.StructureToPtr(m_StrTables(i).m_StringTable, pHeaderbuffer, False)
                Marshal.Copy(pHeaderbuffer, btHeaderBytes, 0, Marshal.SizeOf(m_StrTables(i).m_StringTable))
                Marshal.FreeHGlobal(pHeaderbuffer)

                Buffer.BlockCopy(btHeaderBytes, 0, btNewCfgBytes, ipos, btHeaderBytes.Length)
                ipos += btHeaderBytes.Length
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.BitFieldsSize - 1
                m_BitFields(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next


            For i = 0 To m_Hdr.LoggerChanSize - 1
                m_LoggerChans(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.FunctionTestSize - 1
                m_FunctionTest(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.GearMapSize - 1
                m_GearMaps(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            For i = 0 To m_Hdr.ThreeDMapSize - 1
                m_3DMaps(i).ToByteArray(btNewCfgBytes, ipos, m_Hdr.HeaderVersion)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            Next

            ' When updating an existing image, bytes from ipos to the end are copied from the old
            ' image unchanged. For example, with a 5000-byte image and ipos at 4200, the last 800
            ' bytes are kept.
            If Not bNew Then
                If ipos <> btNewCfgBytes.Length Then
                    Buffer.BlockCopy(m_CfgBytes, ipos, btNewCfgBytes, ipos, btNewCfgBytes.Length - ipos)
                    iProgress += 1
                    RaiseEvent ConfigUpdate(iProgress)
                End If
            Else
                ' ReDim Preserve with ipos - 1 leaves exactly ipos bytes. For example, if 4200
                ' bytes were written, the new image is 4200 bytes long.
                ReDim Preserve btNewCfgBytes(ipos - 1)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            End If

            ' For header version 7 and later, the checksum is taken over the finished buffer after
            ' the tail copy or trim, so it sees the final length. Two bytes of its BitConverter
            ' form go at offset 126. Because this happens before the comparison below, a changed
            ' checksum is reported like any other change.
            If m_Hdr.HeaderVersion >= 7 Then
                Buffer.BlockCopy(BitConverter.GetBytes(GetConfigChecksum(btNewCfgBytes)), 0, btNewCfgBytes, 126, 2)
                iProgress += 1
                RaiseEvent ConfigUpdate(iProgress)
            End If

            ' Online, each 16-bit word that differs from the old image raises a change event
            ' carrying its byte offset and new value, and sets m_Updating. With an odd length, the
            ' last byte is not compared: a 7-byte image checks the words at offsets 0, 2 and 4
            ' only.
            If Not Offline Then
                For i = 0 To btNewCfgBytes.Length \ 2 - 1
                    If Not BitConverter.ToUInt16(btNewCfgBytes, i * 2) = BitConverter.ToUInt16(m_CfgBytes, i * 2) Then
                        OnConfigChanged(New ConfigChangedEventArgs(i * 2, BitConverter.ToUInt16(btNewCfgBytes, i * 2)))
                        m_Updating = True
                    End If
                Next
                ' A final event with offset 0, value 0 and the completion flag marks the end of
                ' the comparison pass, even when no word differed.
                OnConfigChanged(New ConfigChangedEventArgs(0, 0, True)) 'for every byte stream check mark the comparison as complete

            Else
                ' Offline there is no previous device image to compare against, so only the
                ' updating flag and the completion event are raised.
                m_Updating = True
                OnConfigChanged(New ConfigChangedEventArgs(0, 0, True))
            End If

            ' History is written only when asked for and only online. The old image is copied and
            ' loaded into a separate FlashConfig, so the differences are measured between the old
            ' image and this object's current state.
            If bSaveChangeToHistory AndAlso m_Offline = False Then

                Dim btCompareConf() As Byte = m_CfgBytes.ToArray
                Dim bAssigned As Boolean = False
                Dim oFlashConfig As New FlashConfig(btCompareConf, bAssigned, m_Parent)
                Dim oDifferences As List(Of CalDifference) = oFlashConfig.GetListCalDifferences(Me)
                ' Count is used as a condition, so zero means no entry. Only a single difference
                ' produces an entry; two or more differences in one update write nothing to
                ' history.
                If oDifferences.Count Then

                    If oDifferences.Count = 1 Then
                        Dim oDifference As CalDifference = oDifferences(0)
                        Dim strDescription As String = ""

                        Select Case oDifference.Type
                            Case enumCalDifferenceType.Inputs
                                strDescription = String.Format("Input configuration item: {0} changed", oDifference.Name)
                            Case enumCalDifferenceType.CANReceive
                                strDescription = String.Format("Can Recieve message: {0} changed", oDifference.Name)
                            Case enumCalDifferenceType.CANTransmit
                                strDescription = String.Format("CAN Transmit message: {0} changed", oDifference.Name)
                            ' The 8-bit and 16-bit calibration items are the only types whose
                            ' description includes the old and new values.
                            Case enumCalDifferenceType.Calibration_Conf8Bit, enumCalDifferenceType.Calibration_Conf16Bit
                                strDescription = String.Format("Calibration item: {0} changed from {1} to {2} ", oDifference.Name, oDifference.OriginalValue, oDifference.NewValue)
                            Case enumCalDifferenceType.Calibration_GearTable
                                strDescription = String.Format("Gear Table item: {0} changed", oDifference.Name)
                            Case enumCalDifferenceType.Calibration_Interp
                                strDescription = String.Format("Interp Table item: {0} changed", oDifference.Name)
                            Case enumCalDifferenceType.Calibration_GearMap
                                strDescription = String.Format("Gear Map item: {0} changed", oDifference.Name)
                            Case enumCalDifferenceType.Calibration_3DMap
                                strDescription = String.Format("3D Map item: {0} changed", oDifference.Name)
                            Case enumCalDifferenceType.LoggerChannels
                                strDescription = String.Format("Logger Channel item: {0} changed", oDifference.Name)
                            ' Types not listed here, including 32-bit and float calibration items,
                            ' fall through to a generic description.
                            Case Else
                                strDescription = "Calibration change of unknown type"
                        End Select

                        Dim oConfigHistoryEntry As New SaveConfigHistoryEntry
                        oConfigHistoryEntry.DateTimeOffset = Now
                        oConfigHistoryEntry.Description = strDescription
                        oConfigHistoryEntry.UserName = Environment.UserName
                        oConfigHistoryEntry.MachineName = Net.Dns.GetHostName()
                        ' The stored data is the newly built image, including the checksum written
                        ' above.
                        oConfigHistoryEntry.CalibrationData = btNewCfgBytes

                        SaveConfigChangeToHistoryFile(oConfigHistoryEntry)

                    End If

                End If
            End If
            m_CfgBytes = btNewCfgBytes
            Return True
        Catch ex As Exception
            ' Exceptions are logged and turned into a False result rather than rethrown.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the current image to FileName, naming the configuration after the file. Any failure
    ''' is logged and rethrown wrapped as "Configuration save failed".
    ''' </summary>
    Public Function SaveConfig(FileName As String) As Boolean

        Dim stream As FileStream = Nothing
        Try

            Dim strFileName As String = System.IO.Path.GetFileNameWithoutExtension(FileName)
            ' The configuration name keeps at most 15 characters of the file name without
            ' extension. For example, "WetWeatherSetupRevB" is stored as "WetWeatherSetup".
            If strFileName.Length > 15 Then strFileName = strFileName.Substring(0, 15) 'clip to 15 charactors
            m_Hdr.ConfigName = strFileName

            ' The image is rebuilt without a history entry, so saving to disk never adds to the
            ' calibration history.
            If Not UpdateConfig(False) Then Throw New Exception("Configuration update failed")

            ' When live and online, changes raised by UpdateConfig are still being applied, so the
            ' file is written only once Updating clears. Application.DoEvents keeps messages
            ' flowing so the flag can be cleared while this loop spins.
            If m_Live AndAlso Not Offline Then

                'wait for the config to finish being updated before saving it - timeout after 2 seconds
                If HeaderVersion < 14 Then
                    ' Before header version 14, the wait is limited to 2000 ms measured with
                    ' Environment.TickCount, after which the save fails with "Send Timed out".
                    Dim iTimeout As Long = Environment.TickCount + 2000
                    While (Updating)
                        If iTimeout < Environment.TickCount Then Throw New Exception("Send Timed out")
                        Application.DoEvents()
                    End While

                Else
                    ' From header version 14 on, there is no time limit, and the loop runs until
                    ' Updating becomes False.
                    While Updating
                        Application.DoEvents()
                    End While
                End If
            End If

            ' FileMode.Create replaces an existing file of the same name, so the file holds only
            ' the current image.
            stream = New FileStream(FileName, FileMode.Create)
            stream.Write(m_CfgBytes, 0, m_CfgBytes.Length)
            stream.Close()
            Return True

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Throw New Exception("Configuration save failed", ex)
        Finally
            If Not stream Is Nothing Then stream.Close()

        End Try

    End Function

#End Region

#Region "Ingoing Config"

    ''' <summary>
    ''' Reads the whole file into DataArra without parsing it, and marks this object offline. It
    ''' returns True on success; on failure it logs and throws, so it never returns False from an
    ''' error.
    ''' </summary>
    Public Function LoadConfigFromFile(FileName As String, ByRef DataArra As Byte()) As Boolean


        Dim stream As FileStream = Nothing
        Dim result As Boolean = False
        Try
            stream = New FileStream(FileName, FileMode.Open, FileAccess.Read)
            ' The array is sized to the file length; an empty file gives a zero-length array.
            ReDim DataArra(stream.Length - 1)
            stream.Read(DataArra, 0, DataArra.Length)
            ' Offline is set only after a successful read, so a failed load leaves the flag
            ' unchanged.
            Offline = True
            result = True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Throw New Exception("Configuration load failed", ex)
        Finally
            If Not stream Is Nothing Then stream.Close()
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Appends one entry to the calibration history XML file, creating the directory and the
    ''' document if they are missing. Errors are logged and not rethrown, so a history failure does
    ''' not stop the caller.
    ''' </summary>
    Public Sub SaveConfigChangeToHistoryFile(ByVal oSaveConfigHistoryEntry As SaveConfigHistoryEntry)
        Try

            Dim strFile As String = ""

            ' The file name part is checked for characters the file system rejects. The logged
            ' message links such characters to the controller's serial number or product name.
            Dim strPath As String = GetSaveHistoryFilePath(strFile)

            Dim bbadFilechar As Boolean = False
            For Each xChar As Char In System.IO.Path.GetInvalidFileNameChars()
                If strFile.Contains(xChar) Then bbadFilechar = True
            Next

            If Not bbadFilechar Then

                Dim oFileInfo As New IO.FileInfo(strPath)

                Dim strDirectory As String = oFileInfo.DirectoryName

                If Not IO.Directory.Exists(strDirectory) Then
                    IO.Directory.CreateDirectory(strDirectory)
                End If

                ' The XMLAccess helper is created on first use and then reused by this method and
                ' by GetLastSavedCalibration.
                If m_oXMLAccess Is Nothing Then
                    m_oXMLAccess = New XMLAccess("Ixbedor_iFace_Calibration_History")
                End If

                Dim enumAccessResult As XMLAccess.enumXMLAccessResult

                'does this document exist?
                If Not m_oXMLAccess.CheckXMLDocumentExists(strPath) Then
                    ' A new document is created and closed straight away, so the access check
                    ' below treats it like any existing file.
                    m_oXMLAccess.CreateXMLDocument(strPath, enumAccessResult)
                    m_oXMLAccess.CloseXMLDocument(strPath)
                End If

                'do we have access to the document?
                If m_oXMLAccess.CheckXMLAccess(strPath, enumAccessResult) Then

                    ' The document stays open from here until CloseXMLDocument, and the entry is
                    ' added and saved while it is open.
                    Dim oHistoryXMLDoc As Xml.XmlDocument = m_oXMLAccess.OpenXMLDocument(strPath)

                    AddHistoryItem(oHistoryXMLDoc, oSaveConfigHistoryEntry)

                    m_oXMLAccess.SaveXMLDocument(strPath, oHistoryXMLDoc)

                    m_oXMLAccess.CloseXMLDocument(strPath)

                End If

            Else
                DebugLog.Instance.LogEvent(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, _
                                           "SaveConfigChangeToHistoryFile", _
                                           "Calibration history cannot be accessed due to the controller having either an invalid serial number or product name")

            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try


    End Sub

    ''' <summary>
    ''' Records an entry under a new location named from its UTC timestamp, and appends that name to
    ''' the HistoryList array that GetLastSavedCalibration reads.
    ''' </summary>
    Private Sub AddHistoryItem(oXMLDocument As Xml.XmlDocument, oSaveConfigHistoryEntry As SaveConfigHistoryEntry)

        ' The timestamp uses fixed-width, zero-padded fields down to milliseconds, so sorting
        ' names as text also sorts them by time. Two entries in the same millisecond would get the
        ' same name.
        Dim strLocationName As String = String.Format("Conf-{0}", oSaveConfigHistoryEntry.DateTimeOffset.ToUniversalTime.ToString("yyyy-MM-dd-HH-mm-ss-fff"))

        'we need to add this location name the the history list
        'read in all items from history list
        Dim strItems() As String
        ' A missing list starts with one element. Otherwise ReDim Preserve to the old length adds
        ' one slot: a list of 3 names becomes 4, with the new name at index 3.
        strItems = m_oXMLAccess.ReadArray_1D(oXMLDocument, "HistoryList")
        If strItems Is Nothing Then
            ReDim strItems(0)
            strItems(0) = strLocationName
        Else
            ReDim Preserve strItems(strItems.Length)
            strItems(strItems.Length - 1) = strLocationName

        End If
        m_oXMLAccess.WriteArray_1D(oXMLDocument, "HistoryList", strItems)

        ' The history list is updated before the new location is added, and the entry's values are
        ' written under that location name.
        m_oXMLAccess.AddLocation(oXMLDocument, strLocationName)

        'Add Location - it so easy to read i'll do it here

        Dim strDate As String = oSaveConfigHistoryEntry.DateTimeOffset.ToString("yyyy/MM/dd HH:mm:ss:fff")
        ' The local offset is stored as hours:minutes:seconds without padding. A +5:30 offset
        ' gives "5:30:0", and a -3:30 offset gives "-3:-30:0", because each TimeSpan component
        ' keeps its sign.
        Dim strTimeZone As String = String.Format("{0}:{1}:{2}",
                                                oSaveConfigHistoryEntry.DateTimeOffset.Offset.Hours,
                                                oSaveConfigHistoryEntry.DateTimeOffset.Offset.Minutes,
                                                oSaveConfigHistoryEntry.DateTimeOffset.Offset.Seconds)
        ' The date written here is local time under the entry's own offset, while the location
        ' name above uses UTC.
        m_oXMLAccess.WriteValue(oXMLDocument, String.Format("{0}.LocalDateTime", strLocationName), strDate)
        m_oXMLAccess.WriteValue(oXMLDocument, String.Format("{0}.LocalTimeZone", strLocationName), strTimeZone)
        m_oXMLAccess.WriteValue(oXMLDocument, String.Format("{0}.Description", strLocationName), oSaveConfigHistoryEntry.Description)
        m_oXMLAccess.WriteValue(oXMLDocument, String.Format("{0}.UserName", strLocationName), oSaveConfigHistoryEntry.UserName)
        m_oXMLAccess.WriteValue(oXMLDocument, String.Format("{0}.PCName", strLocationName), oSaveConfigHistoryEntry.MachineName)

        ' One hexadecimal item per byte, as ReadCalibrationHistory reads them back.
        Dim strConfigData() As String = Array.ConvertAll(oSaveConfigHistoryEntry.CalibrationData, Function(b) b.ToString("X2"))

        ' Each byte becomes a two-digit uppercase hex string; for example, byte 10 is stored as
        ' "0A".
        m_oXMLAccess.WriteArray_1D(oXMLDocument, String.Format("{0}.CalibrationData", strLocationName), strConfigData)

    End Sub

    ''' <summary>
    ''' Returns the newest history entry, or Nothing when the file name is rejected, the file cannot
    ''' be accessed, or the file has no HistoryList. This method never creates the file.
    ''' </summary>
    Public Function GetLastSavedCalibration() As SaveConfigHistoryEntry


        Dim oSaveConfigHistoryEntry As SaveConfigHistoryEntry = Nothing

        'Loads the conf

        Dim strFile As String = ""

        ' The path and file name check works the same way as in SaveConfigChangeToHistoryFile, so
        ' both methods use the same file.
        Dim strPath As String = GetSaveHistoryFilePath(strFile)

        Dim bbadFilechar As Boolean = False
        For Each xChar As Char In System.IO.Path.GetInvalidFileNameChars()
            If strFile.Contains(xChar) Then bbadFilechar = True
        Next

        If Not bbadFilechar Then

            If m_oXMLAccess Is Nothing Then
                m_oXMLAccess = New XMLAccess("Ixbedor_iFace_Calibration_History")
            End If

            Dim enumResult As XMLAccess.enumXMLAccessResult

            ' No document is created here; a missing or inaccessible file leaves the result as
            ' Nothing.
            If m_oXMLAccess.CheckXMLAccess(strPath, enumResult) Then

                'we should be able to read this file
                Dim oXMLDocument As Xml.XmlDocument = m_oXMLAccess.OpenXMLDocument(strPath)

                'read in all items from history list
                Dim strItems() As String
                strItems = m_oXMLAccess.ReadArray_1D(oXMLDocument, "HistoryList")
                If Not strItems Is Nothing Then

                    'go through Items and find the most recent one
                    Dim strSortedList As New SortedList(Of String, String)
                    ' Names are used as keys, so a duplicate name in HistoryList makes Add throw.
                    ' With no Try in this method, that exception reaches the caller.
                    For Each strItem As String In strItems
                        strSortedList.Add(strItem, strItem)
                    Next

                    ' The last key in sorted order is the latest entry, because the names are
                    ' zero-padded UTC timestamps.
                    Dim strLatestItem As String = strSortedList.Last.Value
                    oSaveConfigHistoryEntry = ReadCalibrationHistory(oXMLDocument, strLatestItem)

                End If

                m_oXMLAccess.CloseXMLDocument(strPath)

            End If

        Else
            DebugLog.Instance.LogEvent(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, _
                                           "GetLastSavedCalibration", _
                                           "Calibration history cannot be accessed due to the controller having either an invalid serial number or product name")

        End If

        ' The document is closed before returning whenever it was opened, whether or not an entry
        ' was found.
        Return oSaveConfigHistoryEntry


    End Function

#End Region

End Class
