Imports System.Runtime.InteropServices
''' <summary>
''' Details of a display source
''' </summary>
Public Class Source
    ''' <summary>
    ''' Details of a display source
    ''' ICD SPEC REFERENCE
    ''' ======================
    ''' version 6  :section 7 
    ''' version 7  :section 7 
    ''' version 8  :section 7 
    ''' version 9  :section 7 
    ''' version 10 :section 7 
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure Source_t
                                                    '// SOURCE DEFINITION STRUCTURE
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Name As String     '// USER SOURCE LONG NAME
        ''' <summary>
        ''' With Pack 1 and 16-byte ANSI strings the struct marshals to 56 bytes: Name 0-15, VarAdd
        ''' 16, Gain 20, Offset 24, Type 28, LinkGain 30, NUFAY 31, Units 32-39, TabGroups 40-55.
        ''' </summary>
        Public VarAdd As UInt32                     '// DATA SOURCE SERVER VARIABLE ADDRESS
        Public Gain As Single                       '// CONVERSION GAIN
        Public Offset As Single                     '// CONVERSION OFFSET
        Public Type As UInt16                       '// DATA TYPE AND UNITS
        Public LinkGain As Byte                     '// ID of the Source Gain if it is Linked
        Public NUFAY As Byte                        '// ID of the Source Beyond which the LinkGain will be applicable
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> Public Units As String      '// Data Units
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public TabGroups() As UInt16      '// TAB version 2
    End Structure

    Public m_Source As Source_t

    Private m_Value As UInt32
    Private m_sHelperText As String = ""
    Private m_lstHideFromVariant As New List(Of String)

#Region "Constructors"
    Public Sub New()
        ' Eight elements, matching SizeConst, so the struct can be marshalled.
        ReDim m_Source.TabGroups(7)

    End Sub

    ''' <summary>
    ''' Reads one record at Offset and advances Offset past it. Versions before 8 read all 56 bytes.
    ''' </summary>
    Public Sub New(Data() As Byte, ByRef Offset As Integer, Version As Integer)
        Dim DataPtr As GCHandle
        Dim b((Marshal.SizeOf(m_Source) - 1)) As Byte

        '// Read in the raw data
        '-- Have to remove the extra padding at the end
        '   AND shift it to the end of the byte array
        If (8 <= Version) Then
            ' From version 8, bytes 0-23 fill Name, VarAdd and Gain, and the next 20 bytes fill
            ' Type through the first four TabGroups. The conversion Offset field and TabGroups 4-7
            ' stay zero.
            Buffer.BlockCopy(Data, Offset, b, 0, 24)
            Buffer.BlockCopy(Data, Offset + 24, b, 28, 20)
        Else
            Buffer.BlockCopy(Data, Offset, b, 0, b.Length)
        End If

        '// Pin the array of bytes, start marshalling
        DataPtr = GCHandle.Alloc(b, GCHandleType.Pinned)

        If (8 <= Version) Then
            ' For example, 56 - 12 = 44 bytes are consumed per record in version 8 and later.
            Offset = Offset + (Marshal.SizeOf(m_Source) - 12)
        Else
            Offset = Offset + Marshal.SizeOf(m_Source)
        End If
        m_Source = Marshal.PtrToStructure(DataPtr.AddrOfPinnedObject(), m_Source.GetType)

        DataPtr.Free()
    End Sub
#End Region

    ''' <summary>
    ''' Mirrors the reader. Version 8 and later writes 44 bytes and drops the conversion Offset and
    ''' TabGroups 4-7. Data is not resized, so it must already hold the record.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, Version As Integer)
        Dim ByteBuf As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(m_Source))
        Dim ByteArr(Marshal.SizeOf(m_Source) - 1) As Byte

        Marshal.StructureToPtr(m_Source, ByteBuf, False)
        Marshal.Copy(ByteBuf, ByteArr, 0, Marshal.SizeOf(m_Source))
        Marshal.FreeHGlobal(ByteBuf)

        If (8 <= Version) Then
            Buffer.BlockCopy(ByteArr, 0, Data, Offset, 24)
            Buffer.BlockCopy(ByteArr, 28, Data, Offset + 24, 20)

            Offset = Offset + (ByteArr.Length - 12)
        Else
            Buffer.BlockCopy(ByteArr, 0, Data, Offset, ByteArr.Length)

            Offset = Offset + ByteArr.Length
        End If
    End Sub


    Public Property TabGroups() As UInt16()
        Get
            Return m_Source.TabGroups
        End Get
        Set(value() As UInt16)
            m_Source.TabGroups = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_Source.Name
        End Get
        Set(value As String)
            m_Source.Name = value
        End Set
    End Property

    Public Property Units() As String
        Get
            ' An empty Units string reads back as a single space.
            Return IIf(String.IsNullOrEmpty(m_Source.Units), " ", m_Source.Units).ToString()
        End Get
        Set(value As String)
            m_Source.Units = value
        End Set
    End Property

    Public Property Type() As UInt16
        Get
            Return m_Source.Type
        End Get
        Set(value As UInt16)
            m_Source.Type = value
        End Set
    End Property

    Public ReadOnly Property Value() As String
        Get
            ' Scales the raw value before formatting: raw 100 with Gain 0.5 and Offset 2 gives 52.
            Return DisplayHelper.GetDisplayString(m_Value * m_Source.Gain + m_Source.Offset, m_Source.Type, 2)
        End Get
    End Property

    Public ReadOnly Property VarAddr As UInt32
        Get
            Return m_Source.VarAdd
        End Get
    End Property

    Public ReadOnly Property LinkGain As UInt32
        Get
            Return m_Source.LinkGain
        End Get
    End Property

    Public Property HelperText As String
        Get
            Return m_sHelperText
        End Get
        Set(ByVal value As String)
            m_sHelperText = value
        End Set
    End Property

    Public Property HideFromVariant() As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    Public Sub UpdateValue(ByVal value As UInt32)
        m_Value = value
    End Sub

End Class
