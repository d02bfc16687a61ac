''' <summary>
''' Holds one named group decoded from a packed 20-byte record: a 16-byte name, a 16-bit group
''' number and a 16-bit value exposed read-only as SortValue. The byte constructor copies the record
''' from Data at Offset into a pinned buffer, marshals it into Groups_t and advances Offset by 20,
''' so repeated calls with the same Offset variable read consecutive records. Name and ID read and
''' write the structure directly, while HideFromVariant lives only in the object and is not part of
''' the record. The empty constructor leaves every field at its default.
''' </summary>
Public Class Group

    Property Name() As String
        Get
            Return m_Group.Name
        End Get
        Set(ByVal value As String)
            m_Group.Name = value
        End Set
    End Property

    Property ID() As UShort
        Get
            Return m_Group.GroupNumber
        End Get
        Set(ByVal value As UShort)
            m_Group.GroupNumber = value
        End Set
    End Property
    ReadOnly Property SortValue() As UShort
        Get
            Return m_Group.Padding
        End Get
    End Property

    Private m_lstHideFromVariant As New List(Of String)
    Property HideFromVariant() As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(ByVal value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    Public m_Group As Groups_t

    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Structure Groups_t
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=16)> _
        Public Name As String
        Public GroupNumber As UShort
        Public Padding As UShort
    End Structure

    Sub New()

    End Sub


    Sub New(ByVal Data() As Byte, ByRef Offset As Integer)

        Dim gcHandle As Runtime.InteropServices.GCHandle
        Dim byteValue(System.Runtime.InteropServices.Marshal.SizeOf(m_Group) - 1) As Byte

        Buffer.BlockCopy(Data, Offset, byteValue, 0, byteValue.Length)
        gcHandle = Runtime.InteropServices.GCHandle.Alloc(byteValue, System.Runtime.InteropServices.GCHandleType.Pinned)

        Offset = Offset + Runtime.InteropServices.Marshal.SizeOf(m_Group)

        m_Group = CType(Runtime.InteropServices.Marshal.PtrToStructure(gcHandle.AddrOfPinnedObject(), m_Group.GetType), Groups_t)

        gcHandle.Free()

    End Sub


End Class
