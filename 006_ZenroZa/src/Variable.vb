' Holds one variable record read from a binary configuration image. The record is a packed
' structure with an address, a table index and a FlashConfig.VariableBase_t block, and the class
' keeps a live reading and display settings beside it. The data constructor reads the structure
' from a byte stream and ToByteArray writes it back. Both advance a shared offset so records can
' be handled back to back, and both drop 4 structure bytes for format version 8 and later.
' UpdateValue stores a new reading and sign-extends it when bit 15 of the record's Type is set,
' and Value and RawValue turn that reading into display text or a signed integer.
Imports System.Runtime.InteropServices
Imports ZalviRio

Public Class Variable
    ''' <summary>
    ''' Pack 1 removes automatic alignment, so field offsets match the byte stream exactly: VarAddr
    ''' at 0, TableInd at 4, Padding at 6 and VaribleInfo from 8.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout( _
    System.Runtime.InteropServices.LayoutKind.Sequential, _
    Pack:=1, _
    CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
        Structure Variable_t
        Public VarAddr As UInt32               ' 4
        Public TableInd As UInt16
        Public Padding As UInt16
        Public VaribleInfo As FlashConfig.VariableBase_t
    End Structure

    Public m_Variable As Variable_t
    ''' <summary>
    ''' Width of the stored reading. It sets the sign-extension width in UpdateValue and RawValue
    ''' and the byte count passed to GetDisplayString, and it is separate from VaribleInfo.Type.
    ''' </summary>
    Private m_Type As SizeType
    ''' <summary>
    ''' Divisor used by Value only when InputLink is nonzero. A value of 1, 10, 100 or anything else
    ''' also picks the format code 30, 31, 32 or 33.
    ''' </summary>
    Private m_MagicGain As Integer = 1
    Private m_sHelperText As String = ""
    Private m_iInputIndex As Integer = 0
    Private m_lstHideFromVariant As New List(Of String)
    Public Property Type() As SizeType
        Get
            Return m_Type
        End Get
        Set(ByVal value As SizeType)
            m_Type = value
        End Set
    End Property
    Public Property TabGroups() As UShort()
        Get
            Return m_Variable.VaribleInfo.TabGroups
        End Get
        Set(ByVal value As UShort())
            m_Variable.VaribleInfo.TabGroups = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_Variable.VaribleInfo.Description
        End Get
        Set(ByVal value As String)
            m_Variable.VaribleInfo.Description = value
        End Set
    End Property
    Public Property Units() As String
        Get
            Return m_Variable.VaribleInfo.Units
        End Get
        Set(ByVal value As String)
            m_Variable.VaribleInfo.Units = value
        End Set
    End Property
    Public Property MagicGain() As Integer
        Get
            Return m_MagicGain
        End Get
        Set(ByVal value As Integer)
            m_MagicGain = value
        End Set
    End Property
    ''' <summary>
    ''' Last reading set by UpdateValue, already sign-extended for signed variables; it stays 0
    ''' until UpdateValue runs.
    ''' </summary>
    Private m_Value As Int64
    Public ReadOnly Property Value() As String
        Get
            ' With InputLink nonzero the reading is divided by MagicGain and the format code comes
            ' from MagicGain; for example m_Value 253, MagicGain 10 and Offset 0 give 25.3 with
            ' code 31. Otherwise the reading is multiplied by VaribleInfo.Gain and the record's
            ' own Type is the format code. In both cases Offset is added, and the last argument is
            ' the width in bytes: 1, 2 or 4.
            If m_Variable.VaribleInfo.InputLink <> 0 Then
                If MagicGain = 1 Then
                    If Type = SizeType.SIZE_BYTE Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 30, 1)
                    ElseIf Type = SizeType.SIZE_WORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 30, 2)
                    ElseIf Type = SizeType.SIZE_DWORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 30, 4)
                    End If
                ElseIf MagicGain = 10 Then
                    If Type = SizeType.SIZE_BYTE Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 31, 1)
                    ElseIf Type = SizeType.SIZE_WORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 31, 2)
                    ElseIf Type = SizeType.SIZE_DWORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 31, 4)
                    End If
                ElseIf MagicGain = 100 Then
                    If Type = SizeType.SIZE_BYTE Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 32, 1)
                    ElseIf Type = SizeType.SIZE_WORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 32, 2)
                    ElseIf Type = SizeType.SIZE_DWORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 32, 4)
                    End If
                Else
                    If Type = SizeType.SIZE_BYTE Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 33, 1)
                    ElseIf Type = SizeType.SIZE_WORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 33, 2)
                    ElseIf Type = SizeType.SIZE_DWORD Then
                        Return DisplayHelper.GetDisplayString((CDbl(m_Value) / CDbl(MagicGain)) + CDbl(m_Variable.VaribleInfo.Offset), 33, 4)
                    End If
                End If
            Else
                If Type = SizeType.SIZE_BYTE Then
                    Return DisplayHelper.GetDisplayString(CDbl(m_Value) * CDbl(m_Variable.VaribleInfo.Gain) + CDbl(m_Variable.VaribleInfo.Offset), m_Variable.VaribleInfo.Type, 1)
                ElseIf Type = SizeType.SIZE_WORD Then
                    Return DisplayHelper.GetDisplayString(CDbl(m_Value) * CDbl(m_Variable.VaribleInfo.Gain) + CDbl(m_Variable.VaribleInfo.Offset), m_Variable.VaribleInfo.Type, 2)
                ElseIf Type = SizeType.SIZE_DWORD Then
                    Return DisplayHelper.GetDisplayString(CDbl(m_Value) * CDbl(m_Variable.VaribleInfo.Gain) + CDbl(m_Variable.VaribleInfo.Offset), m_Variable.VaribleInfo.Type, 4)
                End If
            End If

            ' Reached only when Type holds a number outside the three SizeType members.
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property RawValue() As Int64
        Get
            ' Bit 15 of VaribleInfo.Type marks a signed variable, and the nonzero And result
            ' converts to True. The narrowing conversions check the range and throw
            ' OverflowException outside it; readings stored by UpdateValue with the same Type and
            ' flag already fit.
            If (m_Variable.VaribleInfo.Type And 32768) Then
                If Type = SizeType.SIZE_BYTE Then
                    Return Convert.ToInt64(CSByte(m_Value))
                ElseIf Type = SizeType.SIZE_WORD Then
                    Return Convert.ToInt64(CShort(m_Value))
                ElseIf Type = SizeType.SIZE_DWORD Then
                    Return Convert.ToInt64(CInt(m_Value))
                Else
                    Return Convert.ToInt64(m_Value)
                End If
            Else
                Return Convert.ToInt64(m_Value)
            End If
        End Get
    End Property
    Public Property VarAddr As UInteger
        Get
            Return m_Variable.VarAddr
        End Get
        Set(value As UInteger)
            m_Variable.VarAddr = value
        End Set
    End Property
    Public Property HelperText() As String
        Get
            Return m_sHelperText
        End Get
        Set(value As String)
            m_sHelperText = value
        End Set
    End Property
    Public Property InputIndex As Integer
        Get
            Return m_iInputIndex
        End Get
        Set(value As Integer)
            m_iInputIndex = value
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
    Enum SizeType
        SIZE_BYTE = 0
        SIZE_WORD
        SIZE_DWORD
    End Enum

    ''' <summary>
    ''' Gives NUFAY 2 bytes and TabGroups 8 entries so neither array field is Nothing on a new,
    ''' unparsed variable.
    ''' </summary>
    Public Sub New()
        Me.m_Variable.VaribleInfo.NUFAY = New Byte(1) {}
        Me.m_Variable.VaribleInfo.TabGroups = New UShort(7) {}
    End Sub
    ''' <summary>
    ''' Parses one record at Data(Offset) and moves Offset past it so the caller can read the next
    ''' one. Data must hold the whole record from Offset, or BlockCopy throws and the error is
    ''' logged and rethrown.
    ''' </summary>
    Public Sub New(ByVal Data As Byte(), ByRef Offset As Int32, ByVal Version As Int32)
        ' version 8 and forward struct changed ...
        Try
            Dim Read As Runtime.InteropServices.GCHandle
            Dim Tmp(Marshal.SizeOf(m_Variable) - 1) As Byte
            If Version >= 8 Then
                ' From version 8 the stream lacks structure bytes 40 to 43. The first 40 bytes go
                ' to the front and the next 8 land at 44, leaving bytes 40 to 43 and any later
                ' bytes of Tmp at zero.
                Buffer.BlockCopy(Data, Offset, Tmp, 0, 40)
                Buffer.BlockCopy(Data, Offset + 40, Tmp, 44, 8)
            Else
                Buffer.BlockCopy(Data, Offset, Tmp, 0, Tmp.Length)
            End If
            ' Pinning keeps Tmp from moving while PtrToStructure reads it through a raw address;
            ' Free releases the pin after the copy.
            Read = Runtime.InteropServices.GCHandle.Alloc(Tmp, Runtime.InteropServices.GCHandleType.Pinned)
            If Version >= 8 Then
                ' Offset moves by the structure size less 12 for version 8 and later and by the
                ' full size before that; ToByteArray advances by the same amounts.
                Offset += Marshal.SizeOf(m_Variable) - 12
            Else
                Offset += Marshal.SizeOf(m_Variable)
            End If
            m_Variable = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(Read.AddrOfPinnedObject(), m_Variable.GetType), Variable_t)
            Read.Free()
        Catch Ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, Ex)
            Throw Ex
        End Try
    End Sub
    ''' <summary>
    ''' Writes this record into Data at Offset in the layout the data constructor reads for the same
    ''' Version, then advances Offset by the same amount. Data is not resized, so it must already
    ''' have room for the record.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data As Byte(), ByRef Offset As Int32, ByVal Version As Int32)
        ' The structure is marshaled to unmanaged memory and then copied into a managed array, so
        ' destination holds the packed bytes; the unmanaged block is freed right after.
        Dim ptr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(Me.m_Variable))
        Dim destination As Byte() = New Byte(Marshal.SizeOf(Me.m_Variable) - 1) {}
        Marshal.StructureToPtr(Me.m_Variable, ptr, False)
        Marshal.Copy(ptr, destination, 0, Marshal.SizeOf(Me.m_Variable))
        Marshal.FreeHGlobal(ptr)

        If Version >= 8 Then
            Buffer.BlockCopy(destination, 0, Data, Offset, 40)
            ' Structure bytes 40 to 43 are left out, matching the data constructor's version 8
            ' layout.
            Buffer.BlockCopy(destination, 44, Data, Offset + 40, 8)
            Offset += destination.Length - 12
        Else
            Buffer.BlockCopy(destination, 0, Data, Offset, destination.Length)
            Offset += destination.Length
        End If
    End Sub
    ''' <summary>
    ''' Stores a new reading. When bit 15 of VaribleInfo.Type is set, the low 8, 16 or 32 bits are
    ''' read as two's complement: a byte 200 becomes 200 - 256 = -56 and a word 65535 becomes -1.
    ''' Unsigned readings, and signed ones at or below the positive maximum, are stored unchanged
    ''' even when wider than the width.
    ''' </summary>
    Public Sub UpdateValue(value As UInt32)
        Select Case Type
            Case SizeType.SIZE_BYTE
                If (m_Variable.VaribleInfo.Type And 32768) Then
                    If value > 127 Then
                        ' Bits above bit 7 are masked off first, so a byte reading of 511 keeps
                        ' 255 and stores -1.
                        m_Value = CLng(value And &HFFUI) - If((value And &H80UI) <> 0UI, 256L, 0L)
                    Else
                        m_Value = value
                    End If
                Else
                    m_Value = value
                End If
            Case SizeType.SIZE_WORD
                If (m_Variable.VaribleInfo.Type And 32768) Then
                    If value > 32767 Then
                        m_Value = CLng(value And &HFFFFUI) - If((value And &H8000UI) <> 0UI, 65536L, 0L)
                    Else
                        m_Value = value
                    End If
                Else
                    m_Value = value
                End If
            Case SizeType.SIZE_DWORD
                If (m_Variable.VaribleInfo.Type And 32768) Then
                    If value > 2147483647 Then
                        ' Subtracting 4294967296 maps 4294967295 to -1 and 2147483648 to
                        ' -2147483648.
                        m_Value = CLng(value) - 4294967296L
                    Else
                        m_Value = value
                    End If
                Else
                    m_Value = value
                End If
            ' An unknown Type leaves the previous reading in place.
            Case Else
                Exit Select
        End Select
    End Sub
End Class
