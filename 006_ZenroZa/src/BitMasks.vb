''' <summary>
''' Holds one bit-mask definition (a name, a source variable ID and a mask) as a packed 24-byte
''' structure that is read from and written back to a configuration byte buffer at a caller-held
''' offset. The byte constructor and ToByteArray share one Offset convention. Each consumes or
''' produces exactly Marshal.SizeOf(BitMask_t) bytes and advances Offset by that amount, so records
''' can be chained one after another. Shift gives the position of the mask's lowest set bit, for
''' aligning a masked value.
''' </summary>
<Serializable> _
Public Class BitMasks

    <Serializable> _
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> Public Structure BitMask_t
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=16)> Public Name As String		''Ascii String, Name of Variable
        Public SourceAdd As UInt32			'Source Variable ID
        Public BitMask As UInt32			' Value for Masking
    End Structure

#Region "Class Variables"
    ''' <summary>
    ''' Public so callers can fill the marshaled record directly; the read-only properties below
    ''' only expose its fields.
    ''' </summary>
    Public m_BitMask As BitMask_t
    Private m_iVariableIndex As Integer = 0
    Private m_lstHideFromVariant As New List(Of String)
#End Region

#Region "Properties"
    Public ReadOnly Property Mask As UInt32
        Get
            Return m_BitMask.BitMask
        End Get
    End Property

    Public ReadOnly Property Shift As UInt32
        Get
            ' A zero mask has no set bit. Without this return the loop below would never end,
            ' because UInt32 shift counts wrap.
            If Mask = 0 Then Return 0

            ' Counts trailing zero bits. For Mask &H0F0, bits 0 to 3 are clear and bit 4 is set,
            ' so Shift is 4.
            Dim bitIdx As Integer = 0
            While ((Mask >> bitIdx) And 1) <> 1
                bitIdx += 1
            End While

            Return bitIdx
        End Get
    End Property

    Public ReadOnly Property SrcAddress As UInt32
        Get
            Return m_BitMask.SourceAdd
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return m_BitMask.Name
        End Get
    End Property
    Public Property VariableIndex() As Integer
        Get
            Return Me.m_iVariableIndex
        End Get
        Set(ByVal Value As Integer)
            Me.m_iVariableIndex = Value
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

    End Sub

    Public Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal CFGLevel As Integer)
        Dim gch As System.Runtime.InteropServices.GCHandle
        Dim byData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_BitMask) - 1) As Byte

        ' Throws if fewer than SizeOf bytes remain after Offset.
        Buffer.BlockCopy(Data, Offset, byData, 0, byData.Length)
        ' Pinned so the address handed to PtrToStructure stays fixed while the bytes are
        ' marshaled; the handle is freed right after.
        gch = System.Runtime.InteropServices.GCHandle.Alloc(byData, System.Runtime.InteropServices.GCHandleType.Pinned)
        Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_BitMask)
        Me.m_BitMask = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), Me.m_BitMask.GetType()), BitMask_t)
        gch.Free()

    End Sub

    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim iPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_BitMask)) ' allocate it with same size as struct
        Dim byData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_BitMask) - 1) As Byte ' convert to byte array
        System.Runtime.InteropServices.Marshal.StructureToPtr(Me.m_BitMask, iPtr, False) ' convert from struct
        System.Runtime.InteropServices.Marshal.Copy(iPtr, byData, 0, System.Runtime.InteropServices.Marshal.SizeOf(Me.m_BitMask)) ' copy from unmanaged memory to managed array
        System.Runtime.InteropServices.Marshal.FreeHGlobal(iPtr) 'keep the memory alloc under control
        ' Data must already have room for the record at Offset; BlockCopy throws rather than
        ' growing the array.
        Buffer.BlockCopy(byData, 0, Data, Offset, byData.Length)
        Offset += byData.Length
    End Sub
#End Region

End Class
