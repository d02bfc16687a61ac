''' <summary>
''' Defines one transmitted CAN message: its ID, name, rate, data length and ten data slots, each
''' taking a bit range from a source address. The whole definition is a packed CANLayout_t marshaled
''' from a configuration byte buffer. Display names for the ten sources live in a separate managed
''' array indexed the same way. Indexed properties read and write DataVals(i) in place, so the slot
''' arrays must exist before use; the parameterless constructor creates them. The = and &lt;&gt;
''' operators compare message settings and slot layouts.
''' </summary>
Public Class CANOutput
    ''' <summary>
    ''' 28 bytes per slot with Pack:=1: a UInt32 source address, four UInt16 fields, a UInt32 mask
    ''' and three UInt32 spares.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> Public Structure CANDataOP_t
        Public SourceAddr As UInt32
        Public SourceSize As UInt16
        Public StartBits As UInt16
        Public LenBits As UInt16
        Public isBigEndian As UInt16
        Public Mask As UInt32
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public Spare() As UInt32
    End Structure

    ''' <summary>
    ''' 316 bytes with Pack:=1: 36 bytes of header fields followed by ten 28-byte CANDataOP_t slots.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> Public Structure CANLayout_t
        Public SID As UInt32
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=16)> Public Name As String
        Public IsExt As UInt16
        Public OPRate As UInt16
        Public TmrSrc As UInt32
        Public Port As UInt16
        Public DLC As UInt16
        Public Padding2 As UInt32
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public DataVals() As CANDataOP_t
    End Structure

#Region "Class Variables"
    Public m_CANOuput As CANLayout_t
    ''' <summary>
    ''' Ten names, index-matched to DataVals. They are not part of the 316 bytes read by the byte
    ''' constructor.
    ''' </summary>
    Private m_SourceNames(9) As String
    Private m_CANTxIndex As Integer
    Private m_lstHideFromVariant As New List(Of String)
#End Region

#Region "Properties"
    Public Property MessageName() As String
        Get
            Return (Me.m_CANOuput.Name)
        End Get
        Set(ByVal Value As String)
            ' Truncated to 15 characters to fit the 16-character fixed name field with its
            ' terminating null.
            If (Value.Length > 15) Then
                Value = Value.Substring(0, 15)
            End If
            Me.m_CANOuput.Name = Value
        End Set
    End Property
    Public Property MessageID() As String
        Get
            ' At least three hex digits. The setter parses hex with or without 0x and throws on
            ' non-hex text.
            Return "0x" + Me.m_CANOuput.SID.ToString("X3")
        End Get
        Set(ByVal Value As String)
            Dim NewID As UInt32 = UInt32.Parse(Value.ToLower().Replace("0x", ""), System.Globalization.NumberStyles.AllowHexSpecifier)
            Me.m_CANOuput.SID = NewID
        End Set
    End Property
    Public Property MessageRate() As UInt16
        Get
            Return (Me.m_CANOuput.OPRate)
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANOuput.OPRate = Value
        End Set
    End Property
    Public Property MessageExtended() As Boolean
        Get
            Return (Me.m_CANOuput.IsExt <> 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.m_CANOuput.IsExt = 1
            Else
                Me.m_CANOuput.IsExt = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Default property, so an instance can be indexed directly as output(i); valid indices are 0
    ''' to 9.
    ''' </summary>
    Default Public Property SourceNames(ByVal i As Integer) As String
        Get
            Return (Me.m_SourceNames(i))
        End Get
        Set(ByVal Value As String)
            Me.m_SourceNames(i) = Value
        End Set
    End Property
    ''' <summary>
    ''' DataVals is an array of structures, so this writes into the stored slot itself rather than
    ''' into a copy.
    ''' </summary>
    Public Property MessageStartBit(ByVal i As Integer) As UInt16
        Get
            Return (Me.m_CANOuput.DataVals(i).StartBits)
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANOuput.DataVals(i).StartBits = Value
        End Set
    End Property
    Public Property MessageLengthBits(ByVal i As Integer) As UInt16
        Get
            Return (Me.m_CANOuput.DataVals(i).LenBits)
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANOuput.DataVals(i).LenBits = Value
        End Set
    End Property
    Public Property MessageSource(ByVal i As Integer) As UInt32
        Get
            Return (Me.m_CANOuput.DataVals(i).SourceAddr)
        End Get
        Set(ByVal Value As UInt32)
            Me.m_CANOuput.DataVals(i).SourceAddr = Value
        End Set
    End Property
    Public Property MessageSourceSize(ByVal i As Integer) As UInt16
        Get
            Return (Me.m_CANOuput.DataVals(i).SourceSize)
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANOuput.DataVals(i).SourceSize = Value
        End Set
    End Property
    Public Property MessageIsBigEndian(ByVal i As Integer) As Boolean
        Get
            Return (Me.m_CANOuput.DataVals(i).isBigEndian <> 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.m_CANOuput.DataVals(i).isBigEndian = 1
            Else
                Me.m_CANOuput.DataVals(i).isBigEndian = 0
            End If
        End Set
    End Property
    Public Property MessageMask(ByVal i As Integer) As UInt32
        Get
            Return (Me.m_CANOuput.DataVals(i).Mask)
        End Get
        Set(ByVal Value As UInt32)
            Me.m_CANOuput.DataVals(i).Mask = Value
        End Set
    End Property
    Public Property DLC() As UInt16
        Get
            Return Me.m_CANOuput.DLC
        End Get
        Set(ByVal Value As UInt16)
            ' Clamped to at most 8 bytes, so 12 is stored as 8 and 5 stays 5.
            If Value > 8 Then
                Value = 8
            End If
            Me.m_CANOuput.DLC = Value
        End Set
    End Property
    Public Property CANTxIndex() As Integer
        Get
            Return Me.m_CANTxIndex
        End Get
        Set(ByVal Value As Integer)
            Me.m_CANTxIndex = Value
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
        ' Need to enusre we have enough memory allocated to our arrays
        Me.m_CANOuput.DataVals = New CANDataOP_t(9) {}
        ' Each Spare gets three elements to match its SizeConst, so a new instance holds the same
        ' set of arrays as one read from bytes.
        For i As Integer = 0 To 9
            Me.m_CANOuput.DataVals(i).Spare = New UInt32(2) {}
        Next
    End Sub

    Public Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal CFGLevel As Integer)
        Dim gch As System.Runtime.InteropServices.GCHandle
        Dim byData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_CANOuput) - 1) As Byte

        ' Reads all 316 bytes in one block and throws if fewer remain after Offset. PtrToStructure
        ' builds the DataVals and Spare arrays itself.
        Buffer.BlockCopy(Data, Offset, byData, 0, byData.Length)
        gch = System.Runtime.InteropServices.GCHandle.Alloc(byData, System.Runtime.InteropServices.GCHandleType.Pinned)
        Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_CANOuput)
        Me.m_CANOuput = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), Me.m_CANOuput.GetType()), CANLayout_t)
        ' Levels below 13 get a DLC of 8, whatever the stored bytes held.
        If (CFGLevel < 13) Then
            Me.DLC = 8
        End If
        gch.Free()
    End Sub

    ''' <summary>
    ''' Equality covers ID, extended flag, DLC, rate, name and, for each slot, start bit, bit length
    ''' and byte order. A slot's source counts as equal if either the addresses or the source names
    ''' match, so the same named source at a different address is not a difference. Source size,
    ''' mask, timer source and port are not compared.
    ''' </summary>
    Public Shared Operator =(ByVal a As CANOutput, ByVal b As CANOutput) As Boolean
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If
        If (a Is Nothing Or b Is Nothing) Then
            Return False
        End If
        If a.MessageID <> b.MessageID Then Return False
        If a.MessageExtended <> b.MessageExtended Then Return False
        If a.DLC <> b.DLC Then Return False
        If a.MessageRate <> b.MessageRate Then Return False
        If a.MessageName <> b.MessageName Then Return False

        ' The loop length comes from a's slot array; both sides have ten slots once constructed.
        For i As Integer = 0 To a.m_CANOuput.DataVals.Count - 1
            If (a.MessageSource(i) <> b.MessageSource(i)) Then
                If (a.SourceNames(i) <> b.SourceNames(i)) Then
                    Return False
                End If
            End If
            If (a.MessageStartBit(i) <> b.MessageStartBit(i)) Then
                Return False
            End If
            If (a.MessageLengthBits(i) <> b.MessageLengthBits(i)) Then
                Return False
            End If
            If (a.MessageIsBigEndian(i) <> b.MessageIsBigEndian(i)) Then
                Return False
            End If
        Next

        Return True
    End Operator

    Public Shared Operator <>(ByVal a As CANOutput, ByVal b As CANOutput) As Boolean
        Return Not (a = b)
    End Operator
#End Region

End Class
