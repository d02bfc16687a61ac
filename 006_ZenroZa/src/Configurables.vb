' Reads configurable parameter records out of a flat byte array and turns their raw values into
' display text and back. Each record class marshals a packed structure at a caller-held Offset and
' moves that Offset past it, so a caller can walk records placed back to back. Configureable32Bit
' can also write its record back with ToByteArray, and FunctionTest can do the same, with the byte
' layout chosen by Version. DisplayHelper scales a raw value by the header's Gain and Offset and
' formats it by the header's Type, and SetValueFromString does the reverse. LoadTxtLookups creates
' the text table, so it must run before any lookup type from 80 to 100 is displayed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ZalviRio

''' <summary>
''' Holds a configurable whose raw value is a UInt32. It is the only value class here that can parse
''' typed text into its value and write its record back.
''' </summary>
Public Class Configureable32Bit

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure Configurable_t
        Public Value As UInt32 ' The acual value of the variable
        Public ConfigurableInfo As FlashConfig.VariableBase_t ' Standard variable header
    End Structure

    Dim m_sHelperText As String = "" ' A helper string that can be used to give the user help information about the custom parameter
    Dim m_lstHideFromVariant As New List(Of String) ' This is a list of the variant names that this parameter should be hidden from

    ''' <summary>
    ''' Public, so header fields that have no property can be reached directly. Every property below
    ''' reads or writes this one copy.
    ''' </summary>
    Public m_Configurable As Configurable_t

    Public Property TabGroups As UInt16()
        Get
            ' Returns the header's own array, so changing an element changes this configurable.
            Return m_Configurable.ConfigurableInfo.TabGroups
        End Get
        Set(value As UInt16())
            m_Configurable.ConfigurableInfo.TabGroups = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_Configurable.ConfigurableInfo.Description
        End Get
        Set(value As String)
            m_Configurable.ConfigurableInfo.Description = value
        End Set
    End Property

    Public Property Units As String
        Get
            ' Assignments to Units are discarded, so the property always reflects the header text.
            Return m_Configurable.ConfigurableInfo.Units
        End Get
        Set(value As String)
            ' DO nothing
        End Set
    End Property


    Public Property Flags As Byte
        Get
            Return m_Configurable.ConfigurableInfo.Flags
        End Get
        Set(value As Byte)
            m_Configurable.ConfigurableInfo.Flags = value
        End Set
    End Property

    Public ReadOnly Property Value As String
        Get
            ' Scaled in Double, so a full 32-bit raw value keeps its digits. Bit 15 of Type marks a
            ' signed value: the raw bits are reread as Int32, so &HFFFFFFFE becomes -2.
            Dim RawValue As Double = m_Configurable.Value
            If (m_Configurable.ConfigurableInfo.Type And &H8000) <> 0 Then RawValue = BitConverter.ToInt32(BitConverter.GetBytes(m_Configurable.Value), 0)
            ' Size 4 selects the Int32 branch of GetDisplayString for signed types. For example,
            ' raw &HFFFFFFFE with Type &H8000, Gain 0.5 and Offset 0 displays "-1".
            Return DisplayHelper.GetDisplayString((RawValue * m_Configurable.ConfigurableInfo.Gain) + m_Configurable.ConfigurableInfo.Offset, m_Configurable.ConfigurableInfo.Type, 4)
        End Get
    End Property

    Public Property Type As UInt16
        Get
            Return m_Configurable.ConfigurableInfo.Type
        End Get
        Set(value As UInt16)
            m_Configurable.ConfigurableInfo.Type = value
        End Set
    End Property

    ''' <summary>
    ''' The parsed raw number goes straight into m_Configurable.Value through the ByRef argument. A
    ''' text that fails to parse gives False and leaves the value unchanged. Conversion errors
    ''' thrown inside SetValueFromString also end up as False through the Catch, for example a zero
    ''' Gain that makes the quotient infinite.
    ''' </summary>
    Public Function UpdateValue(Value As String) As Boolean

        Try
            If DisplayHelper.SetValueFromString(Of UInt32)(Value, m_Configurable.ConfigurableInfo.Type, m_Configurable.ConfigurableInfo.Gain, m_Configurable.ConfigurableInfo.Offset, m_Configurable.Value) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    Public Property HelperText As String
        Get
            Return m_sHelperText
        End Get
        Set(value As String)
            m_sHelperText = value
        End Set
    End Property

    Public Property HideFromVariant As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(value As List(Of String))
            ' Stores the reference it is given, so later changes to that list show up here.
            m_lstHideFromVariant = value
        End Set
    End Property

    Public Sub New()
        ' Gives two NUFAY elements and eight TabGroups elements, so a new object has its arrays in
        ' place before ToByteArray marshals it.
        ReDim m_Configurable.ConfigurableInfo.NUFAY(1)
        ReDim m_Configurable.ConfigurableInfo.TabGroups(7)
    End Sub

    ' This is the new 32 bit constructor
    Public Sub New(Data() As Byte, ByRef Offset As Integer, Version As Integer)

        Dim gch_Configurable As GCHandle
        Dim aryConfigurable(Marshal.SizeOf(GetType(Configurable_t)) - 1) As Byte

        ' From version 8 the stream record is 12 bytes shorter. Stream bytes 0–35 land unchanged
        ' and stream bytes 36–43 land at 40–47. Buffer bytes 36–39, and everything from 48 on,
        ' stay zero and are marshalled as zero bytes.
        If Version >= 8 Then
            ' We need to add a little hack in case the users ConfigurableInfo.NUFAY is UInt32, due to how True VBNET does 32 bit alignment
            ' The TabGroups values that follow it will not be correctly aligned, so lets do a little block copy
            Buffer.BlockCopy(Data, Offset, aryConfigurable, 0, 36) ' The section before TabGroups
            Buffer.BlockCopy(Data, Offset + 36, aryConfigurable, 40, 8) ' The TabGroups in the 8-bit config structure

        Else
            ' Before version 8 the stream holds the marshalled structure byte for byte.
            Buffer.BlockCopy(Data, Offset, aryConfigurable, 0, aryConfigurable.Length())
        End If

        ' The array is pinned so the garbage collector cannot move it while PtrToStructure reads
        ' through its raw address. The handle is freed right after the copy.
        gch_Configurable = GCHandle.Alloc(aryConfigurable, GCHandleType.Pinned)

        If Version >= 8 Then
            ' Advances by the shortened stream length. ToByteArray adds the same amount for these
            ' versions, so a written buffer reads back in step.
            Offset += (Marshal.SizeOf(GetType(Configurable_t)) - 12)
        Else
            Offset += Marshal.SizeOf(GetType(Configurable_t))
        End If

        Me.m_Configurable = CType(Marshal.PtrToStructure(gch_Configurable.AddrOfPinnedObject(), Me.m_Configurable.GetType), Configurable_t)
        gch_Configurable.Free()
    End Sub

    ''' <summary>
    ''' Writes the record at Offset and advances Offset, mirroring the constructor for the same
    ''' Version. Data must already have room, because BlockCopy throws rather than growing the
    ''' array.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, Version As Integer)

        Dim aryConfigurable(Marshal.SizeOf(GetType(Configurable_t)) - 1) As Byte
        ' StructureToPtr needs unmanaged memory of the exact marshalled size. The bytes are copied
        ' into the managed array and the memory is freed at once. The block is fresh, so passing
        ' False means there are no old contents to release.
        Dim pnt_Configurable As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Configurable_t)))

        Marshal.StructureToPtr(Me.m_Configurable, pnt_Configurable, False)
        Marshal.Copy(pnt_Configurable, aryConfigurable, 0, Marshal.SizeOf(GetType(Configurable_t)))
        Marshal.FreeHGlobal(pnt_Configurable)

        If Version >= 8 Then
            ' We need to add a little hack in case the users ConfigurableInfo.NUFAY is UInt32, due to how True VBNET does 32 bit alignment
            ' The TabGroups values that follow it will not be correctly aligned, so lets do a little block copy
            Buffer.BlockCopy(aryConfigurable, 0, Data, Offset, 36) ' The section before TabGroups
            ' Reverses the constructor's split. Buffer bytes 36–39, and those from 48 on, are left
            ' out of the stream.
            Buffer.BlockCopy(aryConfigurable, 40, Data, Offset + 36, 8) ' The TabGroups in the 8-bit config structure

            ' Increase the offset by the length
            Offset += aryConfigurable.Length() - 12
        Else
            Buffer.BlockCopy(aryConfigurable, 0, Data, Offset, aryConfigurable.Length())
            ' Increase the offset by the length
            Offset += aryConfigurable.Length()
        End If

    End Sub

End Class


''' <summary>
''' Holds a configurable whose raw value is a single byte. Instances can only be built from a byte
''' stream or created empty.
''' </summary>
Public Class Configureable8Bit

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure Configurable_t
        Public Value As Byte ' The acual value of the variable
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Public Padding As Byte()
        Public ConfigurableInfo As FlashConfig.VariableBase_t ' Standard variable header
    End Structure

    Dim m_sHelperText As String = "" ' A helper string that can be used to give the user help information about the custom parameter
    Dim m_lstHideFromVariant As New List(Of String) ' This is a list of the variant names that this parameter should be hidden from
    Public m_Configurable As Configurable_t

    Public Property TabGroups As UInt16()
        Get
            Return m_Configurable.ConfigurableInfo.TabGroups
        End Get
        Set(value As UInt16())
            m_Configurable.ConfigurableInfo.TabGroups = value
        End Set
    End Property

    Public ReadOnly Property Value As String
        Get
            ' Scales without DisplayHelper and ignores Type, always showing three decimals. For
            ' example, raw 10 with Gain 0.5 and Offset 1 gives "6.000". The decimal separator
            ' follows the current culture.
            Return ((m_Configurable.Value * m_Configurable.ConfigurableInfo.Gain + m_Configurable.ConfigurableInfo.Offset)).ToString("F3")
        End Get
    End Property

    Public Property Name As String
        Get
            Return m_Configurable.ConfigurableInfo.Description
        End Get
        Set(value As String)
            m_Configurable.ConfigurableInfo.Description = value
        End Set
    End Property

    Public Property Units As String
        Get
            Return m_Configurable.ConfigurableInfo.Units
        End Get
        Set(value As String)
            ' DO nothing
        End Set
    End Property

    Public Property Flags As Byte
        Get
            Return m_Configurable.ConfigurableInfo.Flags
        End Get
        Set(value As Byte)
            m_Configurable.ConfigurableInfo.Flags = value
        End Set
    End Property

    Public Property HelperText As String
        Get
            Return m_sHelperText
        End Get
        Set(value As String)
            m_sHelperText = value
        End Set
    End Property

    Public Property HideFromVariant As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    Public Sub New()
        ' Padding needs three elements to match its SizeConst of 3.
        ReDim m_Configurable.Padding(2)
        ReDim m_Configurable.ConfigurableInfo.NUFAY(1)
        ReDim m_Configurable.ConfigurableInfo.TabGroups(7)
    End Sub

    ''' <summary>
    ''' Copies and consumes the full marshalled size for every Version.
    ''' </summary>
    Public Sub New(Data() As Byte, ByRef Offset As Integer, Version As Integer)

        Dim gch_Configurable As GCHandle
        Dim aryConfigurable(Marshal.SizeOf(GetType(Configurable_t)) - 1) As Byte

        Buffer.BlockCopy(Data, Offset, aryConfigurable, 0, aryConfigurable.Length())
        gch_Configurable = GCHandle.Alloc(aryConfigurable, GCHandleType.Pinned)

        ' Increase the offset by the length
        Offset += Marshal.SizeOf(GetType(Configurable_t))

        Me.m_Configurable = CType(Marshal.PtrToStructure(gch_Configurable.AddrOfPinnedObject(), Me.m_Configurable.GetType), Configurable_t)
        gch_Configurable.Free()

    End Sub

End Class

''' <summary>
''' Holds a configurable whose raw value is a Single, with the same header, reading pattern and
''' helper properties as the other records.
''' </summary>
Public Class ConfigureableFloat

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure Configurable_t
        Public Value As Single ' The acual value of the variable
        Public ConfigurableInfo As FlashConfig.VariableBase_t ' Standard variable header
    End Structure

    Dim m_sHelperText As String = "" ' A helper string that can be used to give the user help information about the custom parameter
    Dim m_lstHideFromVariant As New List(Of String) ' This is a list of the variant names that this parameter should be hidden from

    Public m_Configurable As Configurable_t

    Public Property TabGroups As UInt16()
        Get
            Return m_Configurable.ConfigurableInfo.TabGroups
        End Get
        Set(value As UInt16())
            m_Configurable.ConfigurableInfo.TabGroups = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_Configurable.ConfigurableInfo.Description
        End Get
        Set(value As String)
            m_Configurable.ConfigurableInfo.Description = value
        End Set
    End Property

    Public Property HelperText As String
        Get
            Return m_sHelperText
        End Get
        Set(value As String)
            m_sHelperText = value
        End Set
    End Property

    Public Property HideFromVariant As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    Public Sub New()
        ReDim m_Configurable.ConfigurableInfo.NUFAY(1)
        ReDim m_Configurable.ConfigurableInfo.TabGroups(7)
    End Sub

    Public Sub New(Data() As Byte, ByRef Offset As Integer, Version As Integer)

        Dim gch_Configurable As GCHandle
        Dim aryConfigurable(Marshal.SizeOf(GetType(Configurable_t)) - 1) As Byte

        Buffer.BlockCopy(Data, Offset, aryConfigurable, 0, aryConfigurable.Length())
        gch_Configurable = GCHandle.Alloc(aryConfigurable, GCHandleType.Pinned)

        ' Increase the offset by the length
        Offset += Marshal.SizeOf(GetType(Configurable_t))

        Me.m_Configurable = CType(Marshal.PtrToStructure(gch_Configurable.AddrOfPinnedObject(), Me.m_Configurable.GetType), Configurable_t)
        gch_Configurable.Free()

    End Sub

End Class


''' <summary>
''' Converts between raw numbers and text by a Type code. The low 15 bits pick the format and bit 15
''' marks a signed value.
''' </summary>
Public Module DisplayHelper

    '#######################
    ' Scale 80 - 99 
    Dim m_TxtLookup As TextLookup

    ''' <summary>
    ''' Seven rows of ten entries, where a row ends at its first empty string. Rows 0–6 hold the
    ''' same text as lookups 80–86. They serve types 300–306 and GetComboStrings.
    ''' </summary>
    Public LookupStrings(,) As String = {{"Off", "On", "", "", "", "", "", "", "", ""},
                                         {"False", "True", "", "", "", "", "", "", "", ""},
                                         {"Forward", "Backward", "", "", "", "", "", "", "", ""},
                                         {"1MBaud", "500KBaud", "250Kbaud", "125KBaud", "", "", "", "", "", ""},
                                         {"No", "Yes", "", "", "", "", "", "", "", ""},
                                         {"R", "N", "1", "2", "3", "4", "5", "6", "7", "8"},
                                         {"None", "Output 1", "Output 2", "Output 3", "Output 4", "Output 5", "Output 6", "Output 7", "Output 8", "Output 9"}}

    ''' <summary>
    ''' Builds fixed lists for types 80–86 and builds type 99 from DiagCodes.txt in the application
    ''' folder. Any failure is logged and reported over oParentForm. Tables added before the failure
    ''' stay, so 80–86 can exist without 99.
    ''' </summary>
    Public Sub LoadTxtLookups(oParentForm As Form)

        Dim DiagCodesFile As StreamReader

        Try

            m_TxtLookup = New TextLookup

            m_TxtLookup.AddTextLookup(80, New String() {"Off", "On"})
            m_TxtLookup.AddTextLookup(81, New String() {"False", "True"})
            m_TxtLookup.AddTextLookup(82, New String() {"Forward", "Backward"})
            m_TxtLookup.AddTextLookup(83, New String() {"1MBaud", "500KBaud", "250Kbaud", "125KBaud"})
            m_TxtLookup.AddTextLookup(84, New String() {"No", "Yes"})
            m_TxtLookup.AddTextLookup(85, New String() {"R", "N", "1", "2", "3", "4", "5", "6", "7", "8"})
            m_TxtLookup.AddTextLookup(86, New String() {"None", "Output 1", "Output 2", "Output 3", "Output 4", "Output 5", "Output 6", "Output 7", "Output 8", "Output 9"})

            DiagCodesFile = New StreamReader(My.Application.Info.DirectoryPath & "\DiagCodes.txt")

            Dim strFaultString() As String = Nothing
            Dim i As Integer
            Dim lineFields As String()

            ' Each line is "code,text", with codes ascending and unique, and gaps are filled so
            ' the index equals the code. Lines "0,A" and "3,B" give {"A","1 (Unknown)","2
            ' (Unknown)","B"}. A first line "2,X" gives {"","1 (Unknown)","X"}. Text after a
            ' second comma is dropped, and a non-numeric code throws into the Catch.
            While DiagCodesFile.EndOfStream <> True

                lineFields = DiagCodesFile.ReadLine.Split(",")
                While i <> CInt(lineFields(0))
                    ReDim Preserve strFaultString(i)
                    If i <> 0 Then
                        strFaultString(i) = String.Format("{0} (Unknown)", i.ToString)
                    Else
                        strFaultString(i) = ""
                    End If
                    i += 1
                End While

                ReDim Preserve strFaultString(i)
                ' After the ReDim Preserve, Length - 1 equals i, so the text lands at its own
                ' code.
                strFaultString(strFaultString.Length() - 1) = lineFields(1)
                i += 1

            End While

            m_TxtLookup.AddTextLookup(99, strFaultString)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            IxbedorMessageFrm.Show(oParentForm, "Error loading helper string", "An error has occured loading helper strings please check your DiagCodes.txt file", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Size is the raw width in bytes and matters only for signed type 0. Integer conversions round
    ''' halves to even and throw OverflowException when out of range, for example 200 with Size 1.
    ''' </summary>
    Public Function GetDisplayString(InputValue As Double, Type As Integer, Size As Integer) As String

        Dim TmpType As Integer
        Dim TmpInt As Integer

        TmpType = Type And &H7FFF

        Select Case TmpType
            Case 0 ' Int
                If (Type And &H8000) <> 0 Then
                    ' Find the size and convert this to a smaller interger
                    Select Case Size
                        Case 1
                            TmpInt = CSByte(InputValue)
                            Return TmpInt.ToString("D0")
                        Case 2
                            TmpInt = CShort(InputValue)
                            Return TmpInt.ToString("D0")
                        Case 4
                            Dim tmp32 As Int32 = CInt(InputValue)
                            Return tmp32.ToString("D0")
                        Case Else
                            TmpInt = CShort(InputValue)
                            Return TmpInt.ToString("D0")
                    End Select
                Else
                    ' Unsigned values pass through Long, so a full UInt32 range displays without
                    ' overflow.
                    Dim tmp64 As Int64 = CLng(InputValue)
                    Return tmp64.ToString("D0")
                End If
            ' D pads with zeros, so 5 under type 2 gives "05".
            Case 1
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("D1")
            Case 2
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("D2")
            Case 3
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("D3")

            ' X pads hex, so 255 under type 24 gives "00FF". A negative value shows the eight hex
            ' digits of its two's complement.
            Case 20
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("X0")
            Case 21
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("X1")
            Case 22
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("X2")
            Case 23
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("X3")
            Case 24
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("X4")

            ' Fixed decimals, so 3.14159 under type 32 gives "3.14".
            Case 30
                Return InputValue.ToString("F0")
            Case 31
                Return InputValue.ToString("F1")
            Case 32
                Return InputValue.ToString("F2")
            Case 33
                Return InputValue.ToString("F3")
            Case 34
                Return InputValue.ToString("F4")

            Case 80 To 100
                ' The key is Type as passed, not the masked TmpType, and the value is rounded to
                ' an index.
                Return m_TxtLookup.GetTextLookup(Type, CInt(InputValue))

            Case 110
                Dim TSDateTime As TimeSpan = New TimeSpan(0) ' Set timespan to 0
                ' The value times 36000 is taken as milliseconds. An input of 100 gives 3,600,000
                ' ms and shows "01:00:00". An input of 2500 gives 90,000,000 ms, which is over a
                ' day, and shows "1:01:00:00".
                TSDateTime = TimeSpan.FromMilliseconds(InputValue * 36000)
                If TSDateTime.Days <> 0 Then
                    Dim sDT(6) As String
                    sDT(0) = TSDateTime.Days.ToString
                    sDT(1) = ":"
                    sDT(2) = TSDateTime.Hours.ToString("00")
                    sDT(3) = ":"
                    sDT(4) = TSDateTime.Minutes.ToString("00")
                    sDT(5) = ":"
                    sDT(6) = TSDateTime.Seconds.ToString("00")
                    Return String.Concat(sDT)
                Else
                    Dim sDT(4) As String
                    sDT(0) = TSDateTime.Hours.ToString("00")
                    sDT(1) = ":"
                    sDT(2) = TSDateTime.Minutes.ToString("00")
                    sDT(3) = ":"
                    sDT(4) = TSDateTime.Seconds.ToString("00")
                    Return String.Concat(sDT)
                End If

            Case 200
                TmpInt = CInt(InputValue)
                Return TmpInt.ToString("X3")

            Case 300 To 350
                ' Only types 300–306 have rows. Other types in this range, or a value outside 0–9,
                ' throw IndexOutOfRangeException.
                Return LookupStrings(Type - 300, CInt(InputValue))

            Case Else
                Return InputValue.ToString
        End Select

    End Function

    Public Function GetLookString(Type As Integer, Value As Integer) As String

        ' Indexes the text table directly, so it needs LoadTxtLookups to have run first.
        Return m_TxtLookup.GetTextLookup(Type, Value)

    End Function

    ''' <summary>
    ''' Returns the leading non-empty entries of one LookupStrings row. Types 300–350 map to row
    ''' Type-300 and all others to row Type-80, so type 83 gives the four baud strings. Types
    ''' mapping outside rows 0–6 throw.
    ''' </summary>
    Public Function GetComboStrings(Type As Integer) As String()
        Dim nlen As Integer
        Dim TmpType As Integer
        Dim tmpConnamefill(LookupStrings.GetUpperBound(1)) As String

        nlen = 0

        If (Type >= 300 And Type <= 350) Then
            TmpType = Type - 300
        Else
            TmpType = Type - 80
        End If

        For i As Integer = 0 To tmpConnamefill.Length - 1

            If LookupStrings(TmpType, i) <> "" Then
                tmpConnamefill(i) = LookupStrings(TmpType, i)
                nlen += 1
            Else
                ' nlen counts the entries filled so far, so this keeps exactly those. Full rows,
                ' such as types 85 and 86, end the loop untrimmed and return all ten.
                ReDim Preserve tmpConnamefill(nlen - 1)
                Exit For
            End If

        Next

        Return tmpConnamefill

    End Function

    ''' <summary>
    ''' Parses text by the family of the masked type, removes Offset, divides by Gain and stores the
    ''' result in ReturnType as T. It returns False only when parsing fails. Range errors from the
    ''' conversions throw instead.
    ''' </summary>
    Public Function SetValueFromString(Of T)(InputValue As String, Type As Integer, Gain As Single, Offset As Single, ByRef ReturnType As T) As Boolean
        Dim TmpType As Integer
        TmpType = Type And &H7FFF

        Select Case TmpType
            Case 0 To 19 ' int
                Dim TmpInt As Long
                If Long.TryParse(InputValue, TmpInt) Then
                    ' Inverts display = raw * Gain + Offset, and the Double result is rounded to
                    ' a Long with halves going to even. With Gain 0.1 and Offset 0, typed 25
                    ' stores 250; with Gain 2, typed 5 stores 2.
                    TmpInt = (TmpInt - CDbl(Offset)) / Gain
                    ' This is to convert to UInt Value
                    If TmpInt < 0 Then
                        ' A negative result is stored as the two's complement of T's width, so -1
                        ' is 65535 in a UInt16 and &HFFFFFFFF in a UInt32.
                        If GetType(T) Is GetType(UInt32) Then
                            ReturnType = DirectCast(Convert.ChangeType(BitConverter.ToUInt32(BitConverter.GetBytes(TmpInt), 0), GetType(T)), T)
                        Else
                            Dim sTmpInt As UInt16 = BitConverter.ToUInt16(BitConverter.GetBytes(TmpInt), 0)
                            ReturnType = DirectCast(Convert.ChangeType(sTmpInt, GetType(T)), T)
                        End If
                    Else
                        ReturnType = DirectCast(Convert.ChangeType(TmpInt, GetType(T)), T)
                    End If

                    Return True
                Else
                    Return False
                End If

            Case 20 To 29 ' hex
                Dim TmpInt As Integer
                ' Only a lowercase "0x" prefix is removed, so "0XFF" fails to parse and returns
                ' False. The scaled result is rounded into an Integer. A negative result throws
                ' when T is unsigned.
                If Integer.TryParse(InputValue.Replace("0x", ""), System.Globalization.NumberStyles.AllowHexSpecifier, Nothing, TmpInt) Then
                    TmpInt = (TmpInt - Offset) / Gain
                    ReturnType = DirectCast(Convert.ChangeType(TmpInt, GetType(T)), T)

                    Return True
                Else
                    Return False
                End If

            Case 30 To 39 ' float
                Dim TmpFloat As Single
                If Single.TryParse(InputValue, TmpFloat) Then
                    ' Uses the same inverse as the int case, then rounds to a whole raw number.
                    ' For example, "1.5" with Gain 0.1 stores 15.
                    TmpFloat = (TmpFloat - Offset) / Gain
                    TmpFloat = CInt(TmpFloat) ' Remove any decimal place
                    If TmpFloat < 0 AndAlso GetType(T) Is GetType(UInt32) Then
                        ' A negative result in a UInt32 is stored as its 32-bit two's complement.
                        ReturnType = DirectCast(Convert.ChangeType(BitConverter.ToUInt32(BitConverter.GetBytes(CInt(TmpFloat)), 0), GetType(T)), T)
                        Return True
                    End If
                    ' Other types of T keep the low 16 bits, so -1 becomes 65535.
                    If TmpFloat < 0 Then TmpFloat = (BitConverter.ToUInt16((BitConverter.GetBytes(CInt(TmpFloat))), 0))
                    ReturnType = DirectCast(Convert.ChangeType(TmpFloat, GetType(T)), T)

                    Return True
                Else
                    Return False
                End If

            ' Gain and Offset are not applied. Values of 2046 and above become 2046 and zero
            ' becomes 1, so "FFF" stores 2046 and "0" stores 1.
            Case 200 ' binary in hex
                Dim TmpInt As Integer
                If Integer.TryParse(InputValue.Replace("0x", ""), System.Globalization.NumberStyles.AllowHexSpecifier, Nothing, TmpInt) Then
                    If TmpInt >= 2046 Then
                        TmpInt = 2046
                    End If
                    If TmpInt = 0 Then
                        TmpInt = 1
                    End If
                    ReturnType = DirectCast(Convert.ChangeType(TmpInt, GetType(T)), T)

                    Return True
                Else
                    Return False
                End If

            Case Else
                Dim TmpInt As Integer
                ' Parses plain decimal text, and halves in the scaled result round to even.
                If Integer.TryParse(InputValue, TmpInt) Then
                    TmpInt = (TmpInt - Offset) / Gain
                    ReturnType = DirectCast(Convert.ChangeType(TmpInt, GetType(T)), T)

                    Return True
                Else
                    Return False
                End If
        End Select

    End Function

End Module

''' <summary>
''' Holds a test record, made of a name field, a test number and two arrays, that is read and
''' written whole. TestOn and the variant list exist only on the object.
''' </summary>
Public Class FunctionTest

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure FunctionTest_t
        ''' <summary>
        ''' With the default Ansi character set this is 16 bytes, one of them the terminator, so at
        ''' most 15 characters are marshalled. That makes the whole record 36 bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)>
        Public Name As String
        Public TestNumber As UInt32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Public NUFAY As UInt32()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Public TabGroups As UInt16()
    End Structure

    Public m_FuncTest As FunctionTest_t
    ''' <summary>
    ''' Not part of FunctionTest_t, so it is never read from or written to the byte stream.
    ''' </summary>
    Dim m_TestOn As Boolean = False 'Boolean flag that dictates which test we should run
    Dim m_lstHideFromVariant As New List(Of String) ' This is a list of the variant names that this parameter should be hidden from

    Public ReadOnly Property Name As String
        Get
            Return m_FuncTest.Name
        End Get
    End Property

    Public Property TabGroups As UInt16()
        Get
            Return m_FuncTest.TabGroups
        End Get
        Set(value As UInt16())
            m_FuncTest.TabGroups = value
        End Set
    End Property

    Public ReadOnly Property TestNumber As UInt32
        Get
            Return m_FuncTest.TestNumber
        End Get
    End Property

    Public Property TestOn As Boolean
        Get
            Return m_TestOn
        End Get
        Set(value As Boolean)
            m_TestOn = value
        End Set
    End Property

    Public Property HideFromVariant As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    Public Sub New()
        ' The array sizes match SizeConst 2 and 4, so the marshaller gets arrays of the declared
        ' lengths.
        ReDim m_FuncTest.NUFAY(1)
        ReDim m_FuncTest.TabGroups(3)
    End Sub

    ''' <summary>
    ''' Reads the 36-byte record whole, with no layout split, and advances Offset by that size.
    ''' </summary>
    Public Sub New(Data() As Byte, ByRef Offset As Integer, CFGLevel As Integer)

        Dim gch_FuncTest As GCHandle
        Dim aryFuncTest(Marshal.SizeOf(GetType(FunctionTest_t)) - 1) As Byte

        Buffer.BlockCopy(Data, Offset, aryFuncTest, 0, aryFuncTest.Length())
        gch_FuncTest = GCHandle.Alloc(aryFuncTest, GCHandleType.Pinned)

        ' Increase the offset by the length
        Offset += Marshal.SizeOf(GetType(FunctionTest_t))

        Me.m_FuncTest = CType(Marshal.PtrToStructure(gch_FuncTest.AddrOfPinnedObject(), Me.m_FuncTest.GetType), FunctionTest_t)
        gch_FuncTest.Free()
    End Sub

    ''' <summary>
    ''' Follows the same pattern as Configureable32Bit.ToByteArray but has no version split. Data
    ''' must already have 36 bytes free at Offset.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, Version As Integer)

        Dim aryFuncTest(Marshal.SizeOf(GetType(FunctionTest_t)) - 1) As Byte
        Dim pnt_FuncTest As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FunctionTest_t)))

        Marshal.StructureToPtr(Me.m_FuncTest, pnt_FuncTest, False)
        Marshal.Copy(pnt_FuncTest, aryFuncTest, 0, Marshal.SizeOf(GetType(FunctionTest_t)))
        Marshal.FreeHGlobal(pnt_FuncTest)
        Buffer.BlockCopy(aryFuncTest, 0, Data, Offset, aryFuncTest.Length())
        ' Increase the offset by the structure length
        Offset += aryFuncTest.Length()
    End Sub

End Class
