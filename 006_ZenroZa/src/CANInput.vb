''' <summary>
''' Describes one received CAN signal: which message ID, port and bit range to extract, plus the
''' latest decoded value for display. The packed CANInput_t record is marshaled straight from a
''' configuration byte buffer, and older configuration levels are handled as a record two bytes
''' shorter. Properties turn the record's UInt16 flag fields into Booleans and the message ID into a
''' hex string. UpdateValue feeds a raw Int32 to the ValueBits, ValueDec and ValueHex displays. The
''' = and &lt;&gt; operators compare signal definitions, not current values.
''' </summary>
Public Class CANInput

    ''' <summary>
    ''' Packed to 40 bytes: a 16-byte name, two UInt32, six UInt16 and a final UInt32. Getters treat
    ''' any nonzero flag as True; setters write 1 or 0.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> Public Structure CANInput_t
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=16)> Public Name As String
        Public DataAddr As UInt32
        Public MsgID As UInt32
        Public StartBit As UInt16
        Public Len As UInt16
        Public BigEndian As UInt16
        Public IsExt As UInt16
        Public IsSigned As UInt16
        Public CANPort As UInt16
        Public LastCANTime As UInt32
    End Structure

#Region "Class Variables"
    ''' <summary>
    ''' Latest raw value from UpdateValue; it is never scaled, only formatted by the Value
    ''' properties.
    ''' </summary>
    Private m_Value As Int32
    Private m_CANRxIndex As Int32
    Private m_lstHideFromVariant As New List(Of String)
    Public m_CANInput As CANInput_t
#End Region

#Region "Properties"
    Public Property Name() As String
        Get
            Return Me.m_CANInput.Name
        End Get
        Set(ByVal Value As String)
            ' Keeps at most 15 characters, since the 16-character fixed field must also carry the
            ' marshaler's terminating null.
            If (Value.Length > 15) Then
                Me.m_CANInput.Name = Value.Substring(0, 15)
            Else
                Me.m_CANInput.Name = Value
            End If
        End Set
    End Property
    Public Property MessageID() As String
        Get
            ' Pads to at least three hex digits, so MsgID 2024 gives "0x7E8" and 5 gives "0x005";
            ' longer extended IDs print in full.
            Return "0x" + Me.m_CANInput.MsgID.ToString("X3")
        End Get
        Set(ByVal Value As String)
            ' Accepts the ID with or without a 0x prefix, in any case, so "0X7e8" becomes 2024.
            ' Non-hex text throws from UInt32.Parse and leaves MsgID unchanged.
            Dim NewID As UInt32 = UInt32.Parse(Value.ToLower().Replace("0x", ""), System.Globalization.NumberStyles.AllowHexSpecifier)
            Me.m_CANInput.MsgID = NewID
        End Set
    End Property
    Public Property StartBit() As UInt16
        Get
            Return Me.m_CANInput.StartBit
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANInput.StartBit = Value
        End Set
    End Property
    Public Property Length() As UInt16
        Get
            Return (Me.m_CANInput.Len)
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANInput.Len = Value
        End Set
    End Property
    Public Property IsBigEndian() As Boolean
        Get
            Return (Me.m_CANInput.BigEndian <> 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.m_CANInput.BigEndian = 1
            Else
                Me.m_CANInput.BigEndian = 0
            End If
        End Set
    End Property
    Public Property IsExtendedID() As Boolean
        Get
            Return (Me.m_CANInput.IsExt <> 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.m_CANInput.IsExt = 1
            Else
                Me.m_CANInput.IsExt = 0
            End If
        End Set
    End Property
    Public Property IsSigned() As Boolean
        Get
            Return Me.m_CANInput.IsSigned <> 0
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Me.m_CANInput.IsSigned = 1
            Else
                Me.m_CANInput.IsSigned = 0
            End If
        End Set
    End Property
    Public Property Port() As UInt16
        Get
            Return Me.m_CANInput.CANPort
        End Get
        Set(ByVal Value As UInt16)
            Me.m_CANInput.CANPort = Value
        End Set
    End Property
    Public Property CANRxIndex() As Int32
        Get
            Return Me.m_CANRxIndex
        End Get
        Set(ByVal Value As Int32)
            Me.m_CANRxIndex = Value
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public ReadOnly Property ValueBits() As String
        Get
            Return (Me.m_Value.ToString() + " bits")
        End Get
    End Property
    Public ReadOnly Property ValueDec() As String
        Get
            Return (Me.m_Value.ToString())
        End Get
    End Property
    Public ReadOnly Property ValueHex() As String
        Get
            ' Signals shorter than 16 bits show at least two hex digits, longer ones at least
            ' four: 255 shows as 0xFF at 8 bits and 0x00FF at 16 bits. A negative value prints all
            ' eight digits of its two's-complement form.
            If (Me.Length < 16) Then
                Return ("0x" + Me.m_Value.ToString("X2"))
            Else
                Return ("0x" + Me.m_Value.ToString("X4"))
            End If
        End Get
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
        Dim byData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_CANInput) - 1) As Byte

        ' Configuration levels below 7 store this record two bytes shorter than CANInput_t, so 38
        ' bytes are consumed instead of 40.
        If (CFGLevel < 7) Then

            ' If a full 40-byte read would run past the array, only 38 bytes are copied and the
            ' last two structure bytes stay zero.
            If Offset + byData.Length > Data.Length Then
                Dim byTemp(byData.Length - 1) As Byte

                Buffer.BlockCopy(Data, Offset, byTemp, 0, byData.Length - 2)
                Buffer.BlockCopy(byTemp, 0, byData, 0, byData.Length)

                gch = System.Runtime.InteropServices.GCHandle.Alloc(byData, System.Runtime.InteropServices.GCHandleType.Pinned)
                Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_CANInput)
                Me.m_CANInput = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), Me.m_CANInput.GetType()), CANInput_t)
                ' Net advance is 38 bytes (40 from SizeOf minus these 2), which leaves Offset at
                ' the start of the next record.
                Offset -= 2
            Else
                ' Enough bytes remain, so all 40 are read. The two beyond this record come from
                ' whatever follows it and land in the last two bytes of LastCANTime.
                Buffer.BlockCopy(Data, Offset, byData, 0, byData.Length)
                gch = System.Runtime.InteropServices.GCHandle.Alloc(byData, System.Runtime.InteropServices.GCHandleType.Pinned)
                Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_CANInput)
                Me.m_CANInput = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), Me.m_CANInput.GetType()), CANInput_t)
                Offset -= 2

            End If

        Else
            ' Level 7 and later hold the full 40-byte record.
            Buffer.BlockCopy(Data, Offset, byData, 0, byData.Length)
            gch = System.Runtime.InteropServices.GCHandle.Alloc(byData, System.Runtime.InteropServices.GCHandleType.Pinned)
            Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_CANInput)
            Me.m_CANInput = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(gch.AddrOfPinnedObject(), Me.m_CANInput.GetType()), CANInput_t)
        End If

        gch.Free()
    End Sub

    ''' <summary>
    ''' Stores the raw received value; only the display properties read it.
    ''' </summary>
    Public Sub UpdateValue(ByVal Data As Int32)
        Me.m_Value = Data
    End Sub

    ''' <summary>
    ''' Two inputs match when name, ID, start bit, length, signedness and byte order agree. Port,
    ''' extended flag, data address, Rx index and current value are ignored.
    ''' </summary>
    Public Shared Operator =(ByVal a As CANInput, ByVal b As CANInput) As Boolean
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If

        ' Reached only when exactly one side is Nothing, since two Nothing references already
        ' matched above.
        If (a Is Nothing) Or (b Is Nothing) Then
            Return False
        End If

        If a.Name <> b.Name Then Return False
        ' Compares the formatted hex strings, which differ exactly when the MsgID values differ.
        If a.MessageID <> b.MessageID Then Return False
        If a.StartBit <> b.StartBit Then Return False
        If a.Length <> b.Length Then Return False
        If a.IsSigned <> b.IsSigned Then Return False
        If a.IsBigEndian <> b.IsBigEndian Then Return False

        Return True

    End Operator

    Public Shared Operator <>(ByVal a As CANInput, ByVal b As CANInput) As Boolean
        Return Not (a = b)
    End Operator
#End Region
End Class
