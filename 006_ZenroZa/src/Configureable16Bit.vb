''' <summary>
''' Represents a configurable 16-bit setting: a raw UInt16 plus a FlashConfig.VariableBase_t
''' descriptor carrying its name, units, type, gain and offset. The byte constructor and ToByteArray
''' marshal Configurable_t to and from a configuration buffer; version 8 and later use a record 12
''' bytes shorter than the structure. Value turns the raw number into display text and UpdateValue
''' goes the other way, both through DisplayHelper. When the descriptor's InputLink is nonzero,
''' MagicGain and LinkedUnits replace the descriptor's own gain and units.
''' </summary>
Public Class Configureable16Bit
    ''' <summary>
    ''' Value and Padding take the first four bytes, and the descriptor follows at byte 4 with no
    ''' packing gaps.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> Public Structure Configurable_t
        Public Value As UInt16
        Public Padding As UInt16
        Public ConfigurableInfo As FlashConfig.VariableBase_t
    End Structure

#Region "Class Variables"
    Private m_LinkedUnits As String
    ''' <summary>
    ''' Divisor for linked inputs, defaulting to 1. It also selects which display code, 30 to 33, is
    ''' used.
    ''' </summary>
    Private m_MagicGain As Integer = 1
    Private m_sHelperText As String = ""
    Private m_lstHideFromVariant As New List(Of String)
    Public m_Configurable As Configurable_t
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the descriptor's own array, so changing its elements changes the setting directly.
    ''' </summary>
    Public Property TabGroups() As UInt16()
        Get
            Return (Me.m_Configurable.ConfigurableInfo.TabGroups)
        End Get
        Set(ByVal value As UInt16())
            Me.m_Configurable.ConfigurableInfo.TabGroups = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return (Me.m_Configurable.ConfigurableInfo.Description)
        End Get
        Set(ByVal Value As String)
            Me.m_Configurable.ConfigurableInfo.Description = Value
        End Set
    End Property
    Public Property LinkedUnits() As String
        Get
            Return (Me.m_LinkedUnits)
        End Get
        Set(ByVal Value As String)
            Me.m_LinkedUnits = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes to this property are discarded; change LinkedUnits or the descriptor instead.
    ''' </summary>
    Public Property Units() As String
        Get
            ' Linked settings report the units supplied through LinkedUnits instead of the
            ' descriptor's Units.
            If (Me.m_Configurable.ConfigurableInfo.InputLink <> 0) Then
                Return Me.LinkedUnits
            Else
                Return (Me.m_Configurable.ConfigurableInfo.Units)
            End If
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    Public Property Flags() As Byte
        Get
            Return (Me.m_Configurable.ConfigurableInfo.Flags)
        End Get
        Set(ByVal Value As Byte)
            Me.m_Configurable.ConfigurableInfo.Flags = Value
        End Set
    End Property
    Public ReadOnly Property Value() As String
        Get

            Dim IntValue As Int32
            Dim ret As String

            If (Me.m_Configurable.ConfigurableInfo.InputLink <> 0) Then

                ' Bit &H8000 of Type marks a signed setting. The same two bytes are then read as
                ' Int16, so raw &HFFFE becomes -2 while &H7FFF stays 32767.
                If ((Me.Type And &H8000) <> 0) Then
                    IntValue = BitConverter.ToInt16(BitConverter.GetBytes(Me.m_Configurable.Value), 0)
                Else
                    IntValue = Me.m_Configurable.Value
                End If

                ' Linked path: the raw number is divided by MagicGain in floating point and then
                ' offset, so raw 1234 with MagicGain 10 and Offset 0 gives 123.4, formatted with
                ' display code 31. MagicGain values other than 1, 10 and 100 all use code 33.
                If (Me.MagicGain = 1) Then
                    ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 30, 2)
                ElseIf (Me.MagicGain = 10) Then
                    ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 31, 2)
                ElseIf (Me.MagicGain = 100) Then
                    ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 32, 2)
                Else
                    ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 33, 2)
                End If
            Else
                If ((Me.Type And &H8000) <> 0) Then
                    IntValue = BitConverter.ToInt16(BitConverter.GetBytes(Me.m_Configurable.Value), 0)
                Else
                    IntValue = Me.m_Configurable.Value
                End If

                ' Unlinked path: the raw value times the descriptor's Gain plus Offset, formatted
                ' with the descriptor's Type. All four cases pass identical arguments, so the
                ' matched case does not change the call made.
                Select Case Me.m_Configurable.ConfigurableInfo.gain
                    Case 1
                        ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                    Case 0.1F
                        ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                    Case 0.01F
                        ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                    Case Else
                        ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                End Select

            End If

            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Returns the same string as the Value property, computed by the same steps.
    ''' </summary>
    Public Function Test() As String
        Dim IntValue As Int32
        Dim ret As String

        If (Me.m_Configurable.ConfigurableInfo.InputLink <> 0) Then

            If ((Me.Type And &H8000) <> 0) Then
                IntValue = BitConverter.ToInt16(BitConverter.GetBytes(Me.m_Configurable.Value), 0)
            Else
                IntValue = Me.m_Configurable.Value
            End If

            If (Me.MagicGain = 1) Then
                ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 30, 2)
            ElseIf (Me.MagicGain = 10) Then
                ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 31, 2)
            ElseIf (Me.MagicGain = 100) Then
                ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 32, 2)
            Else
                ret = DisplayHelper.GetDisplayString(IntValue / Me.MagicGain + Me.m_Configurable.ConfigurableInfo.Offset, 33, 2)
            End If
        Else
            If ((Me.Type And &H8000) <> 0) Then
                IntValue = BitConverter.ToInt16(BitConverter.GetBytes(Me.m_Configurable.Value), 0)
            Else
                IntValue = Me.m_Configurable.Value
            End If

            Select Case Me.m_Configurable.ConfigurableInfo.gain
                Case 1
                    ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                Case 0.1F
                    ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                Case 0.01F
                    ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
                Case Else
                    ret = DisplayHelper.GetDisplayString(IntValue * Me.m_Configurable.ConfigurableInfo.Gain + Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.ConfigurableInfo.Type, 2)
            End Select

        End If

        Return ret
    End Function

    Public Property Type() As UInt16
        Get
            Return (Me.m_Configurable.ConfigurableInfo.Type)
        End Get
        Set(ByVal Value As UInt16)
            Me.m_Configurable.ConfigurableInfo.Type = Value
        End Set
    End Property
    Public Property MagicGain() As Integer
        Get
            Return (Me.m_MagicGain)
        End Get
        Set(ByVal Value As Integer)
            Me.m_MagicGain = Value
        End Set
    End Property
    Public Property HelperText() As String
        Get
            Return (Me.m_sHelperText)
        End Get
        Set(ByVal Value As String)
            Me.m_sHelperText = Value
        End Set
    End Property
    Public Property HideFromVariant() As List(Of String)
        Get
            Return (Me.m_lstHideFromVariant)
        End Get
        Set(ByVal Value As List(Of String))
            Me.m_lstHideFromVariant = Value
        End Set
    End Property
#End Region

#Region "Class Methods"

    Public Sub New()

        ' Gives NUFAY two elements (upper bound 1) and TabGroups eight, so a new instance does not
        ' leave these arrays as Nothing.
        ReDim Me.m_Configurable.ConfigurableInfo.NUFAY(1)

        Me.m_Configurable.ConfigurableInfo.TabGroups = New UInt16(7) {}
    End Sub

    Public Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim gch As System.Runtime.InteropServices.GCHandle
        Dim byData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_Configurable) - 1) As Byte

        ' From version 8 the record omits structure bytes 36 to 39. Record bytes 0 to 35 fill the
        ' same positions and record bytes 36 to 43 fill structure bytes 40 to 47, leaving 36 to 39
        ' zero.
        If Version >= 8 Then
            Buffer.BlockCopy(Data, Offset, byData, 0, 36)
            Buffer.BlockCopy(Data, Offset + 36, byData, 40, 8)
        Else
            ' Before version 8 the record is a direct image of the whole structure.
            Buffer.BlockCopy(Data, Offset, byData, 0, byData.Length)
        End If
        gch = System.Runtime.InteropServices.GCHandle.Alloc(byData, System.Runtime.InteropServices.GCHandleType.Pinned)
        ' Version 8 records are SizeOf minus 12 bytes long, so Offset advances by that amount even
        ' though only 44 bytes are copied.
        If Version >= 8 Then
            Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_Configurable) - 12
        Else
            Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_Configurable)
        End If
        ' PtrToStructure reads from the pinned copy, so any byte not copied into byData is zero in
        ' the result.
        Me.m_Configurable = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), Me.m_Configurable.GetType()), Configurable_t)
        gch.Free()
    End Sub

    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim iPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_Configurable)) ' allocate it with same size as struct
        Dim byData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_Configurable) - 1) As Byte ' convert to byte array
        System.Runtime.InteropServices.Marshal.StructureToPtr(Me.m_Configurable, iPtr, False) ' convert from struct
        System.Runtime.InteropServices.Marshal.Copy(iPtr, byData, 0, System.Runtime.InteropServices.Marshal.SizeOf(Me.m_Configurable)) ' copy from unmanaged memory to managed array
        System.Runtime.InteropServices.Marshal.FreeHGlobal(iPtr) 'keep the memory alloc under control
        ' Mirrors the reader: structure bytes 36 to 39 are dropped and bytes 40 to 47 are written
        ' straight after byte 35. Any part of the SizeOf-minus-12 span beyond those 44 bytes is
        ' left as it was in Data.
        If Version >= 8 Then
            Buffer.BlockCopy(byData, 0, Data, Offset, 36)
            Buffer.BlockCopy(byData, 40, Data, Offset + 36, 8)
            Offset += byData.Length - 12
        Else
            Buffer.BlockCopy(byData, 0, Data, Offset, byData.Length)
            Offset += byData.Length
        End If
    End Sub

    ''' <summary>
    ''' Parses display text back into the raw Value through DisplayHelper.SetValueFromString and
    ''' returns its success flag. For linked settings the gain passed is 1/MagicGain (MagicGain 10
    ''' passes 0.1), matching Value's division, with display codes 30 to 33 chosen as in Value.
    ''' Otherwise the descriptor's own Type, Gain and Offset are used. Any exception is logged
    ''' through DebugLog and reported as False.
    ''' </summary>
    Public Function UpdateValue(ByVal Value As String) As Boolean
        Try
            If (Me.m_Configurable.ConfigurableInfo.InputLink <> 0) Then

                If (Me.MagicGain = 1) Then
                    ' MagicGain 1 is passed as it is, since it equals its own inverse.
                    Return DisplayHelper.SetValueFromString(Of UInt16)(Value, 30, Me.MagicGain, Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.Value)
                ElseIf (Me.MagicGain = 10) Then
                    Return DisplayHelper.SetValueFromString(Of UInt16)(Value, 31, CType((1.0 / Me.MagicGain), Single), Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.Value)
                ElseIf (Me.MagicGain = 100) Then
                    Return DisplayHelper.SetValueFromString(Of UInt16)(Value, 32, CType((1.0 / Me.MagicGain), Single), Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.Value)
                Else
                    Return DisplayHelper.SetValueFromString(Of UInt16)(Value, 33, CType((1.0 / Me.MagicGain), Single), Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.Value)
                End If
            Else
                If (DisplayHelper.SetValueFromString(Of UInt16)(Value, Me.m_Configurable.ConfigurableInfo.Type, Me.m_Configurable.ConfigurableInfo.Gain, Me.m_Configurable.ConfigurableInfo.Offset, Me.m_Configurable.Value) = True) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function
#End Region
End Class
