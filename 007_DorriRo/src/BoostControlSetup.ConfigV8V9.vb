' Defines byte-exact layouts for two versions of a configuration record, and a class that turns a
' block of 16-bit words into display strings for a set of stored statistics. Both Config
' structures are byte-packed, so each field sits at the offset given by the sizes of the fields
' before it. Callers of OBDS first fill OBDSWords and then call UpdateOBDS. The read-only
' properties format whatever was last unpacked, or zeros if UpdateOBDS has not run yet.
Imports ConfigText
Imports FirmwareReader
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports LiveNotes
Imports Multimedia
Imports IxbedorCAN3

Partial Public Class BoostControlSetup
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Delegate type for a handler that takes one CAN message and a 32-bit time value.
    ''' </summary>
    Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As CalnoLin.iFaceCANMsg, ByVal CANTime As UInt32)

    Partial Private Class Config
        ''' <summary>
        ''' Pack:=1 stops the marshaller from inserting padding, so the structure size is the plain
        ''' sum of its fields: 274 bytes, or 137 words.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Private Structure ConfigV8_t
            Dim ConfigKey As UInt16
            Dim PWMFrequency As UInt16
            Dim PWMPreScaler As UInt16
            ''' <summary>
            ''' Stored inline as 22 Int16 values (44 bytes) rather than as an array reference.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim ValveDutyIn() As System.Int16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim ValveDutyOut() As System.Int16
            Dim ADC0FilterGain As UInt16
            Dim ADC1FilterGain As UInt16
            Dim ADC2FilterGain As UInt16
            Dim ADC3FilterGain As UInt16
            Dim ADC4FilterGain As UInt16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim InputPWM() As System.Int16
            Dim Spare1 As UInt16
            Dim Spare2 As UInt16

            Dim CANTx1 As UInt16
            Dim CANTx2 As UInt16
            Dim CANConfigTx As UInt16
            Dim CANConfigRx As UInt16
            Dim SerialNum As UInt16

            ''' <summary>
            ''' The two bytes fill exactly one 16-bit word, so every later field stays on an even
            ''' byte offset.
            ''' </summary>
            Dim CANWord As Byte
            Dim Padding As Byte

            Dim ADC1RawMin As Int16
            Dim ADC1RawMax As Int16
            Dim ADC1ScaledMin As Int16
            Dim ADC1ScaledMax As Int16
            Dim ADC1AllowNeg As UInt16

            Dim ADC2RawMin As Int16
            Dim ADC2RawMax As Int16
            Dim ADC2ScaledMin As Int16
            Dim ADC2ScaledMax As Int16
            Dim ADC2AllowNeg As UInt16

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim VBattAdjustment() As Int16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim ValveAutoMap() As Int16
            Dim ConfigCSum As UInt16

        End Structure

        ''' <summary>
        ''' The layout matches V8 through ValveAutoMap (byte 272), with the same total size for each
        ''' replaced group. It then adds fields before the checksum, so ConfigCSum moves from byte
        ''' 272 to byte 294 and the record is 296 bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Private Structure ConfigV9_t
            Dim ConfigKey As UInt16
            Dim PWMFrequency As UInt16
            Dim PWMPreScaler As UInt16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim ValveDutyIn() As System.Int16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim ValveDutyOut() As System.Int16
            ''' <summary>
            ''' These three gains plus the four select bytes take 10 bytes, the same as V8's five
            ''' gains. This keeps InputPWM at byte 104 in both versions.
            ''' </summary>
            Dim InputDutyFilterGain As UInt16
            Dim PWasteGateFilterGain As UInt16
            Dim PSystemFilterGain As UInt16
            Dim CANSelect1 As Byte
            Dim CANSelect2 As Byte
            Dim CANSelect3 As Byte
            Dim CANSelect4 As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim InputPWM() As System.Int16

            ''' <summary>
            ''' These 4 bytes occupy the space of V8's Spare1 and Spare2, so CANTx1 stays at byte
            ''' 148.
            ''' </summary>
            Dim UseCANDuty As Byte
            Dim CANDutyWord As Byte
            Dim CANDutySID As UInt16

            Dim CANTx1 As UInt16
            Dim CANTx2 As UInt16
            Dim CANConfigTx As UInt16
            Dim CANConfigRx As UInt16
            Dim SerialNum As UInt16
            ''' <summary>
            ''' This byte pair sits where V8 has CANWord and Padding.
            ''' </summary>
            Dim FailSafe As Byte
            Dim CANDutyDefault As Byte

            Dim ADC1RawMin As Int16
            Dim ADC1RawMax As Int16
            Dim ADC1ScaledMin As Int16
            Dim ADC1ScaledMax As Int16
            Dim ADC1AllowNeg As UInt16

            Dim ADC2RawMin As Int16
            Dim ADC2RawMax As Int16
            Dim ADC2ScaledMin As Int16
            Dim ADC2ScaledMax As Int16
            Dim ADC2AllowNeg As UInt16

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim VBattAdjustment() As Int16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11 * 2)> _
            Dim ValveAutoMap() As Int16

            Dim MaxTempToRun As UInt16
            Dim MaxRunToPTime As UInt16
            Dim PAchieveWindow As UInt16

            Dim MinPWMToRun As Byte
            Dim MaxPWMToRun As Byte

            Dim InstabilityCount As UInt16

            Dim MinVoltsToRun As Byte
            Dim MaxVoltsToRun As Byte

            Dim CAN1TxInterval As UInt16
            Dim CAN2TxInterval As UInt16
            Dim CAN3TxInterval As UInt16

            Dim CANTx3ID As UInt16

            Dim InstabWindow As UInt16

            Dim ConfigCSum As UInt16
        End Structure
    End Class

    Private Class OBDS
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Private Structure OBDS_t
            Dim MaxPressure As UInt16
            Dim MaxTemp As UInt16
            Dim MinVoltage As UInt16
            Dim MaxVoltage As UInt16
            Dim FailPressureCount As UInt16
            Dim OnTime As UInt16

            'This padds out unused space in the struct
            'because there is no way of making the structure
            'dependant on the firmware version without
            'holding multiple copies of this struct and duplicating
            'all the methods that act on it.
            Dim NUFAY0 As UInt16
            Dim NUFAY1 As UInt16
            Dim NUFAY2 As UInt16

        End Structure
        ''' <summary>
        ''' Nothing gives an all-zero structure, so before UpdateOBDS runs, MaxTemperature reads
        ''' "-40 DegC" and MaxPressure reads "0000 mBar".
        ''' </summary>
        Private m_OBDS As OBDS_t = Nothing
        ''' <summary>
        ''' Raw words in field order. Index 0 is MaxPressure, 5 is OnTime, and 6 to 8 are the
        ''' padding words.
        ''' </summary>
        Public OBDSWords() As UInt16

        Public ReadOnly Property MaxPressure() As String
            Get
                ' D4 pads to four digits, so a stored 950 shows as "0950 mBar".
                Return m_OBDS.MaxPressure.ToString("D4") + " mBar"
            End Get
        End Property

        Public ReadOnly Property MinVoltage() As String
            Get
                ' The stored value is in tenths of a volt, so 123 becomes "12.3 V".
                Return (m_OBDS.MinVoltage / 10.0).ToString("F1") + " V"
            End Get
        End Property

        Public ReadOnly Property MaxVoltage() As String
            Get
                Return (m_OBDS.MaxVoltage / 10.0).ToString("F1") + " V"
            End Get
        End Property

        ''' <summary>
        ''' The subtraction is done in Integer, so stored values below 40 give negative results. For
        ''' example, 125 gives "85 DegC" and 30 gives "-10 DegC".
        ''' </summary>
        Public ReadOnly Property MaxTemperature() As String
            Get
                'Deg C here is offset -40 degrees C
                'For clarity we remove the unneeded offset
                Return (m_OBDS.MaxTemp - 40).ToString("D2") + " DegC"
            End Get
        End Property

        Public ReadOnly Property FailPressureCount() As String
            Get
                ' D2 pads to two digits, so 7 shows as "07".
                Return m_OBDS.FailPressureCount.ToString("D2")
            End Get
        End Property

        ''' <summary>
        ''' Beyond 24 hours, TimeSpan.ToString adds a day count, so 2400 ticks display as
        ''' "1.00:00:00".
        ''' </summary>
        Public ReadOnly Property OnTime() As String
            Get
                'OnTime() ticks every 36000 ms.
                ' Each tick is 36 seconds, so 100 ticks make one hour and 250 ticks display as
                ' "02:30:00".
                Return TimeSpan.FromMilliseconds(m_OBDS.OnTime * 36000).ToString()
            End Get
        End Property

        Public Sub New()
            ' The structure is 9 UInt16 fields, or 18 bytes. 18 \ 2 - 1 = 8, and ReDim to 8 gives
            ' 9 elements, one per field.
            ReDim OBDSWords((Marshal.SizeOf(m_OBDS) \ 2) - 1)
        End Sub

        Public Sub UpdateOBDS()
            ' Pinning stops the garbage collector from moving the array while its address is used
            ' for the read.
            Dim gch = GCHandle.Alloc(OBDSWords, GCHandleType.Pinned)
            ' This copies 18 bytes from the pinned words into the structure in field order.
            m_OBDS = Marshal.PtrToStructure(gch.AddrOfPinnedObject(), m_OBDS.GetType())
            ' The pin must be released after the copy; otherwise the array stays fixed in memory
            ' and the handle is never returned.
            gch.Free()
        End Sub
    End Class
End Class
