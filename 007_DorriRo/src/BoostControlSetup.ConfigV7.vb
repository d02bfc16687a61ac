' Holds a controller configuration table that arrives as an array of 16-bit words, and exposes its
' fields through properties that work the same across three binary layouts. The constructor picks
' the layout (V7, V8 or V9) from a version byte and sizes the ConfigWords and LiveConfigWords
' arrays to match. UpdateConfig unpacks ConfigWords into the matching structure whenever the words
' differ from the last snapshot in LiveConfigWords. Each property then reads or writes the
' structure chosen by m_ConfVer. StructToByteArray packs that structure back into bytes and
' mirrors them into LiveConfigWords, so the expected order is: construct, fill ConfigWords, call
' UpdateConfig, use the properties, then call StructToByteArray.
Option Explicit On
Option Strict On
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports ZalviRio
Imports ConfigText
Imports NeroBarTypes
Imports ObjectListView
Imports ZalviRio.Ixbedor
Imports PositionInfo
Imports FirmwareReader

Partial Public Class BoostControlSetup
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Partial Private Class Config

#Region " Objects / types "

        ''' <summary>
        ''' Pack:=1 places the fields back to back with no alignment gaps, so the structure maps
        ''' byte for byte onto the word table. The fields come to 230 bytes: 6 for the first three
        ''' words, 44 for each of the four 22-element Short arrays, 10 for the filter gains, 14 for
        ''' the seven UShorts from Spare1 to SerialNum, 2 for CANWord and Padding, 20 for the two
        ''' ADC scaling blocks and 2 for the checksum. That is 115 words.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure ConfigV7_t
            ''' <summary>
            ''' First word of the table, at byte offset 0. Every other field's offset depends on the
            ''' order of the declarations below, so reordering, adding or removing a field shifts
            ''' everything after it.
            ''' </summary>
            Dim ConfigKey As UShort

            Dim PWMFrequency As UShort
            Dim PWMPreScaler As UShort
            ''' <summary>
            ''' ByValArray with SizeConst 22 stores the array inline as 22 Shorts (44 bytes) instead
            ''' of as a pointer. PtrToStructure creates a 22-element array here when it unpacks.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=22)> Public ValveDutyIn As Short()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=22)> Public ValveDutyOut As Short()
            ''' <summary>
            ''' For V7, the InputDutyFilterGain property reads and writes this field. The next two
            ''' gains map the same way to PWasteGateFilterGain and PSystemFilterGain.
            ''' </summary>
            Dim ADC0FilterGain As UShort
            Dim ADC1FilterGain As UShort
            Dim ADC2FilterGain As UShort
            Dim ADC3FilterGain As UShort
            Dim ADC4FilterGain As UShort
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=22)> Public InputPWM As Short()
            Dim Spare1 As UShort
            Dim Spare2 As UShort
            Dim CANTx1 As UShort
            Dim CANTx2 As UShort
            Dim CANConfigTx As UShort
            Dim CANConfigRx As UShort
            Dim SerialNum As UShort
            ''' <summary>
            ''' CANWord sits at byte offset 162. Padding fills offset 163 so that ADC1RawMin starts
            ''' at 164, an even offset. It also keeps the total size even; with 229 bytes, the
            ''' integer division by 2 in the constructor would give 114 words and drop the last
            ''' byte.
            ''' </summary>
            Dim CANWord As Byte
            Dim Padding As Byte
            Dim ADC1RawMin As Short
            Dim ADC1RawMax As Short
            Dim ADC1ScaledMin As Short
            Dim ADC1ScaledMax As Short
            Dim ADC1AllowNeg As UShort
            Dim ADC2RawMin As Short
            Dim ADC2RawMax As Short
            Dim ADC2ScaledMin As Short
            Dim ADC2ScaledMax As Short
            Dim ADC2AllowNeg As UShort
            ''' <summary>
            ''' The last array ends at offset 228, so ConfigCSum occupies bytes 228 and 229, which
            ''' is word index 114.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=22)> Public VBattAdjustment As Short()
            Dim ConfigCSum As UShort
        End Structure

        ''' <summary>
        ''' One structure is held for each layout, but only the one selected by m_ConfVer is read or
        ''' written. Until UpdateConfig fills it, the structure keeps its default values and its
        ''' array fields are Nothing.
        ''' </summary>
        Private ConfigDataV7 As New ConfigV7_t
        Private ConfigDataV8 As New ConfigV8_t
        Private ConfigDataV9 As New ConfigV9_t

        ''' <summary>
        ''' Internal tag for the active layout. Only the constructor sets it, and every property,
        ''' UpdateConfig and StructToByteArray branch on it.
        ''' </summary>
        Private Enum ConfigStyle_t
            VER7
            VER8
            VER9
        End Enum


#End Region

#Region " Properties "

        ''' <summary>
        ''' Each shared property uses the same dispatch: VER7 and VER8 go to their own structures,
        ''' and Case Else goes to ConfigDataV9. Any tag other than VER7 or VER8 is therefore treated
        ''' as V9.
        ''' </summary>
        Public Property CANConfigTx As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.CANConfigTx
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.CANConfigTx
                    Case Else
                        Return ConfigDataV9.CANConfigTx
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.CANConfigTx = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.CANConfigTx = value
                    Case Else
                        ConfigDataV9.CANConfigTx = value
                End Select
            End Set
        End Property

        Public Property CANConfigRx As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.CANConfigRx
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.CANConfigRx
                    Case Else
                        Return ConfigDataV9.CANConfigRx
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.CANConfigRx = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.CANConfigRx = value
                    Case Else
                        ConfigDataV9.CANConfigRx = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Bindable(False) is the System.ComponentModel marker saying this property is not normally
        ''' used for data binding. The getter and setter still work like the others.
        ''' </summary>
        <System.ComponentModel.Bindable(False)>
        Public Property SerialNum As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.SerialNum
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.SerialNum
                    Case Else
                        Return ConfigDataV9.SerialNum
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.SerialNum = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.SerialNum = value
                    Case Else
                        ConfigDataV9.SerialNum = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The same value is named ADC0FilterGain in the V7 and V8 layouts and InputDutyFilterGain
        ''' in V9. The property hides that difference from callers.
        ''' </summary>
        Public Property InputDutyFilterGain As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC0FilterGain
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC0FilterGain
                    Case Else
                        Return ConfigDataV9.InputDutyFilterGain
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC0FilterGain = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC0FilterGain = value
                    Case Else
                        ConfigDataV9.InputDutyFilterGain = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Maps to ADC1FilterGain in V7 and V8 and to PWasteGateFilterGain in V9.
        ''' </summary>
        Public Property PWasteGateFilterGain As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC1FilterGain
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC1FilterGain
                    Case Else
                        Return ConfigDataV9.PWasteGateFilterGain
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC1FilterGain = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC1FilterGain = value
                    Case Else
                        ConfigDataV9.PWasteGateFilterGain = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Maps to ADC2FilterGain in V7 and V8 and to PSystemFilterGain in V9.
        ''' </summary>
        Public Property PSystemFilterGain As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC2FilterGain
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC2FilterGain
                    Case Else
                        Return ConfigDataV9.PSystemFilterGain
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC2FilterGain = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC2FilterGain = value
                    Case Else
                        ConfigDataV9.PSystemFilterGain = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Exists only in the V7 and V8 layouts. Under V9 the getter always returns 0 and the
        ''' setter falls through the Select without storing anything.
        ''' </summary>
        Public Property CANWord As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.CANWord
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.CANWord
                    Case Else
                        'Never seen this word set so set to 0
                        Return 0
                End Select
            End Get
            Set(ByVal value As Byte)
                ' There is no Case Else here, so a V9 write is discarded without any error.
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.CANWord = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.CANWord = value
                End Select
            End Set
        End Property


#Region " Add config variables for Cruise2.4 "

        ''' <summary>
        ''' The properties in this region exist only in the V9 layout, and they treat reads and
        ''' writes differently. A read under V7 or V8 throws a plain Exception, while a write under
        ''' V7 or V8 returns without effect. Callers should check ConfigVersion, or catch the
        ''' exception, before reading these values on older tables.
        ''' </summary>
        Public Property MaxTempToRun As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.MaxTempToRun
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.MaxTempToRun = value
                End Select
            End Set
        End Property

        Public Property MaxRunToPTime As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.MaxRunToPTime
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.MaxRunToPTime = value
                End Select
            End Set
        End Property

        Public Property PAchieveWindow As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.PAchieveWindow
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.PAchieveWindow = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' This is a Byte field, unlike the UShort fields around it. Values outside 0 to 255 must
        ''' be limited by the caller, because Option Strict blocks implicit narrowing.
        ''' </summary>
        Public Property MinPWMToRun As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.MinPWMToRun
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.MinPWMToRun = value
                End Select
            End Set
        End Property

        Public Property MaxPWMToRun As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.MaxPWMToRun
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.MaxPWMToRun = value
                End Select
            End Set
        End Property

        Public Property InstabilityCount As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.InstabilityCount
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.InstabilityCount = value
                End Select
            End Set
        End Property

        Public Property MinVoltsToRun As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.MinVoltsToRun
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.MinVoltsToRun = value
                End Select
            End Set
        End Property

        Public Property MaxVoltsToRun As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.MaxVoltsToRun
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.MaxVoltsToRun = value
                End Select
            End Set
        End Property

        Public Property CAN1TxInterval As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CAN1TxInterval
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CAN1TxInterval = value
                End Select
            End Set
        End Property

        Public Property CAN2TxInterval As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CAN2TxInterval
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CAN2TxInterval = value
                End Select
            End Set
        End Property

        Public Property CAN3TxInterval As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CAN3TxInterval
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CAN3TxInterval = value
                End Select
            End Set
        End Property

        Public Property CANTx3ID As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANTx3ID
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANTx3ID = value
                End Select
            End Set
        End Property

        Public Property CANSelect1 As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANSelect1
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANSelect1 = value
                End Select
            End Set
        End Property

        Public Property CANSelect2 As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANSelect2
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANSelect2 = value
                End Select
            End Set
        End Property

        Public Property CANSelect3 As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANSelect3
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANSelect3 = value
                End Select
            End Set
        End Property

        Public Property CANSelect4 As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANSelect4
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANSelect4 = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The property name differs from the V9 field name InstabWindow. Only the public name is
        ''' exposed to callers.
        ''' </summary>
        Public Property InstabilityWindow As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.InstabWindow
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.InstabWindow = value
                End Select
            End Set
        End Property

        Public Property UseCANDuty As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.UseCANDuty
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.UseCANDuty = value
                End Select
            End Set
        End Property

        Public Property CANDutySID As UShort
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANDutySID
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANDutySID = value
                End Select
            End Set
        End Property

        Public Property CANDutyWord As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANDutyWord
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ConfigDataV9.CANDutyWord = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Under V9, the setter limits the stored value to 100. All other values from 0 to 100 are
        ''' stored as given.
        ''' </summary>
        Public Property CANDutyDefault As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Throw New Exception("Not in this version")
                    Case Else
                        Return ConfigDataV9.CANDutyDefault
                End Select
            End Get
            Set(ByVal value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property 'Not in this config version
                    Case Else
                        ' Clamps rather than rejects: a value of 150 is stored as 100, and 100
                        ' itself is stored unchanged.
                        If value > 100 Then
                            value = 100
                        End If
                        ConfigDataV9.CANDutyDefault = value
                End Select
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Returns the raw version byte given to the constructor (for example 139), not the
        ''' ConfigStyle_t tag derived from it.
        ''' </summary>
        Public ReadOnly Property ConfigVersion As Byte
            Get
                Return m_Version
            End Get
        End Property

        ''' <summary>
        ''' A new array is built on every call, so callers may change it freely. V7 and V8 return
        ''' one empty string, so a list bound to this property still has one entry. V9 returns 13
        ''' labels, in a fixed order.
        ''' </summary>
        Public ReadOnly Property CANOptions As String()
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return New String() {""}
                    Case ConfigStyle_t.VER8
                        Return New String() {""}
                    Case Else
                        Return New String() {"VoltsRaw", "PwgRaw", "pSupplyRaw", "TempRaw", "PwgFilt", "PSupplyFilt", "Error",
                                             "Vlv In Duty", "Vlv Out Duty", "PDemand", "Pwg", "PSupply", "PWM In"}
                End Select
            End Get
        End Property


        ''' <summary>
        ''' V7 and V8 have no fail-safe field. Their getter reports 0 and their setter does nothing.
        ''' Under V9, the getter and setter both keep the value within 0 to 2.
        ''' </summary>
        Public Property FailSafeMode As Byte
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return 0
                    Case ConfigStyle_t.VER8
                        Return 0
                    Case Else
                        ' The getter has a side effect. A stored value above 2, such as 3 loaded
                        ' by UpdateConfig, is rewritten to 0 in ConfigDataV9 before it is
                        ' returned, so a later StructToByteArray sends 0.
                        If ConfigDataV9.FailSafe > 2 Then
                            ConfigDataV9.FailSafe = 0
                        End If
                        Return ConfigDataV9.FailSafe
                End Select
            End Get
            Set(value As Byte)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7, ConfigStyle_t.VER8
                        Exit Property
                    Case Else
                        ' Out-of-range input is replaced with 0 rather than clamped to 2: a value
                        ' of 5 is stored as 0, while 0, 1 and 2 are stored as given.
                        If value > 2 Then
                            value = 0
                        End If
                        ConfigDataV9.FailSafe = value
                End Select
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' The version byte selects the layout and sizes both word arrays to the structure size in
        ''' 16-bit words. The arrays must be sized here because UpdateConfig compares them element
        ''' by element and unpacks ConfigWords in place.
        ''' </summary>
        Public Sub New(ByVal ConfigVer As Byte)
            m_Version = ConfigVer
            ' Only 123 selects V7 and only 139 selects V8. For V7, Marshal.SizeOf is 230 bytes, so
            ' 230 \ 2 - 1 = 114 and each array gets 115 elements.
            If ConfigVer = 123 Then
                m_ConfVer = ConfigStyle_t.VER7
                ReDim ConfigWords(((Marshal.SizeOf(ConfigDataV7) \ 2) - 1))
                ReDim LiveConfigWords(((Marshal.SizeOf(ConfigDataV7) \ 2) - 1))
            ElseIf ConfigVer = 139 Then
                m_ConfVer = ConfigStyle_t.VER8
                ReDim ConfigWords(((Marshal.SizeOf(ConfigDataV8) \ 2) - 1))
                ReDim LiveConfigWords(((Marshal.SizeOf(ConfigDataV8) \ 2) - 1))
            Else
                m_ConfVer = ConfigStyle_t.VER9
                ReDim ConfigWords(((Marshal.SizeOf(ConfigDataV9) \ 2) - 1))
                ReDim LiveConfigWords(((Marshal.SizeOf(ConfigDataV9) \ 2) - 1))
            End If
        End Sub

        ''' <summary>
        ''' Returns True only when ConfigWords has changed since the last snapshot. In that case it
        ''' records a new snapshot in LiveConfigWords and rebuilds the active structure from
        ''' ConfigWords. When nothing has changed it returns False, and the structure, including any
        ''' edits made through the properties, is left untouched.
        ''' </summary>
        Public Function UpdateConfig() As Boolean

            Dim wordHandle As GCHandle
            Dim configChanged As Boolean

            'Get if table word have changed, live file
            For idx As Integer = 0 To LiveConfigWords.Length - 1
                If LiveConfigWords(idx) <> ConfigWords(idx) Then
                    configChanged = True
                    Exit For
                End If
            Next

            'Exit if no change
            If configChanged = False Then
                Return False
            End If

            '25MAY2023 - We now have multiple versions, need to update the fields to identify the table
            LiveConfigWords = CType(ConfigWords.Clone(), Short())

            ' Pinning stops the garbage collector from moving the array while its raw address is
            ' passed to PtrToStructure. The handle must be freed afterwards, or the array stays
            ' pinned.
            wordHandle = GCHandle.Alloc(ConfigWords, GCHandleType.Pinned)

            'Fill config struct with table data 
            Select Case m_ConfVer
                Case ConfigStyle_t.VER7
                    ' PtrToStructure reads Marshal.SizeOf(ConfigV7_t) bytes, 230, starting at the
                    ' first word, and returns a new boxed copy that is cast back. The structure's
                    ' field offsets decide which words land in which property.
                    ConfigDataV7 = CType(Marshal.PtrToStructure(wordHandle.AddrOfPinnedObject, ConfigDataV7.GetType), ConfigV7_t)
                Case ConfigStyle_t.VER8
                    ConfigDataV8 = CType(Marshal.PtrToStructure(wordHandle.AddrOfPinnedObject, ConfigDataV8.GetType), ConfigV8_t)
                ' Each layout has its own case. The unpacked copy replaces the whole structure, so
                ' unsaved property edits are overwritten.
                Case ConfigStyle_t.VER9
                    ConfigDataV9 = CType(Marshal.PtrToStructure(wordHandle.AddrOfPinnedObject, ConfigDataV9.GetType), ConfigV9_t)
            End Select

            'Release handle & return
            wordHandle.Free()

            ' Reached only after the structure has been refreshed and the pin released.
            Return True
        End Function

        ''' <summary>
        ''' Packs the active structure into a byte array sized to its Marshal.SizeOf (230 for V7)
        ''' and returns it. It also copies the same bytes into LiveConfigWords. ConfigWords is not
        ''' changed, so afterwards it can differ from LiveConfigWords, and the next UpdateConfig
        ''' call will then reload the structure from ConfigWords.
        ''' </summary>
        Public Function StructToByteArray() As Byte()
            Dim ptr As IntPtr
            Dim tmpArray As Byte()

            Select Case m_ConfVer
                Case ConfigStyle_t.VER7
                    ' The structure is first written to unmanaged memory and then copied into the
                    ' managed array. This is needed because StructureToPtr needs a raw pointer to
                    ' lay out the packed fields and inline arrays. The block is freed straight
                    ' after the copy.
                    ptr = Marshal.AllocHGlobal(Marshal.SizeOf(ConfigDataV7))
                    ReDim tmpArray(Marshal.SizeOf(ConfigDataV7) - 1)
                    ' Passing False skips freeing old contents at ptr, which is correct for a
                    ' block that AllocHGlobal has only just returned.
                    Marshal.StructureToPtr(ConfigDataV7, ptr, False)
                    Marshal.Copy(ptr, tmpArray, 0, Marshal.SizeOf(ConfigDataV7))
                    Marshal.FreeHGlobal(ptr)

                    'Marshall converted the enumerated data to an array
                    'We need to add that to the configbyte table for download
                    Buffer.BlockCopy(tmpArray, 0, LiveConfigWords, 0, tmpArray.Length)
                    Return tmpArray
                Case ConfigStyle_t.VER8
                    ' Same sequence as for V7, using the V8 structure size, so the returned array
                    ' and the LiveConfigWords overwrite both follow that layout's length.
                    ptr = Marshal.AllocHGlobal(Marshal.SizeOf(ConfigDataV8))
                    ReDim tmpArray(Marshal.SizeOf(ConfigDataV8) - 1)
                    Marshal.StructureToPtr(ConfigDataV8, ptr, False)
                    Marshal.Copy(ptr, tmpArray, 0, Marshal.SizeOf(ConfigDataV8))
                    Marshal.FreeHGlobal(ptr)

                    'Marshall converted the enumerated data to an array
                    'We need to add that to the configbyte table for download
                    Buffer.BlockCopy(tmpArray, 0, LiveConfigWords, 0, tmpArray.Length)
                    Return tmpArray
                Case ConfigStyle_t.VER9
                    ' Same sequence for V9. LiveConfigWords was sized from this same structure in
                    ' the constructor, so the byte copy fits exactly.
                    ptr = Marshal.AllocHGlobal(Marshal.SizeOf(ConfigDataV9))
                    ReDim tmpArray(Marshal.SizeOf(ConfigDataV9) - 1)
                    Marshal.StructureToPtr(ConfigDataV9, ptr, False)
                    Marshal.Copy(ptr, tmpArray, 0, Marshal.SizeOf(ConfigDataV9))
                    Marshal.FreeHGlobal(ptr)

                    'Marshall converted the enumerated data to an array
                    'We need to add that to the configbyte table for download
                    Buffer.BlockCopy(tmpArray, 0, LiveConfigWords, 0, tmpArray.Length)
                    Return tmpArray
            End Select

            ' Reached only if m_ConfVer holds a value other than the three tags the constructor
            ' assigns. In that case no bytes are produced and LiveConfigWords is left unchanged.
            Return Nothing

        End Function

#End Region

    End Class

End Class
