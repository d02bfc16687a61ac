' Defines two record classes that wrap byte-packed structures and move them to and from a shared
' byte buffer at a running offset. InterpolationTable holds a two-row lookup table, an X row and a
' Y row with 16 Int32 slots each, plus scaling data. Its properties convert between raw stored
' integers and display strings. Its byte constructor and ToByteArray also handle an older layout
' that lacks the two input-link bytes. LoggerChannels holds one 32-byte logger channel record with
' its trigger flags packed into one word. Both classes keep extra GUI data outside their
' structures, which is never written to the buffer, and both compare instances on a subset of
' fields.
Imports ZalviRio
''' <summary>
''' Wraps one InterpTable_t. Most properties read or write its fields directly; the dividers, helper
''' text and hide list live only in the object.
''' </summary>
Public Class InterpolationTable

#Region "Structure declaration"
    ''' <summary>
    ''' Sequential layout with Pack:=1 gives a 200-byte record with no padding, and the trailing
    ''' numbers are the running byte offsets after each field. Field order and SizeConst values fix
    ''' the buffer layout, so changing them changes every stored record.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential,Pack:=1)> _
    Public Structure InterpTable_t
        ''' <summary>
        ''' When marshalled, ByValTStr fields occupy exactly SizeConst bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=16)> _
        Public Description As String     '16
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=8)> _
        Public UnitX As String           '24
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=8)> _
        Public UnitY As String           '32
        ''' <summary>
        ''' The low bits hold the entry count per row, and bit 15 is the flag read by
        ''' AllowInterpMenu.
        ''' </summary>
        Public DimensionLen As UInt16    '34
        ''' <summary>
        ''' Nonzero makes the X row display and edit through DividerX instead of GainX and TypeX.
        ''' Records read with Version 8 or lower have no such byte and get zero.
        ''' </summary>
        Public InputLinkX As Byte        '35
        Public InputLinkY As Byte        '36
        Public MinX As Int32          '40
        Public MaxX As Int32          '44
        Public MinY As Int32          '48
        Public MaxY As Int32          '52
        Public TypeX As UInt16           '54
        Public TypeY As UInt16         '56
        Public GainX As Single          '60
        Public GainY As Single          '64
        ''' <summary>
        ''' TabGroups and TableDims must hold exactly 4 and 32 elements to match SizeConst.
        ''' TableDims stores the X row in indices 0-15 and the Y row in 16-31.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
        Public TabGroups() As UInt16     '72
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=32)> _
        Public TableDims() As Int32   '200
    End Structure
#End Region

#Region "Class properties"
    ''' <summary>
    ''' The byte constructor replaces this whole record in one assignment.
    ''' </summary>
    Public m_InterpTable As InterpTable_t
    ''' <summary>
    ''' The dividers are kept in step with the gains only by the gain and divider setters. Loading
    ''' from bytes sets the gains without touching these fields, so they stay at 1 until a setter
    ''' runs.
    ''' </summary>
    Private m_DividerX As Integer = 1
    Private m_DividerY As Integer = 1
    Private m_sHelperText As String = ""
    ''' <summary>
    ''' It is not part of InterpTable_t, so ToByteArray never writes it.
    ''' </summary>
    Private m_lstHideFromVariant As New List(Of String)  
#End Region

#Region "Public properties"
    Public Property TabGroups As UInt16()
        Get
            Return m_InterpTable.TabGroups
        End Get
        Set(value As UInt16())
            m_InterpTable.TabGroups = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_InterpTable.Description
        End Get
        Set(value As String)
            m_InterpTable.Description = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the divider goes through the GainX setter, which recomputes m_DividerX from the new
    ''' gain. For example, 10 gives gain 0.1 and then CInt(1/0.1) = 10 again.
    ''' </summary>
    Public Property DividerX() As Integer
        Get
            Return m_DividerX
        End Get
        Set(ByVal value As Integer)
            m_DividerX = value
            GainX = 1 / m_DividerX
        End Set
    End Property

    ''' <summary>
    ''' Unlike DividerX, this passes through the GainY setter. When the Y axis is not input-linked,
    ''' the stored Y row is rescaled so its displayed values stay the same.
    ''' </summary>
    Public Property DividerY() As Integer
        Get
            Return m_DividerY
        End Get
        Set(ByVal value As Integer)
            m_DividerY = value
            GainY = 1 / m_DividerY
        End Set
    End Property

    ''' <summary>
    ''' Builds a TableLen-by-2 string grid from TableDims index y*16+x, with column 0 for X and
    ''' column 1 for Y.
    ''' </summary>
    Public Property Values() As String(,)
        Get
            Dim oValues(TableLen - 1, 1) As String
            For y As Integer = 0 To 1
                For x As Integer = 0 To TableLen - 1
                    If y = 0 Then
                        If m_InterpTable.InputLinkX = 0 Then
                            ' On an unlinked axis the cell is the raw value times the gain,
                            ' formatted with the record's own type code.
                            oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) * m_InterpTable.GainX, m_InterpTable.TypeX, 4)
                        Else
                            ' On a linked axis the raw value is divided by the divider, and the
                            ' divider picks the format code. For example, raw 1234 with DividerX
                            ' 100 gives 12.34, passed with code 32. Any divider other than 1, 10,
                            ' 100 or 1000 leaves the cell Nothing.
                            Select Case DividerX
                                Case 1
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerX, 30, 4)
                                Case 10
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerX, 31, 4)
                                Case 100
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerX, 32, 4)
                                Case 1000
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerX, 33, 4)
                            End Select
                        End If
                    Else
                        If m_InterpTable.InputLinkY = 0 Then
                            oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) * m_InterpTable.GainY, m_InterpTable.TypeY, 4)
                        Else
                            Select Case DividerY
                                Case 1
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerY, 30, 4)
                                Case 10
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerY, 31, 4)
                                Case 100
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerY, 32, 4)
                                Case 1000
                                    oValues(x, y) = DisplayHelper.GetDisplayString(m_InterpTable.TableDims(y * 16 + x) / DividerY, 33, 4)
                            End Select
                        End If
                    End If
                Next
            Next
            Return oValues
        End Get
        Set(ByVal value As String(,))
        End Set
    End Property

    ''' <summary>
    ''' Returns the live array, so writes through it change the record directly, and UpdateValues
    ''' relies on this.
    ''' </summary>
    Public Property Table() As Int32()
        Get
            Return m_InterpTable.TableDims
        End Get
        Set(ByVal value As Int32())
            m_InterpTable.TableDims = value
        End Set
    End Property

    ''' <summary>
    ''' Bit 15 is masked off, so DimensionLen &amp;H8005 reads as 5.
    ''' </summary>
    Public Property TableLen() As UInt16
        Get
            Return m_InterpTable.DimensionLen And &H7FFF
        End Get
        Set(ByVal value As UInt16)
            ' An already-set bit 15 is kept, so this setter can change the length but never clear
            ' the flag. Setting 8 on &H8005 stores &H8008.
            If AllowInterpMenu Then
                value = value Or &H8000
            End If
            m_InterpTable.DimensionLen = value
        End Set
    End Property

    Public ReadOnly Property AllowInterpMenu() As Boolean
        Get
            Return (m_InterpTable.DimensionLen And &H8000) <> 0
        End Get
    End Property

    Public Property UnitX() As String
        Get
            Return m_InterpTable.UnitX
        End Get
        Set(ByVal value As String)
            m_InterpTable.UnitX = value
        End Set
    End Property

    Public Property UnitY() As String
        Get
            Return m_InterpTable.UnitY
        End Get
        Set(ByVal value As String)
            m_InterpTable.UnitY = value
        End Set
    End Property

    ''' <summary>
    ''' The divider is the reciprocal of the gain converted to Integer, so gain 0.25 gives 4 and
    ''' gain 0.3 gives 3. A gain of zero makes the reciprocal infinite, and the Integer conversion
    ''' throws. Unlike GainY, the X row is not rescaled.
    ''' </summary>
    Public Property GainX() As Single
        Get
            Return m_InterpTable.GainX
        End Get
        Set(ByVal value As Single)
            m_InterpTable.GainX = value
            m_DividerX = 1 / GainX
        End Set
    End Property

    Public Property GainY() As Single
        Get
            Return m_InterpTable.GainY
        End Get
        Set(ByVal value As Single)
            ' Rescaling keeps raw*gain constant. Going from gain 0.1 to 0.01 multiplies each entry
            ' by 10, so raw 25 (shown as 2.5) becomes 250 (still 2.5). The products are converted
            ' back to Int32, so fractional results round.
            If m_InterpTable.InputLinkY = 0 AndAlso value <> m_InterpTable.GainY AndAlso m_InterpTable.DimensionLen <> 0 Then
                ' This length uses only the low 12 bits of DimensionLen. Only the first len
                ' entries of the Y row (index 16 onward) are rescaled.
                Dim len As Integer = (m_InterpTable.DimensionLen And &HFFF)
                For i As Integer = 16 To 16 + len - 1
                    m_InterpTable.TableDims(i) = (m_InterpTable.TableDims(i) * (m_InterpTable.GainY / value))
                Next
            End If

            m_InterpTable.GainY = value

            ' The same reciprocal rule as GainX applies here, including the throw on a zero gain.
            m_DividerY = 1 / GainY
        End Set
    End Property
    Public Property HelperText() As String
        Get
            Return m_sHelperText
        End Get
        Set(ByVal value As String)
            m_sHelperText = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the list itself. The list is not stored in the record.
    ''' </summary>
    Public Property HideFromVariant() As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(ByVal value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Sizes both arrays to their SizeConst lengths so the structure can be marshalled before any
    ''' data is loaded.
    ''' </summary>
    Public Sub New()
        ReDim m_InterpTable.TabGroups(3)
        ReDim m_InterpTable.TableDims(31)
    End Sub

    ''' <summary>
    ''' Reads one record from Data at Offset and moves Offset past it. Version 9 and later store all
    ''' 200 bytes; older versions store 198 and lack the two input-link bytes at offsets 34-35.
    ''' </summary>
    Public Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim ByteData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable) - 1) As Byte
        If Version > 8 Then
            Buffer.BlockCopy(Data, Offset, ByteData, 0, ByteData.Length)
        Else
            ' In the old layout the first 34 bytes are copied in place and the rest move up by 2.
            ' Bytes 34 and 35 stay zero, so InputLinkX and InputLinkY read as 0.
            Buffer.BlockCopy(Data, Offset, ByteData, 0, 34)
            Buffer.BlockCopy(Data, Offset + 34, ByteData, 36, ByteData.Length - 36)
        End If
        ' Pinning stops the byte array from moving while PtrToStructure reads from its address,
        ' and the handle is freed right after.
        Dim handle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(ByteData, Runtime.InteropServices.GCHandleType.Pinned)
        If Version > 8 Then
            Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable)
        Else
            ' For the old layout Offset advances by 198, the number of bytes actually read.
            Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable) - 2
        End If

        m_InterpTable = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(handle.AddrOfPinnedObject, Me.m_InterpTable.GetType), InterpTable_t)
        handle.Free()
    End Sub

#End Region

#Region "Public functions"
    ''' <summary>
    ''' Does the reverse of the byte constructor: it marshals the record through unmanaged memory
    ''' into a 200-byte image, then writes that image at Offset. Data is not resized here, so it
    ''' must already have room from Offset onward.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim ptrBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable))
        Dim ByteData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable) - 1) As Byte
        Runtime.InteropServices.Marshal.StructureToPtr(Me.m_InterpTable, ptrBuffer, False)
        Runtime.InteropServices.Marshal.Copy(ptrBuffer, ByteData, 0, Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable))
        Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
        If Version < 9 Then
            ' The old layout drops bytes 34-35, so InputLinkX and InputLinkY are not written and
            ' Offset advances by 198.
            Buffer.BlockCopy(ByteData, 0, Data, Offset, 34)
            Buffer.BlockCopy(ByteData, 36, Data, Offset + 34, Runtime.InteropServices.Marshal.SizeOf(Me.m_InterpTable) - 36)
            Offset += ByteData.Length - 2
        Else
            Buffer.BlockCopy(ByteData, 0, Data, Offset, ByteData.Length)
            Offset += ByteData.Length
        End If

    End Sub
    ''' <summary>
    ''' UpdateValues
    ''' Allows you to update the Table with a new set of values using the NewValues string.
    ''' </summary>
    ''' <param name="NewValues">A comma-separated string containing the updated values</param>
    ''' <returns>A boolean that indicates success or failure during the update (either converting the values, or copying in the new values).</returns>
    ''' <remarks>The NewValues string is split on commas. The input values are read sequentially and applied to the table.</remarks>
    Public Function UpdateValues(NewValues As String) As Boolean
        ' Nothing is written to the table until every value has converted. A bad entry leaves the
        ' record unchanged, and the exception is logged before False is returned.
        Try
            ' Mirrors TableDims as a row-major 2x16 block. After the block copy, tempTable(0,x)
            ' lands at index x and tempTable(1,x) at 16+x.
            Dim tempTable(1, 15) As Int32
            Dim minVal As Int32 = Integer.MaxValue
            ' maxVal starts at Integer.MinValue. If TableLen is 0, MinX is left at
            ' Integer.MaxValue.
            Dim maxVal As Int32 = Integer.MinValue
            Dim Val As Integer
            ' The input lists all X values and then all Y values, read at y*TableLen+x, so it
            ' needs at least 2*TableLen items. With fewer, the index throws and the update fails.
            Dim oValues() As String = NewValues.Split(","c)

            For y As Integer = 0 To 1
                For x As Integer = 0 To TableLen - 1
                    If y = 0 Then
                        If m_InterpTable.InputLinkX = 0 Then
                            ' Reverses the display conversion, so text 2.5 with GainX 0.1 becomes
                            ' raw 25.
                            Val = CInt(CDbl(oValues(y * TableLen + x)) / m_InterpTable.GainX)
                            If minVal > Val Then
                                minVal = Val
                            End If
                            If maxVal < Val Then
                                maxVal = Val
                            End If
                        Else
                            ' A linked axis multiplies by the divider, so 12.34 with DividerX 100
                            ' becomes 1234.
                            Val = CInt(CDbl(oValues(y * TableLen + x)) * DividerX)
                            If minVal > Val Then
                                minVal = Val
                            End If
                            If maxVal < Val Then
                                maxVal = Val
                            End If
                        End If
                        ' Only X values feed the range that becomes MinX and MaxX; the Y row has
                        ' no range update here.
                        tempTable(y, x) = Val
                    Else
                        If m_InterpTable.InputLinkY = 0 Then
                            tempTable(y, x) = CInt(CDbl(oValues(y * TableLen + x)) / m_InterpTable.GainY)
                        Else
                            tempTable(y, x) = CInt(CDbl(oValues(y * TableLen + x)) * DividerY)
                        End If
                    End If
                Next
            Next

            ' Copies the whole 128-byte temporary block over TableDims, so slots past TableLen in
            ' either row become 0.
            Buffer.BlockCopy(tempTable, 0, Table, 0, Table.Length * 4)
            m_InterpTable.MaxX = maxVal
            m_InterpTable.MinX = minVal

            Return True
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

#End Region

#Region "Operators"
    ''' <summary>
    ''' Equality looks only at Description and TableDims. Units, gains, ranges, links, helper text
    ''' and the hide list are ignored.
    ''' </summary>
    Public Shared Operator =(ByVal a As InterpolationTable, ByVal b As InterpolationTable) As Boolean
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If

        ' After the reference check, a single Nothing side means the two differ.
        If a Is Nothing Or b Is Nothing Then
            Return False
        End If
        If a.m_InterpTable.Description <> b.m_InterpTable.Description Then
            Return False
        End If
        If Not Enumerable.SequenceEqual(a.m_InterpTable.TableDims, b.m_InterpTable.TableDims) Then
            Return False
        End If

        Return True
    End Operator


    ''' <summary>
    ''' Visual Basic requires = and &lt;&gt; to be defined as a pair, and this one simply negates =.
    ''' </summary>
    Public Shared Operator <>(ByVal a As InterpolationTable, ByVal b As InterpolationTable) As Boolean
        Return Not (a = b)
    End Operator

#End Region

End Class
''' <summary>
''' LoggerChannels() Class
''' Contains a single Logger Channel. This class was previously defined as a public struct, found in Enums.vb.
''' It has been converted to a class with its data exposed in the m_LoggerChan. Data members have been added to this
''' class that allow us to display properly formatted logger information in the GUI and export the data to a file
''' that can be distributed for collaboration and use on testing a dataflash.
''' This class stays relatively the same except for the intorduction ofFriendlyname, SourceName and SourceType.
''' FriendlyName is the display name in the logger page in the Flash. This is used on the graphs and the list of
''' variables. This name is null terminated to allow for visually seperating empty entries when setting up variables
''' in separate platforms.
''' SourceName is NOT contained in the m_LoggerChan and is not exported to the DFG.
''' This represents the Variant in which the Source is defined in.
''' SourceType is the Type of the source. If the source is a CAN source, this would be the CAN Length flags used
''' on the CAN Position. Here the data is used as defined, and the flag component is cleared before I/O.
''' Float                        =  13
''' Unsigned Byte                =   0
''' Signed Byte                  =   8
''' Unsigned Int                 =   1
''' Signed Int                   =   9
''' Long                         =   2
''' Unsigned Long                =   4
''' Signed Long                  =  19
''' </summary>
''' 
''' <remarks></remarks>
<Serializable> _
Public Class LoggerChannels
    ''' <summary>
    ''' Sequential layout with Pack:=1 gives a 32-byte record: a 16-byte name, the address, two
    ''' thresholds, the trigger word and the source type, with no padding.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> _
    <Serializable()> _
Public Structure LoggerChannel_t                               'Size                      Variable Available
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=16)> _
            Public Name                As String       '16        FriendlyName
        Public SourceAdd                As UInt32       '4         Source Address
        Public TriggerAbove             As Int32        '4         TriggerMin
        Public TriggerBelow             As Int32        '4         TriggerMax
        ''' <summary>
        ''' Bit 0 is the trigger flag and bit 1 the burst flag, as read by Trigger and Burst.
        ''' </summary>
        Public Trigger                  As UInt16       '2         TriggerType
        Public SourceType               As UInt16       '2         SourceType
    End Structure                                      '----
#Region "Class Properties"
    ''' <summary>
    ''' The whole record is replaced by the byte constructor and written as-is by ToByteArray.
    ''' </summary>
    Public m_LoggerChan As LoggerChannel_t
#End Region

#Region "Public Properties"
    Public Property Name As String
        Get
            Return m_LoggerChan.Name
        End Get
        Set(value As String)
            ' Keeps at most 15 characters so the name fits the 16-byte field with room for a
            ' terminator. A Nothing value throws on the Length check.
            If (value.Length > 15) Then
                m_LoggerChan.Name = value.Substring(0, 15)
            Else
                m_LoggerChan.Name = value
            End If
        End Set
    End Property

    Public Property Source() As UInt32
        Get
            Return m_LoggerChan.SourceAdd
        End Get
        Set(ByVal value As UInt32)
            m_LoggerChan.SourceAdd = value
        End Set
    End Property

    Public Property Trigger() As Boolean
        Get
            Return Not ((m_LoggerChan.Trigger And &H1) = 0)
        End Get
        Set(ByVal value As Boolean)
            ' Setting the flag leaves other bits intact, but clearing it keeps only the burst bit,
            ' so word 3 becomes 2. IIf evaluates both branches and returns Object, which is
            ' converted back to UInt16.
            m_LoggerChan.Trigger = IIf(value, m_LoggerChan.Trigger Or 1, m_LoggerChan.Trigger And 2)
        End Set

    End Property

    Public Property Burst() As Boolean
        Get
            Return Not ((m_LoggerChan.Trigger And &H2) = 0)
        End Get
        Set(ByVal value As Boolean)
            ' Clearing keeps only the trigger bit, so word 3 becomes 1, and any bits above bit 1
            ' are dropped as well.
            m_LoggerChan.Trigger = IIf(value, m_LoggerChan.Trigger Or 2, m_LoggerChan.Trigger And 1)
        End Set
    End Property

    Public Property TriggerMin() As Int32
        Get
            Return m_LoggerChan.TriggerAbove
        End Get
        Set(ByVal value As Int32)
            m_LoggerChan.TriggerAbove = value
        End Set
    End Property

    Public Property TriggerMax() As Int32
        Get
            Return m_LoggerChan.TriggerBelow
        End Get
        Set(ByVal value As Int32)
            m_LoggerChan.TriggerBelow = value
        End Set
    End Property

    Public Property SourceType() As UInt16
        Get
            Return m_LoggerChan.SourceType
        End Get
        Set(ByVal value As UInt16)
            m_LoggerChan.SourceType = value
        End Set
    End Property
    ''' <summary>
    ''' Indx
    ''' Used as a member variable to keep track of its index in the Logger Channel collection
    ''' </summary>
    ''' <value>The index of the channel in the LoggerChannels collection of the flash ConfigDef</value>
    ''' <returns>The index of the LoggerChannel</returns>
    ''' <remarks></remarks>
    Private m_Indx As Integer
    Public Property Indx() As Integer
        Get
            Return m_Indx
        End Get
        Set(ByVal value As Integer)
            m_Indx = value
        End Set
    End Property

    ''' <summary>
    ''' SourceName
    ''' Utilized to display the Variant in which the Loggerchannel Source variable is defined in.
    ''' </summary>
    ''' <value>The name of the variant in which the DFID of the channel is defined.</value>
    ''' <returns>The name of the variant</returns>
    ''' <remarks></remarks>
    Private m_SourceName As String
    Public Property SourceName() As String
        Get
            Return m_SourceName
        End Get
        Set(ByVal value As String)
            m_SourceName = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Like Indx and SourceName, this is held outside the record, so ToByteArray does not write it.
    ''' </summary>
    Private m_lstHideFromVariant As New List(Of String)


    Public Property HideFromVariant() As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(ByVal value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

#Region "Constructors"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies 32 bytes from Data at Offset, pins them for PtrToStructure and advances Offset by the
    ''' record size. The layout is the same for any CFGLevel.
    ''' </summary>
    Public Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal CFGLevel As Integer)
        Dim ByteData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_LoggerChan) - 1) As Byte
        Buffer.BlockCopy(Data, Offset, ByteData, 0, ByteData.Length)
        Dim handle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(ByteData, Runtime.InteropServices.GCHandleType.Pinned)
        Offset += System.Runtime.InteropServices.Marshal.SizeOf(Me.m_LoggerChan)
        m_LoggerChan = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(handle.AddrOfPinnedObject, Me.m_LoggerChan.GetType), LoggerChannel_t)
        handle.Free()
    End Sub
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Writes the 32-byte image at Offset and advances Offset. Indx, SourceName and the hide list
    ''' are not included.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim ptrBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_LoggerChan))
        Dim ByteData(System.Runtime.InteropServices.Marshal.SizeOf(Me.m_LoggerChan) - 1) As Byte

        Runtime.InteropServices.Marshal.StructureToPtr(Me.m_LoggerChan, ptrBuffer, False)
        Runtime.InteropServices.Marshal.Copy(ptrBuffer, ByteData, 0, Runtime.InteropServices.Marshal.SizeOf(Me.m_LoggerChan))
        Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
        Buffer.BlockCopy(ByteData, 0, Data, Offset, ByteData.Length)
        Offset += ByteData.Length
    End Sub
#End Region

#Region "Operators"
    ''' <summary>
    ''' Any exception during the comparison is logged and the channels are reported as not equal.
    ''' </summary>
    Public Shared Operator =(ByVal a As LoggerChannels, ByVal b As LoggerChannels) As Boolean
        Try
            If Object.ReferenceEquals(a, b) Then
                Return True
            End If
            If a Is Nothing Or b Is Nothing Then
                Return False
            End If
            If a.Name <> b.Name Then
                Return False
            End If
            ' This test fails only when both the address and SourceName differ. Channels with the
            ' same address but different SourceName, or the same SourceName but different
            ' addresses, still compare equal, and SourceType is never compared.
            If a.m_LoggerChan.SourceAdd <> b.m_LoggerChan.SourceAdd AndAlso a.SourceName <> b.SourceName Then
                Return False
            End If
            If a.m_LoggerChan.TriggerAbove <> b.m_LoggerChan.TriggerAbove Then
                Return False
            End If
            If a.m_LoggerChan.TriggerBelow <> b.m_LoggerChan.TriggerBelow Then
                Return False
            End If
            ' The whole word is compared, so the trigger and burst flags both count.
            If a.m_LoggerChan.Trigger <> b.m_LoggerChan.Trigger Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Operator


    Public Shared Operator <>(ByVal a As LoggerChannels, ByVal b As LoggerChannels) As Boolean
        Return Not (a = b)
    End Operator

#End Region

End Class
