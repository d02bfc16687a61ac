Imports System.ComponentModel
Imports ZalviRio
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class FlashConfig

	Public Class CalDifference
		Public Type As enumCalDifferenceType
		Public Name As String
		Public OriginalValue As String
		Public NewValue As String
	End Class
	''' <summary>
	''' Builds the list of differences between this calibration and oCalCompare, in the order
	''' Inputs, CAN Rx, CAN Tx, 8/16/32-bit configs, gear tables, interpolation tables, gear maps,
	''' 3D maps, then logger channels. Every m_ list on both objects must be set. If an exception is
	''' thrown, it is logged and the entries gathered up to that point are returned.
	''' </summary>
	Public Function GetListCalDifferences(ByVal oCalCompare As FlashConfig) As List(Of CalDifference)
		'iterate down the list of control variables and get the differences in each and make a list of them.
		Dim oDiffs As New List(Of CalDifference)
		Try
			For Each oInput As Input In m_Inputs
				For Each oInput2 As Input In oCalCompare.m_Inputs

					' Items are paired by Name. An item with no same-named counterpart in
					' oCalCompare produces no entry, and neither does an item found only in
					' oCalCompare.
					If oInput.Name = (oInput2.Name) Then
						' <> compares contents through the class's own operator. Items that differ
						' give an entry with empty Original and New values.
						If oInput <> oInput2 Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Inputs
							oNewDiff.Name = oInput.Name
							oNewDiff.OriginalValue = ("")
							oNewDiff.NewValue = ("")
							oDiffs.Add(oNewDiff)
							' Stops at the first difference, so a duplicated name yields at most
							' one entry per item in this list.
							Exit For
						End If

					End If

				Next
			Next
			Dim iCanInput As Integer
			' CAN setups are paired by index rather than name. Indexes beyond the shorter list are
			' skipped.
			For iCanInput = 0 To m_CANInputs.Count - 1

				If oCalCompare.m_CANInputs.Count > iCanInput Then
					If m_CANInputs(iCanInput) <> oCalCompare.m_CANInputs(iCanInput) Then
						Dim oNewDiff As New CalDifference
						oNewDiff.Type = enumCalDifferenceType.CANReceive
						' D2 pads the one-based index, so index 0 becomes "CAN Rx 01" and index 9
						' becomes "CAN Rx 10".
						oNewDiff.Name = "CAN Rx " & (iCanInput + 1).ToString("D2")
						oNewDiff.OriginalValue = ""
						oNewDiff.NewValue = ""
						oDiffs.Add(oNewDiff)
					End If
				End If
			Next
			For iCanInput = 0 To m_CANOutputs.Count - 1
				If oCalCompare.m_CANOutputs.Count > iCanInput Then
					If m_CANOutputs(iCanInput) <> oCalCompare.m_CANOutputs(iCanInput) Then
						Dim oNewDiff As New CalDifference
						oNewDiff.Type = enumCalDifferenceType.CANTransmit
						oNewDiff.Name = "CAN Tx " & (iCanInput + 1).ToString("D2")
						oNewDiff.OriginalValue = ""
						oNewDiff.NewValue = ""
						oDiffs.Add(oNewDiff)
					End If
				End If

			Next
			For Each o8bitConfig As Configureable8Bit In m_Confs8bit
				For Each o8bitConfig2 As Configureable8Bit In oCalCompare.m_Confs8bit
					If o8bitConfig.Name = o8bitConfig2.Name Then
						' Unlike the table groups, configs are compared by Value, and both values
						' are kept as text for display.
						If o8bitConfig.Value <> o8bitConfig2.Value Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_Conf8Bit
							oNewDiff.Name = o8bitConfig.Name
							oNewDiff.OriginalValue = o8bitConfig.Value
							oNewDiff.NewValue = o8bitConfig2.Value
							oDiffs.Add(oNewDiff)
							Exit For
						End If
					End If

				Next
			Next
			For Each o16bitConfig As Configureable16Bit In m_Confs16bit
				For Each o16bitConfig2 As Configureable16Bit In oCalCompare.m_Confs16bit
					If o16bitConfig.Name = o16bitConfig2.Name Then
						If o16bitConfig.Value <> o16bitConfig2.Value Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_Conf16Bit
							oNewDiff.Name = o16bitConfig.Name
							oNewDiff.OriginalValue = o16bitConfig.Value
							oNewDiff.NewValue = o16bitConfig2.Value
							oDiffs.Add(oNewDiff)
							Exit For
						End If
					End If

				Next
			Next
			For Each o32bitConfig As Configureable32Bit In m_Confs32bit
				For Each o32bitConfig2 As Configureable32Bit In oCalCompare.m_Confs32bit
					If o32bitConfig.Name = o32bitConfig2.Name Then
						If o32bitConfig.Value <> o32bitConfig2.Value Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_Conf32Bit
							oNewDiff.Name = o32bitConfig.Name
							oNewDiff.OriginalValue = o32bitConfig.Value
							oNewDiff.NewValue = o32bitConfig2.Value
							oDiffs.Add(oNewDiff)
							Exit For
						End If
					End If

				Next
			Next
			For Each oGT As GearTable In m_GearTables
				For Each oGT2 As GearTable In oCalCompare.m_GearTables
					If oGT.Name = oGT2.Name Then
						If oGT <> oGT2 Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_GearTable
							oNewDiff.Name = oGT.Name
							oNewDiff.OriginalValue = ("")
							oNewDiff.NewValue = ("")
							oDiffs.Add(oNewDiff)
							Exit For
						End If

					End If

				Next
			Next
			For Each oIT As InterpolationTable In m_InterpTables
				For Each oIT2 As InterpolationTable In oCalCompare.m_InterpTables
					If oIT.Name = oIT2.Name Then
						If oIT <> oIT2 Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_Interp
							oNewDiff.Name = oIT.Name
							oNewDiff.OriginalValue = ("")
							oNewDiff.NewValue = ("")
							oDiffs.Add(oNewDiff)
							Exit For
						End If

					End If

				Next
			Next
			For Each oGM As GearMap In m_GearMaps
				For Each oGM2 As GearMap In oCalCompare.m_GearMaps
					If oGM.Name = oGM2.Name Then
						If oGM <> oGM2 Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_GearMap
							oNewDiff.Name = oGM.Name
							oNewDiff.OriginalValue = ("")
							oNewDiff.NewValue = ("")
							oDiffs.Add(oNewDiff)
							Exit For
						End If

					End If

				Next
			Next
			For Each o3DM As _3DMap In m_3DMaps
				For Each o3DM2 As _3DMap In oCalCompare.m_3DMaps
					If o3DM.Name = o3DM2.Name Then
						If o3DM <> o3DM2 Then
							Dim oNewDiff As New CalDifference
							oNewDiff.Type = enumCalDifferenceType.Calibration_3DMap
							oNewDiff.Name = o3DM.Name
							oNewDiff.OriginalValue = ("")
							oNewDiff.NewValue = ("")
							oDiffs.Add(oNewDiff)
							Exit For
						End If

					End If

				Next
			Next
			' Logger channels are paired by index, like the CAN lists. For example, index 4 is
			' shown as "Channel 05".
			For iChan As Integer = 0 To m_LoggerChans.Count - 1
				If oCalCompare.m_LoggerChans.Count > iChan Then
					If m_LoggerChans(iChan) <> oCalCompare.m_LoggerChans(iChan) Then
						Dim oNewDiff As New CalDifference
						oNewDiff.Type = enumCalDifferenceType.LoggerChannels
						oNewDiff.Name = "Channel " & (iChan + 1).ToString("D2")
						oNewDiff.OriginalValue = ""
						oNewDiff.NewValue = ""
						oDiffs.Add(oNewDiff)
					End If
				End If
			Next
		Catch ex As Exception
			DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
		End Try

		Return oDiffs
	End Function
	''' <summary>
	''' One saved calibration snapshot, with the raw calibration bytes and who saved it, where and
	''' when.
	''' </summary>
	Public Class SaveConfigHistoryEntry
		Public DateTimeOffset As DateTimeOffset
		Public Description As String
		Public UserName As String
		Public MachineName As String
		Public CalibrationData As Byte()
		''' <summary>Appends one byte to CalibrationData, as a history file is read back.</summary>
		Public Sub AddCalHistoryDataItem(ByVal Item As Byte)
			If CalibrationData Is Nothing Then CalibrationData = New Byte() {}
			ReDim Preserve CalibrationData(CalibrationData.Length)
			CalibrationData(CalibrationData.Length - 1) = Item
		End Sub
	End Class

    ''' <summary>
    ''' The values follow the order in which GetListCalDifferences appends each group.
    ''' </summary>
    Public Enum enumCalDifferenceType As Integer
        Inputs = 0
        CANReceive = 1
        CANTransmit = 2
        Calibration_Conf8Bit = 3
        Calibration_Conf16Bit = 4
        Calibration_Conf32Bit = 5
        Calibration_GearTable = 6
        Calibration_Interp = 7
        Calibration_GearMap = 8
        Calibration_3DMap = 9
        LoggerChannels = 10
    End Enum
    ''' <summary>
    ''' Immutable once constructed. Offset and Value are each limited to 0 to 65535.
    ''' </summary>
    Public Class ConfigChangedEventArgs : Inherits EventArgs
		Private m_Offset As UInt16
		Private m_Value As UInt16
		Private m_Done As Boolean
		Public Sub New(ByVal Offset As UInt16, ByVal Value As UInt16, Optional ByVal Done As Boolean = False)
			m_Offset = Offset
			m_Value = Value
			m_Done = Done
		End Sub
		Public ReadOnly Property Offset As UInt16
			Get
				Return m_Offset
			End Get
		End Property
		Public ReadOnly Property Value As UInt16
			Get
				Return m_Value
			End Get
		End Property
		Public ReadOnly Property Done As Boolean
			Get
				Return m_Done
			End Get
		End Property
	End Class

	Public Delegate Sub ConfigChangedEventHandler(ByVal sender As Object, ByVal e As ConfigChangedEventArgs)

	''' <summary>
	''' Reports progress as a percentage.
	''' </summary>
	Public Delegate Sub ConfigUpdateEventHandler(ByVal Percent As Integer)
	''' <summary>
	''' Pack:=1 removes padding, so the fields sit back to back: 16+6+2+1+1+2+4+4+16 = 52 bytes.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
	Public Structure VariableBase_t
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Description As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=6)> Public Units As String
		Public Type As UInt16 ' 0 In, 1 TempStore_16bit, 2 TempStore_32Bit
		Public InputLink As Byte ' //used when type = 0 = ADC 3.3v, 1 = ADC 5v
		''' <summary>
		''' Bits are tested with a mask. For example, Flags And &amp;H1 is nonzero for a signed
		''' value, and Flags And &amp;H80 is nonzero when the input is invalid.
		''' </summary>
		Public Flags As Byte ' //Bit0 = Signed Value
		''//TextFieldW - Bit3 = Warning LED Enable, when set a LED will light when value is outside the Min and Max range specified for this input as the device has a Warning LED this flag lets you define inputs / outputs to turn on the warning LED
		''//Bit 4 = Visibility bit0  //when set the field is visable without entering password.
		''//Bit 5 = Visibility bit1
		''//Bit 6 = Manual Override Enable
		''//Bit 7 = Input Invalid - As this is what the Device uses we can store a flag here for whether this value has been obtained yet so tTempStoreTable32Bit.[0] is as default
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Public NUFAY() As Byte
		Public Gain As Single
		Public Offset As Single
		''' <summary>
		''' TabGroups must hold exactly 8 entries, which take 16 bytes.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public TabGroups() As UInt16 ' each element represent a group it is part of
	End Structure
#Region "CFG file stuff - Not required but will give us a text format that is human readable and easier to compare for external use or to be used as a source for other apps to build new cals with"
	''' <summary>
	''' Pack:=1 makes the header 128 bytes. That is six 12-byte strings (72), two version bytes,
	''' HeaderVersion (2), 22 count fields (44), Spare (4), Flags, MaxOutputs and CfgCheckSum (4).
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
	Public Structure Header_t
		''' <summary>
		''' Each text field is a fixed 12-byte ANSI area, so longer strings do not fit.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public CompanyName As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public ProductName As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public SerialNum As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public ConfigName As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public BuildDate As String
		<MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public BuildTime As String
		Public VersionMajor As Byte
		Public VersionMinor As Byte
		Public HeaderVersion As UInt16
		''' <summary>
		''' ConfigSize is a size, but the other fields through ThreeDMapSize are element counts as
		''' given by the device.
		''' </summary>
		Public ConfigSize As UInt16    ' = sizeof(Config_t),
		Public CANInputNum As UInt16   ' = sizeof(tDefaultConfigs) / sizeof(CANIn_t),
		Public TabsSize As UInt16      ' = sizeof(tDefaultSaveStates) / sizeof(UInt16),
		Public GroupsSize As UInt16    ' = sizeof(tGroups) / sizeof(Group_t),
		Public SourceSize As UInt16    ' = sizeof(tDefaultSources) / sizeof(Source_t),
		Public InputLinkSize As UInt16 ' = 5, //sizeof(tInLinks) / sizeof(tInLinks[0]), //Aux Bank1 is 2 from each ADC
		Public Variable8bitSize As UInt16         ' = sizeof(tTempStore8bit) / sizeof(TempStore8_t),
		Public Variable16bitSize As UInt16        ' = sizeof(tTempStore16bit) / sizeof(TempStore16_t),
		Public Variable32bitSize As UInt16        ' = sizeof(tTempStore32bit) / sizeof(TempStore32_t),
		Public Config8bitSize As UInt16           ' = sizeof(tConfigs8bit) / sizeof(Configs8bit_t),
		Public Config16bitSize As UInt16          ' = sizeof(tConfigs16bit) / sizeof(Configs16bit_t),
		Public Config32bitSize As UInt16          ' = sizeof(tConfigs32bit) / sizeof(Configs32bit_t),
		Public ConfigFloatSize As UInt16          ' = sizeof(tConfigs32bit) / sizeof(ConfigsFloat_t),
		Public GearTableSize As UInt16            ' = sizeof(tGearTables) / sizeof(GearTable_t),
		Public InterpTableSize As UInt16          ' = sizeof(tInterpTableFloat) / sizeof(InterpTable_t),
		Public CanOutputNum As UInt16             ' = sizeof(tCANOutputs) / sizeof(CANOut_t),
		Public StringTableSize As UInt16          ' = MAX_STRING_TABS,//(sizeof(tStringTable) / 128)
		Public BitFieldsSize As UInt16            ' = sizeof(tBitFields) / sizeof(BitField_t),//needs dev study for bit usage
		Public LoggerChanSize As UInt16           ' = sizeof(tLoggerChannels) / sizeof(LoggerChan_t), //default number of channels
		Public FunctionTestSize As UInt16         ' = (sizeof(tTestFunction) / sizeof(TestFunction_t)),
		Public GearMapSize As UInt16              ' = (sizeof(tTempStoreGearMaps) / sizeof(TempStoreGearMap_t)),
		Public ThreeDMapSize As UInt16            ' = (sizeof(tThreeDMaps) / sizeof(ThreeDMap_t))
		''' <summary>
		''' Spare must hold exactly 2 entries to keep the header at 128 bytes.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Public Spare() As UInt16
		''' <summary>
		''' Bit 0 gives the byte order the device used for the multi-byte fields.
		''' </summary>
		Public Flags As Byte                      ' // Bit 0: 0 if big endian, 1 if little endian
		Public MaxOutputs As Byte                 ' // 8 or 16
		Public CfgCheckSum As UInt16              ' // to check if have duplicate cfg that can be equal
	End Structure

#End Region
End Class
