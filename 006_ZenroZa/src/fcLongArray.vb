' Wraps two packed binary records, a one-row gear table and an 11-by-11 map, in classes that parse
' them from a byte buffer at a caller-held Offset, write them back and advance Offset past each
' record. Values turns raw 16-bit entries into display strings. It scales them by the stored gain
' and type or, when an input link is nonzero, by a gain kept only in the object. UpdateValues
' parses a comma list back, applies the inverse scaling, clamps to 16 bits and reports any
' exception as False after logging it. Equality compares only the name and the raw entries.
Imports ZalviRio

Public Class GearTable

    ''' <summary>
    ''' Every serialized value lives in this structure, and the properties read and write it
    ''' directly. Table returns the array itself, so edits made through it change the record.
    ''' </summary>
    Public m_GearTable As GearTable_t
    ''' <summary>
    ''' Row labels for Values, one per table entry in order. With 10 labels, DimLength must be at
    ''' most 10 for Values to fill every row.
    ''' </summary>
    Private GearLine() As String = {"R", "N", "1", "2", "3", "4", "5", "6", "7", "8"}

    'properties for the variables
    Property TabGroups() As UInt16()
        Get
            Return m_GearTable.TabGroups
        End Get
        Set(ByVal value As UInt16())
            m_GearTable.TabGroups = value
        End Set
    End Property

    Property Name As String
        Get
            Return m_GearTable.Name
        End Get
        Set(value As String)
            m_GearTable.Name = value
        End Set
    End Property

    ReadOnly Property Values As String(,)
        Get
            ' Builds a grid of DimLength rows by 2 columns: column 0 holds the label and column 1
            ' the scaled value of the same entry.
            Dim plotPoints(m_GearTable.DimLength - 1, 1) As String
            For i As Integer = 0 To 1
                For j As Integer = 0 To m_GearTable.DimLength - 1
                    If i = 0 Then
                        plotPoints(j, i) = GearLine(j)
                    Else
                        ' A nonzero InputLink switches to the linked gain: the raw value is
                        ' divided by LinkedGain, and the display code is 30, 31, 32 or 33 for a
                        ' gain of 1, 10, 100 or anything else. Raw 250 with LinkedGain 10 shows 25
                        ' with code 31.
                        If m_GearTable.InputLink Then
                            If m_LinkedGain = 1 Then
                                plotPoints(j, i) = DisplayHelper.GetDisplayString(m_GearTable.GearTable(j) / m_LinkedGain, 30, 2)
                            ElseIf m_LinkedGain = 10 Then
                                plotPoints(j, i) = DisplayHelper.GetDisplayString(m_GearTable.GearTable(j) / m_LinkedGain, 31, 2)
                            ElseIf m_LinkedGain = 100 Then
                                plotPoints(j, i) = DisplayHelper.GetDisplayString(m_GearTable.GearTable(j) / m_LinkedGain, 32, 2)
                            Else
                                plotPoints(j, i) = DisplayHelper.GetDisplayString(m_GearTable.GearTable(j) / m_LinkedGain, 33, 2)
                            End If
                        Else
                            ' Without a link, the raw value is multiplied by the record's Gain and
                            ' shown with the record's Type as the display code, so raw 35 with
                            ' Gain 0.1 shows 3.5.
                            plotPoints(j, i) = DisplayHelper.GetDisplayString(m_GearTable.GearTable(j) * m_GearTable.Gain, m_GearTable.Type, 2)
                        End If
                    End If
                Next
            Next

            Return plotPoints
        End Get
    End Property

    Property TableLen() As UShort
        Get
            Return m_GearTable.DimLength
        End Get
        Set(ByVal value As UShort)
            m_GearTable.DimLength = value
        End Set
    End Property

    Property Table As Short()
        Get
            Return m_GearTable.GearTable
        End Get
        Set(value As Short())
            m_GearTable.GearTable = value
        End Set
    End Property

    ''' <summary>
    ''' Kept only in the object, never in GearTable_t, so ToByteArray does not write it and it
    ''' starts at zero after either constructor. Values and UpdateValues use it whenever InputLink
    ''' is nonzero.
    ''' </summary>
    Private m_LinkedGain As Integer
    Property LinkedGain() As Integer
        Get
            Return m_LinkedGain
        End Get
        Set(ByVal value As Integer)
            m_LinkedGain = value
        End Set
    End Property

    Private m_LinkedUnit As String = ""
    Property LinkedUnit() As String
        Get
            Return m_LinkedUnit
        End Get
        Set(ByVal value As String)
            m_LinkedUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Values and UpdateValues treat this as a flag: any nonzero value selects the linked gain
    ''' instead of the record's Gain.
    ''' </summary>
    Property InputLink() As UShort
        Get
            Return m_GearTable.InputLink
        End Get
        Set(ByVal value As UShort)
            m_GearTable.InputLink = value
        End Set
    End Property

    ReadOnly Property Type As UInt16
        Get
            Return m_GearTable.Type
        End Get
    End Property

    ReadOnly Property Flags As UInt16
        Get
            Return m_GearTable.GearFlags
        End Get
    End Property

    Private m_sHelperText As String = ""
    Public Property HelperText() As String
        Get
            Return m_sHelperText
        End Get
        Set(value As String)
            m_sHelperText = value
        End Set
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

    Sub New()
        ' Gives TabGroups 8 elements and GearTable 10, the sizes of the fixed arrays in
        ' GearTable_t. Name stays Nothing.
        ReDim m_GearTable.TabGroups(7)
        ReDim m_GearTable.GearTable(9)
    End Sub

    ''' <summary>
    ''' Reads one record starting at Offset and moves Offset past it. The structure marshals to 68
    ''' bytes: a 16-byte name, six 16-bit fields, a 4-byte gain, 8 tab groups at bytes 32 to 47 and
    ''' 10 table entries at bytes 48 to 67.
    ''' </summary>
    Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)

        Dim gcHandle As Runtime.InteropServices.GCHandle
        Dim byteValue(System.Runtime.InteropServices.Marshal.SizeOf(m_GearTable) - 1) As Byte

        ' From version 8 a record is 60 bytes. Its first 40 bytes fill the structure up to the
        ' fifth tab group, and the next 20 go to the table at byte 48, so TabGroups(4) to
        ' TabGroups(7) stay zero.
        If (Version >= 8) Then
            Buffer.BlockCopy(Data, Offset, byteValue, 0, 40)
            Buffer.BlockCopy(Data, Offset + 40, byteValue, 48, 20)
        Else
            Buffer.BlockCopy(Data, Offset, byteValue, 0, byteValue.Length)
        End If

        ' Pinned so the address handed to PtrToStructure stays fixed while it reads; the handle is
        ' released right after.
        gcHandle = Runtime.InteropServices.GCHandle.Alloc(byteValue, System.Runtime.InteropServices.GCHandleType.Pinned)

        If (Version >= 8) Then
            ' Advances by 60 for version 8 and later and by 68 before, matching the bytes copied
            ' above.
            Offset = Offset + (Runtime.InteropServices.Marshal.SizeOf(m_GearTable) - 8)
        Else
            Offset = Offset + Runtime.InteropServices.Marshal.SizeOf(m_GearTable)
        End If

        m_GearTable = CType(Runtime.InteropServices.Marshal.PtrToStructure(gcHandle.AddrOfPinnedObject(), m_GearTable.GetType), GearTable_t)

        gcHandle.Free()

    End Sub

    ''' <summary>
    ''' Writes the record at Offset in the layout the byte constructor reads for the same Version
    ''' and advances Offset by the bytes written. Data must already have room, because BlockCopy
    ''' throws if it is too short.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)

        ' Marshals the structure through unmanaged memory into a 68-byte copy, and frees that
        ' memory before anything is written to Data.
        Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Runtime.InteropServices.Marshal.SizeOf(m_GearTable))
        Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(m_GearTable) - 1) As Byte
        Runtime.InteropServices.Marshal.StructureToPtr(m_GearTable, ptr, False)
        Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, Runtime.InteropServices.Marshal.SizeOf(m_GearTable))
        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

        ' Leaves out bytes 40 to 47, which hold TabGroups(4) to TabGroups(7), so those entries do
        ' not round-trip for version 8 and later.
        If Version >= 8 Then
            Buffer.BlockCopy(byteArray, 0, Data, Offset, 40)
            Buffer.BlockCopy(byteArray, 48, Data, Offset + 40, 20)
            Offset = Offset + (byteArray.Length - 8)
        Else
            Buffer.BlockCopy(byteArray, 0, Data, Offset, byteArray.Length)
            Offset = Offset + byteArray.Length
        End If
    End Sub

    ''' <summary>
    ''' Packed with no padding, so the field order here is the byte order of the record. Changing,
    ''' adding or resizing a field moves every later offset, including the 40 and 48 used for
    ''' version 8.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Structure GearTable_t
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=16)> _
        Public Name As String
        Public DimLength As UInt16
        Public Min As UInt16
        Public Max As UInt16
        Public Type As UInt16
        Public InputLink As UInt16
        Public GearFlags As UInt16
        Public Gain As Single
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
        Public TabGroups() As UInt16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
        Public GearTable() As Short
    End Structure

    ''' <summary>
    ''' Splits a comma list and reads values from index TableLen onward, skipping the first TableLen
    ''' entries. Each value is converted back to raw form by the inverse of Values and clamped to
    ''' the 16-bit range.
    ''' </summary>
    Public Function UpdateValues(ByVal NewValues As String) As Boolean
        Try
            Dim _tmpData(m_GearTable.DimLength - 1) As Short
            Dim newValueArray() As String = NewValues.Split(",")

            For i = 0 To TableLen - 1
                ' A linked value is multiplied by LinkedGain, so 25 with gain 10 stores 250;
                ' otherwise it is divided by Gain, so 3.5 with Gain 0.1 stores 35. The result
                ' rounds to the nearest whole number when assigned.
                If m_GearTable.InputLink Then
                    ' Results above 32767 store 32767 and results below -32768 store -32768, so
                    ' out-of-range input saturates instead of throwing on conversion.
                    If CDbl(newValueArray(i + TableLen)) * m_LinkedGain > Short.MaxValue Then
                        _tmpData(i) = Short.MaxValue
                    ElseIf CDbl(newValueArray(i + TableLen)) * m_LinkedGain < Short.MinValue Then
                        _tmpData(i) = Short.MinValue
                    Else
                        _tmpData(i) = CDbl(newValueArray(i + TableLen)) * m_LinkedGain
                    End If
                Else
                    If CDbl(newValueArray(i + TableLen)) / m_GearTable.Gain > Short.MaxValue Then
                        _tmpData(i) = Short.MaxValue
                    ElseIf CDbl(newValueArray(i + TableLen)) / m_GearTable.Gain < Short.MinValue Then
                        _tmpData(i) = Short.MinValue
                    Else
                        _tmpData(i) = CDbl(newValueArray(i + TableLen)) / m_GearTable.Gain
                    End If
                End If
            Next

            ' Copies only DimLength entries over the start of the table, and only after every
            ' entry has parsed. A bad or missing entry therefore leaves the table unchanged, and
            ' entries past DimLength keep their values.
            Buffer.BlockCopy(_tmpData, 0, m_GearTable.GearTable, 0, _tmpData.Length * 2)
            Return True
        Catch ex As Exception
            ' Any failure, such as a non-numeric entry or too few entries, is logged and reported
            ' as False.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Equal when both refer to the same object, or when the names match and the raw tables match
    ''' element by element. Gain, type, length, links and tab groups are ignored.
    ''' </summary>
    Public Shared Operator =(ByVal a As GearTable, ByVal b As GearTable) As Boolean

        'check if same object;
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If
        'check special cases
        If (a Is Nothing) Or (b Is Nothing) Then
            Return False
        End If

        'now check object properties
        If (a.m_GearTable.Name <> b.m_GearTable.Name) Then Return False


        If (Not Enumerable.SequenceEqual(a.m_GearTable.GearTable, b.m_GearTable.GearTable)) Then Return False
        'all checks valid, definetly is the same
        Return True
    End Operator

    Public Shared Operator <>(ByVal a As GearTable, ByVal b As GearTable) As Boolean
        Return Not (a = b)
    End Operator
End Class

Public Class GearMap
    ''' <summary>
    ''' Column labels used by Values when bit 15 of xDimLength is clear, and always used by
    ''' ValueString.
    ''' </summary>
    Private GearLine() As String = {"R", "N", "1", "2", "3", "4", "5", "6", "7", "8"}
    Public m_GearMap As GearMap_t
    ''' <summary>
    ''' Per-axis gains kept only in the object, not serialized, and zero after the byte constructor.
    ''' x scales the column headers, y the row breakpoints in column 0, and z the cells.
    ''' </summary>
    Private m_xLinkedGain As Integer
    Private m_yLinkedGain As Integer
    Private m_zLinkedGain As Integer
    Private m_xLinkedUnit As String
    Private m_yLinkedUnit As String
    Private m_sHelperText As String = ""
    Private m_lstHideFromVariant As New List(Of String)

    Property TabGroup() As UInt16
        Get
            Return m_GearMap.TabGroup
        End Get
        Set(ByVal value As UInt16)
            m_GearMap.TabGroup = value
        End Set
    End Property

    Property UnitX As String
        Get
            Return m_GearMap.UnitX
        End Get
        Set(value As String)
            m_GearMap.UnitX = value
        End Set
    End Property
    Property UnitY As String
        Get
            Return m_GearMap.UnitY
        End Get
        Set(value As String)
            m_GearMap.UnitY = value
        End Set
    End Property

    Property Name As String
        Get
            Return m_GearMap.Name
        End Get
        Set(value As String)
            m_GearMap.Name = value
        End Set
    End Property

    ReadOnly Property Values As String(,)
        Get
            ' The grid has xDimLength+1 by yDimLength+1 entries, using the low 15 bits of
            ' xDimLength as the column count, and plotPoints(0, 0) stays Nothing. The first index
            ' is the column and the second the row.
            Dim plotPoints(m_GearMap.xDimLength And 32767, m_GearMap.yDimLength) As String
            ' Bit 15 of xDimLength chooses the column headers. When set, they are scaled values
            ' from entries 1 to n of table row 0. When clear, they are the gear labels, which
            ' allows at most 10 columns.
            If (m_GearMap.xDimLength And 32768) <> 0 Then
                For j = 1 To (m_GearMap.xDimLength And 32767)
                    If xInputLink Then
                        If m_xLinkedGain = 1 Then
                            plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) / m_xLinkedGain, 30, 2)
                        ElseIf m_xLinkedGain = 10 Then
                            plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) / m_xLinkedGain, 31, 2)
                        ElseIf m_xLinkedGain = 100 Then
                            plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) / m_xLinkedGain, 32, 2)
                        Else
                            plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) / m_xLinkedGain, 33, 2)
                        End If
                    Else
                        ' Without a link, the low 15 bits of the type choose the scale, so raw
                        ' 1234 with type 31 shows 123.4. A type outside 30 to 33 leaves the entry
                        ' Nothing, and the full type, bit 15 included, is passed on for display.
                        Select Case (m_GearMap.xType And 32767)
                            Case RawUnits_t.PHYSAL_UNIT_NONE   '/* PHYSAL_UNIT_NONE = 30 */
                                plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j), m_GearMap.xType, 2)
                            Case RawUnits_t.PHYSAL_UNIT_TIMES_TEN   '/* PHYSAL_UNIT_TIMES_TEN = 31 */
                                plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) * 0.1, m_GearMap.xType, 2)
                            Case 32   '/* PHYSAL_UNIT_TIMES_HUNDRED = 32 */
                                plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) * 0.01, m_GearMap.xType, 2)
                            Case 33   '/* PHYSAL_UNIT_TIMES_THOUSAND = 33 */
                                plotPoints(j, 0) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(j) * 0.001, m_GearMap.xType, 2)
                        End Select
                    End If
                Next
            Else
                For j = 1 To (m_GearMap.xDimLength)
                    plotPoints(j, 0) = GearLine(j - 1)
                Next
            End If

            ' Column 0 holds each row's breakpoint, scaled by the y settings; the other columns
            ' are cells scaled by the z settings. Grid row j, column i reads table index (j - 1) *
            ' 11 + i, so row 2, column 3 reads index 14.
            For i = 0 To (m_GearMap.xDimLength And 32767)
                For j = 1 To m_GearMap.yDimLength
                    If i = 0 Then
                        ' Linked scaling works as for the headers: divide by the axis gain and
                        ' pick display code 30 to 33 for a gain of 1, 10, 100 or anything else.
                        If yInputLink Then
                            If m_yLinkedGain = 1 Then
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_yLinkedGain, 30, 2)
                            ElseIf m_yLinkedGain = 10 Then
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_yLinkedGain, 31, 2)
                            ElseIf m_yLinkedGain = 100 Then
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_yLinkedGain, 32, 2)
                            Else
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_yLinkedGain, 33, 2)
                            End If
                        Else
                            Select Case (m_GearMap.yType And 32767)
                                Case RawUnits_t.PHYSAL_UNIT_NONE   '/* PHYSAL_UNIT_NONE = 30 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i), m_GearMap.yType, 2)
                                Case RawUnits_t.PHYSAL_UNIT_TIMES_TEN   '/* PHYSAL_UNIT_TIMES_TEN = 31 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) * 0.1, m_GearMap.yType, 2)
                                Case 32   '/* PHYSAL_UNIT_TIMES_HUNDRED = 32 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) * 0.01, m_GearMap.yType, 2)
                                Case 33   '/* PHYSAL_UNIT_TIMES_THOUSAND = 33 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) * 0.001, m_GearMap.yType, 2)
                            End Select
                        End If
                    Else
                        If zInputLink Then
                            If m_zLinkedGain = 1 Then
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_zLinkedGain, 30, 2)
                            ElseIf m_zLinkedGain = 10 Then
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_zLinkedGain, 31, 2)
                            ElseIf m_zLinkedGain = 100 Then
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_zLinkedGain, 32, 2)
                            Else
                                plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) / m_zLinkedGain, 33, 2)
                            End If
                        Else
                            Select Case (m_GearMap.zType And 32767)
                                Case RawUnits_t.PHYSAL_UNIT_NONE   '/* PHYSAL_UNIT_NONE = 30 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i), m_GearMap.zType, 2)
                                Case RawUnits_t.PHYSAL_UNIT_TIMES_TEN   '/* PHYSAL_UNIT_TIMES_TEN = 31 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) * 0.1, m_GearMap.zType, 2)
                                Case 32   '/* PHYSAL_UNIT_TIMES_HUNDRED = 32 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) * 0.01, m_GearMap.zType, 2)
                                Case 33   '/* PHYSAL_UNIT_TIMES_THOUSAND = 33 */
                                    plotPoints(i, j) = DisplayHelper.GetDisplayString(m_GearMap.GearTable(((j - 1) * 11) + i) * 0.001, m_GearMap.zType, 2)
                            End Select
                        End If
                    End If
                    ' With bit 15 set, rows stop after 11, the most the 121-entry table holds at a
                    ' stride of 11.
                    If (m_GearMap.xDimLength And 32768) <> 0 Then
                        If j = 11 Then Exit For
                    End If
                Next
            Next
            Return plotPoints
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw field, bit 15 included; the code here masks it with 32767 wherever it needs
    ''' the column count.
    ''' </summary>
    Property xTableLen() As UInt16
        Get
            Return m_GearMap.xDimLength
        End Get
        Set(ByVal value As UInt16)
            m_GearMap.xDimLength = value
        End Set
    End Property

    Property yTableLen() As UInt16
        Get
            Return m_GearMap.yDimLength
        End Get
        Set(ByVal value As UInt16)
            m_GearMap.yDimLength = value
        End Set
    End Property

    Property Table As Short()
        Get
            Return m_GearMap.GearTable
        End Get
        Set(value As Short())
            m_GearMap.GearTable = value
        End Set
    End Property

    Property xLinkedGain() As Integer
        Get
            Return m_xLinkedGain
        End Get
        Set(ByVal value As Integer)
            m_xLinkedGain = value
        End Set
    End Property

    Property yLinkedGain() As Integer
        Get
            Return m_yLinkedGain
        End Get
        Set(ByVal value As Integer)
            m_yLinkedGain = value
        End Set
    End Property

    Property zLinkedGain() As Integer
        Get
            Return m_zLinkedGain
        End Get
        Set(ByVal value As Integer)
            m_zLinkedGain = value
        End Set
    End Property

    Property xInputLink() As UInt16
        Get
            Return m_GearMap.xInputLink
        End Get
        Set(ByVal value As UInt16)
            m_GearMap.xInputLink = value
        End Set
    End Property
    Property yInputLink() As UInt16
        Get
            Return m_GearMap.yInputLink
        End Get
        Set(ByVal value As UInt16)
            m_GearMap.yInputLink = value
        End Set
    End Property
    Property zInputLink() As UInt16
        Get
            Return m_GearMap.zInputLink
        End Get
        Set(ByVal value As UInt16)
            m_GearMap.zInputLink = value
        End Set
    End Property

    ReadOnly Property yType As UInt16
        Get
            Return m_GearMap.yType
        End Get
    End Property
    ReadOnly Property zType As UInt16
        Get
            Return m_GearMap.zType
        End Get
    End Property
    ReadOnly Property xType As UInt16
        Get
            Return m_GearMap.xType
        End Get
    End Property

    Property xLinkedUnit() As String
        Get
            Return m_xLinkedUnit
        End Get
        Set(ByVal value As String)
            m_xLinkedUnit = value
        End Set
    End Property
    Property yLinkedUnit() As String
        Get
            Return m_yLinkedUnit
        End Get
        Set(ByVal value As String)
            m_yLinkedUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Raw, unscaled values as one comma list: a blank corner, a gear label per column, then for
    ''' each row its y breakpoint and a cell per column. The column count is the low 15 bits of
    ''' xDimLength. Example, 2 columns by 1 row: " ,R,N,y,c1,c2". The header takes the column count
    ''' + 1 entries, which UpdateValues skips.
    ''' </summary>
    ReadOnly Property ValueString() As String
        Get
            Dim ListString As String = " ,"
            For j = 0 To ((m_GearMap.xDimLength And 32767) - 1)
                ListString = ListString & GearLine(j) & ","
            Next
            For i = 0 To m_GearMap.yDimLength - 1
                For j = 0 To (m_GearMap.xDimLength And 32767)
                    ' CInt writes the stored signed value, so an entry holding 0x8000 comes out as
                    ' -32768. UpdateValues with the link set reads that back to the same bits.
                    ListString = ListString & CInt(m_GearMap.GearTable(j + i * 11)) & ","
                Next
            Next
            ' Drops the trailing comma. With no columns and no rows this leaves a single blank.
            ListString = ListString.Substring(0, ListString.Length - 1)
            Return ListString
        End Get
    End Property

    Property HelperText() As String
        Get
            Return m_sHelperText
        End Get
        Set(value As String)
            m_sHelperText = value
        End Set
    End Property

    Property HideFromVariant() As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(ByVal value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    ''' <summary>
    ''' Packed with no padding into 300 bytes: a 16-byte name, two dimension words, two 8-byte unit
    ''' strings, eleven 16-bit fields, then 121 table entries from byte 58. Field order is the
    ''' record's byte order.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Structure GearMap_t
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=16)> _
        Public Name As String
        Public xDimLength As UInt16
        Public yDimLength As UInt16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> _
        Public UnitX As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> _
        Public UnitY As String
        Public xMin As UInt16
        Public xMax As UInt16
        Public yMin As UInt16
        Public yMax As UInt16
        Public xInputLink As UInt16
        Public yInputLink As UInt16
        Public zInputLink As UInt16
        Public xType As UInt16
        Public yType As UInt16
        Public zType As UInt16
        Public TabGroup As UInt16
        ''' <summary>
        ''' The 121 entries form 11 rows of 11. Column 0 of each row holds its breakpoint and
        ''' columns 1 to 10 its cells, at index row * 11 + column.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=121)> _
        Public GearTable() As Short
    End Structure

    ''' <summary>
    ''' Builds a default map of 8 columns by 11 rows with y and z linked. The literal fills all 121
    ''' entries, and xType, yMin and yMax stay zero.
    ''' </summary>
    Sub New()
        m_GearMap.Name = "Torque Up"
        xTableLen = 8
        yTableLen = 11
        yInputLink = 15 'RPM
        yLinkedGain = 1
        zInputLink = 18
        zLinkedGain = 10
        m_GearMap.yType = RawUnits_t.PHYSAL_UNIT_NONE
        m_GearMap.zType = RawUnits_t.PHYSAL_UNIT_TIMES_TEN
        m_GearMap.GearTable = {
                        0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 0,     '//torqueup
                        1000, 10, 20, 30, 40, 50, 60, 70, 80, 0, 0,
                        2000, 80, 70, 60, 50, 40, 30, 20, 10, 0, 0,
                        3000, 10, 20, 30, 40, 50, 60, 70, 80, 0, 0,
                        4000, 80, 70, 60, 50, 40, 30, 20, 10, 0, 0,
                        5000, 10, 20, 30, 40, 50, 60, 70, 80, 0, 0,
                        6000, 80, 70, 60, 50, 40, 30, 20, 10, 0, 0,
                        7000, 10, 20, 30, 40, 50, 60, 70, 80, 0, 0,
                        8000, 80, 70, 60, 50, 40, 30, 20, 10, 0, 0,
                        9000, 10, 20, 30, 40, 50, 60, 70, 80, 0, 0,
                        10000, 80, 70, 60, 50, 40, 30, 20, 10, 0, 0}
        m_GearMap.UnitX = "Z"
        m_GearMap.UnitY = "RPM"

    End Sub

    ''' <summary>
    ''' Reads one 300-byte record at Offset and advances Offset by the same amount. Version is not
    ''' used, so every version shares this size.
    ''' </summary>
    Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)

        Dim gcHandle As Runtime.InteropServices.GCHandle
        Dim byteValue(System.Runtime.InteropServices.Marshal.SizeOf(m_GearMap) - 1) As Byte

        Buffer.BlockCopy(Data, Offset, byteValue, 0, byteValue.Length)
        gcHandle = Runtime.InteropServices.GCHandle.Alloc(byteValue, System.Runtime.InteropServices.GCHandleType.Pinned)

        Offset = Offset + Runtime.InteropServices.Marshal.SizeOf(m_GearMap)

        m_GearMap = CType(Runtime.InteropServices.Marshal.PtrToStructure(gcHandle.AddrOfPinnedObject(), m_GearMap.GetType), GearMap_t)

        gcHandle.Free()
    End Sub

    ''' <summary>
    ''' Writes the full 300-byte record at Offset and advances Offset by 300. Data must already have
    ''' room for it.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Runtime.InteropServices.Marshal.SizeOf(m_GearMap))
        Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(m_GearMap) - 1) As Byte
        Runtime.InteropServices.Marshal.StructureToPtr(m_GearMap, ptr, False)
        Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, Runtime.InteropServices.Marshal.SizeOf(m_GearMap))
        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        Buffer.BlockCopy(byteArray, 0, Data, Offset, byteArray.Length)
        Offset = Offset + byteArray.Length
    End Sub

    Public Function UpdateValues(ByVal NewValues As String) As Boolean
        Try
            ' Works in UShort so a negative raw value can be stored as its 16 bits. The copy back
            ' into the Short table reinterprets them, so 65531 reads as -5.
            Dim _tmpData(m_GearMap.GearTable.Length - 1) As UShort
            ' Starts from the current table, so entries not assigned below keep their values.
            Buffer.BlockCopy(m_GearMap.GearTable, 0, _tmpData, 0, _tmpData.Length * 2)
            ' Dropping a trailing comma keeps Split from adding an empty last entry, which CDbl
            ' would reject.
            If NewValues.EndsWith(",") Then NewValues = NewValues.Substring(0, NewValues.Length - 1)
            Dim newValueArray() As String = NewValues.Split(",")
            ' Skips the header: a blank corner plus a label per column, as written by ValueString.
            Dim index As Integer = (m_GearMap.xDimLength And 32767) + 1

            ' Walks row by row, breakpoint first and then each column's cell, in the order
            ' ValueString writes them. The loop allows one row past yDimLength but stops as soon
            ' as the list runs out, so the input length bounds what is written.
            For i = 0 To m_GearMap.yDimLength
                For j = 0 To (m_GearMap.xDimLength And 32767)
                    If j = 0 Then
                        ' An entry is written only when its axis link is nonzero; otherwise the
                        ' old value stays, though index still moves past the entry.
                        If yInputLink Then
                            If ((CDbl(newValueArray(index)) * yLinkedGain) > Short.MaxValue) Then
                                _tmpData((i * 11) + j) = Short.MaxValue
                            ElseIf ((CDbl(newValueArray(index)) * yLinkedGain) < Short.MinValue) Then
                                _tmpData((i * 11) + j) = 32768	'0x8000 stands for null value.
                            Else
                                ' CShort rounds, and And &HFFFF turns a negative result into its
                                ' 16-bit pattern, so -0.5 with gain 10 gives -5, stored as 65531.
                                _tmpData((i * 11) + j) = CShort(CDbl(newValueArray(index)) * m_yLinkedGain) And &HFFFF
                            End If
                        End If
                    Else
                        If zInputLink Then
                            If ((CDbl(newValueArray(index)) * zLinkedGain) > Short.MaxValue) Then
                                _tmpData((i * 11) + j) = Short.MaxValue
                            ElseIf ((CDbl(newValueArray(index)) * zLinkedGain) < Short.MinValue) Then
                                _tmpData((i * 11) + j) = 32768	'0x8000 stands for null value.
                            Else
                                _tmpData((i * 11) + j) = CShort(CDbl(newValueArray(index)) * m_zLinkedGain) And &HFFFF
                            End If
                        End If
                    End If

                    index = index + 1
                    If (index > newValueArray.Length - 1) Then Exit For
                Next
                If (index > newValueArray.Length - 1) Then Exit For
            Next
            ' Replaces all 121 entries: anything not assigned above keeps its value.
            Buffer.BlockCopy(_tmpData, 0, m_GearMap.GearTable, 0, _tmpData.Length * 2)
            ' Runs after the table is replaced, so an exception from here on returns False with
            ' the new values kept. yMin and yMax come from column 0 of the first yDimLength rows,
            ' a negative one kept as its 16 bits as in the table.
            Dim minY As Integer = Integer.MaxValue
            Dim maxY As Integer = Integer.MinValue
            For i = 0 To m_GearMap.yDimLength - 1
                If (m_GearMap.GearTable(i * 11) < minY) Then
                    minY = m_GearMap.GearTable(i * 11)
                End If
                If (m_GearMap.GearTable(i * 11) > maxY) Then
                    maxY = m_GearMap.GearTable(i * 11)
                End If
            Next
            m_GearMap.yMin = minY And &HFFFF
            m_GearMap.yMax = maxY And &HFFFF
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Compares only the name and the 121 raw entries; dimensions, units, types, links and limits
    ''' do not affect equality.
    ''' </summary>
    Public Shared Operator =(ByVal a As GearMap, ByVal b As GearMap) As Boolean

        'check if same object;
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If
        'check special cases
        If (a Is Nothing) Or (b Is Nothing) Then
            Return False
        End If

        'now check object properties
        If (a.m_GearMap.Name <> b.m_GearMap.Name) Then Return False

        If (Not Enumerable.SequenceEqual(a.m_GearMap.GearTable, b.m_GearMap.GearTable)) Then Return False
        'all checks valid, definetly is the same
        Return True
    End Operator

    Public Shared Operator <>(ByVal a As GearMap, ByVal b As GearMap) As Boolean
        Return Not (a = b)
    End Operator

End Class
