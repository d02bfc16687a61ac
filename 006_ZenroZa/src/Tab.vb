Imports System.Runtime.InteropServices
''' <summary>
''' Details for a tab
''' </summary>
Public Class Tab

    ''' <summary>
    ''' Details for a tab
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure Tabs_t
        ' TAB STRUCTURE
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public Name As String
        ''' <summary>
        ''' Pack 1 gives 20 bytes per record: Name 16, TabNumber 2, Padding 2.
        ''' </summary>
        Public TabNumber As UInt16                  '// SEQUENTIAL TAB DEFINITION #
        Public Padding As UInt16
    End Structure


    Public m_Tab As Tabs_t
    Private m_lstHideFromVariant As New List(Of String)


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads one 20-byte record and advances Offset by 20. If fewer than 20 bytes remain, BlockCopy
    ''' throws before Offset changes.
    ''' </summary>
    Public Sub New(Data() As Byte, ByRef Offset As Integer)

        ' read mem.seg. svrfile to get the Tab Codes and Tab definitions
        Dim DataPtr As GCHandle
        Dim b((Marshal.SizeOf(m_Tab) - 1)) As Byte

        'Read in the raw data
        Buffer.BlockCopy(Data, Offset, b, 0, b.Length)

        'Pin the array of bytes, start marshalling
        DataPtr = GCHandle.Alloc(b, GCHandleType.Pinned)

        Offset = Offset + Marshal.SizeOf(m_Tab)
        m_Tab = Marshal.PtrToStructure(DataPtr.AddrOfPinnedObject(), m_Tab.GetType)

        DataPtr.Free()

    End Sub

    Public Property Name() As String
        Get
            Return m_Tab.Name
        End Get
        Set(value As String)
            m_Tab.Name = value
        End Set
    End Property

    Public Property ID() As UInt16
        Get
            Return m_Tab.TabNumber
        End Get
        Set(value As UInt16)
            m_Tab.TabNumber = value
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

End Class
