Imports System.Runtime.InteropServices
''' <summary>
''' Class which contains the string table datatype and its accessors
''' </summary>
''' <remarks>Contains the datatype to define a Stringtable</remarks>
Public Class StringTable


    ''' <summary>
    ''' Pack 1 gives 48 bytes per record: Name 16, StrText 16, Len plus three unused words 8, and
    ''' four TabGroups 8.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Public Structure StringTable_t    '// STRING TABLE DEFINITION STRUCTURE
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Name As String    '// USER NAME OF STRING TABLE
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public StrText As String 'Holds a string table
        Public Len As UInt16            '// Length of string 1 to 15
        Public NUFAY_1 As UInt16        '// NOT USED - FOR ALLIGNMENT ONLY
        Public NUFAY_2 As UInt16        '// NOT USED - FOR ALLIGNMENT ONLY
        Public NUFAY_3 As UInt16        '// NOT USED - FOR ALLIGNMENT ONLY
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public TabGroups() As UInt16 '// TAB
    End Structure


    ''' <summary>
    ''' FlashConfig TextBox object to contain Stringtables available
    ''' Class to store a string table
    ''' </summary>
    ''' <remarks>ICD SPEC Section 9.11 </remarks>
    Public m_StringTable As StringTable_t


    Private m_lstHideFromVariant As New List(Of String)

#Region "Constructors"

    Public Sub New()
        ' Four elements, matching SizeConst.
        ReDim m_StringTable.TabGroups(3)
    End Sub

    ''' <summary>
    ''' Reads one 48-byte record; Version is not consulted. Offset advances only after the copy, so
    ''' a short Data array throws with Offset unchanged.
    ''' </summary>
    Public Sub New(Data() As Byte, ByRef Offset As Integer, Version As Integer)
        Dim DataPtr As GCHandle
        Dim b((Marshal.SizeOf(m_StringTable) - 1)) As Byte

        '// Read in the raw data
        Buffer.BlockCopy(Data, Offset, b, 0, b.Length)

        '// Pin the array of bytes, start marshalling
        DataPtr = GCHandle.Alloc(b, GCHandleType.Pinned)

        Offset = Offset + Marshal.SizeOf(m_StringTable)
        m_StringTable = Marshal.PtrToStructure(DataPtr.AddrOfPinnedObject(), m_StringTable.GetType)

        DataPtr.Free()

    End Sub

#End Region

#Region "Properties & Accessors"

    Public Property Name() As String
        Get
            Return m_StringTable.Name
        End Get
        Set(value As String)
            ' Fifteen characters leave room for the terminator in the 16-byte field.
            If (15 < value.Length) Then
                m_StringTable.Name = value.Substring(0, 15)
            Else
                m_StringTable.Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text of the string
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StringText() As String
        Get
            Return m_StringTable.StrText
        End Get
        Set(value As String)
            ' Len caps the text, and Len 0 falls back to the 15-character field limit. For
            ' example, Len 5 with "Hello World" stores "Hello", and Len 0 with a 20-character
            ' value stores its first 15.
            If (value.Length > m_StringTable.Len) Then
                If (0 = m_StringTable.Len) Then
                    'Ixbedor.screencfg switching to use of StrText & Len appending of null char 
                    'to end of string in saveStringTables() is not required
                    m_StringTable.StrText = If(15 < value.Length, value.Substring(0, 15), value)
                Else
                    m_StringTable.StrText = value.Substring(0, CInt(m_StringTable.Len))
                End If
            Else
                'Ixbedor.screencfg switching to use of StrText & Len appending of null char 
                'to end of string in saveStringTables() is not required
                m_StringTable.StrText = value
            End If
        End Set
    End Property

    Public Property TabGroups() As UInt16()
        Get
            Return m_StringTable.TabGroups
        End Get
        Set(value() As UInt16)
            m_StringTable.TabGroups = value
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

#End Region


End Class
