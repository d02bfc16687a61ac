Imports ZalviRio

''' <summary>
''' A three axis map: a 12 by 12 grid of shorts, stored row-major with a stride of 12. Row 0 holds
''' the x axis (columns 1 and up), column 0 holds the y axis (rows 1 and up), and the other cells
''' the z values; cell (0, 0) is unused. xTableLen and yTableLen count the axis row and column too.
''' Each axis is scaled by its linked input's divider, or by its own type (30 to 33) when unlinked.
''' </summary>
Public Class _3DMap
    Private Const ROW As Integer = 12
    Public m_3DMap As ThreeDMap_t
    Private m_xLinkedGain As Integer
    Private m_yLinkedGain As Integer
    Private m_zLinkedGain As Integer
    Private m_xLinkedUnit As String = ""
    Private m_yLinkedUnit As String = ""

    ''' <summary>
    ''' Raised by UpdateValues once new values are in the table.
    ''' </summary>
    Public Event DataChanged As EventHandler

    ''' <summary>
    ''' Packed to 346 bytes: the 58-byte head of a gear map record, then 144 shorts for the grid.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Structure ThreeDMap_t
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=16)>
        Public Name As String
        Public xDimLength As UInt16
        Public yDimLength As UInt16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)>
        Public UnitX As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)>
        Public UnitY As String
        Public xMin As Int16
        Public xMax As Int16
        Public yMin As Int16
        Public yMax As Int16
        Public xInputLink As UInt16
        Public yInputLink As UInt16
        Public zInputLink As UInt16
        Public xType As UInt16
        Public yType As UInt16
        Public zType As UInt16
        Public TabGroup As UInt16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=144)>
        Public MapTable() As Short
    End Structure

    ''' <summary>
    ''' Reads one 346-byte record at Offset and advances Offset past it.
    ''' </summary>
    Sub New(ByVal Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim byteValue(Runtime.InteropServices.Marshal.SizeOf(m_3DMap) - 1) As Byte
        Buffer.BlockCopy(Data, Offset, byteValue, 0, byteValue.Length)
        Dim gcHandle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(byteValue, Runtime.InteropServices.GCHandleType.Pinned)
        Offset = Offset + byteValue.Length
        m_3DMap = CType(Runtime.InteropServices.Marshal.PtrToStructure(gcHandle.AddrOfPinnedObject(), m_3DMap.GetType), ThreeDMap_t)
        gcHandle.Free()
    End Sub

    ''' <summary>
    ''' Writes the 346 bytes at Offset and advances Offset; Data must already have room.
    ''' </summary>
    Public Sub ToByteArray(ByRef Data() As Byte, ByRef Offset As Integer, ByVal Version As Integer)
        Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(m_3DMap)
        Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
        Runtime.InteropServices.Marshal.StructureToPtr(m_3DMap, ptr, False)
        Runtime.InteropServices.Marshal.Copy(ptr, Data, Offset, size)
        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        Offset = Offset + size
    End Sub

    Property Name As String
        Get
            Return m_3DMap.Name
        End Get
        Set(value As String)
            m_3DMap.Name = value
        End Set
    End Property

    Property TabGroup() As UInt16
        Get
            Return m_3DMap.TabGroup
        End Get
        Set(ByVal value As UInt16)
            m_3DMap.TabGroup = value
        End Set
    End Property

    Property Table As Short()
        Get
            Return m_3DMap.MapTable
        End Get
        Set(value As Short())
            m_3DMap.MapTable = value
        End Set
    End Property

    Property xTableLen() As UInt16
        Get
            Return m_3DMap.xDimLength
        End Get
        Set(ByVal value As UInt16)
            m_3DMap.xDimLength = value
        End Set
    End Property

    Property yTableLen() As UInt16
        Get
            Return m_3DMap.yDimLength
        End Get
        Set(ByVal value As UInt16)
            m_3DMap.yDimLength = value
        End Set
    End Property

    Property xInputLink() As UInt16
        Get
            Return m_3DMap.xInputLink
        End Get
        Set(ByVal value As UInt16)
            m_3DMap.xInputLink = value
        End Set
    End Property

    Property yInputLink() As UInt16
        Get
            Return m_3DMap.yInputLink
        End Get
        Set(ByVal value As UInt16)
            m_3DMap.yInputLink = value
        End Set
    End Property

    Property zInputLink() As UInt16
        Get
            Return m_3DMap.zInputLink
        End Get
        Set(ByVal value As UInt16)
            m_3DMap.zInputLink = value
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

    ReadOnly Property xType As UInt16
        Get
            Return m_3DMap.xType
        End Get
    End Property

    ReadOnly Property yType As UInt16
        Get
            Return m_3DMap.yType
        End Get
    End Property

    ReadOnly Property zType As UInt16
        Get
            Return m_3DMap.zType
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
    ''' The divider of cell (x, y): the x axis in row 0, the y axis in column 0, z elsewhere. A
    ''' linked axis takes its linked gain; an unlinked one 1, 10, 100 or 1000 for types 30 to 33.
    ''' </summary>
    Private Function Divider(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim Link As UInt16 = m_3DMap.zInputLink
        Dim Gain As Integer = m_zLinkedGain
        Dim Type As Integer = m_3DMap.zType And 32767
        If y = 0 Then
            Link = m_3DMap.xInputLink : Gain = m_xLinkedGain : Type = m_3DMap.xType And 32767
        ElseIf x = 0 Then
            Link = m_3DMap.yInputLink : Gain = m_yLinkedGain : Type = m_3DMap.yType And 32767
        End If
        If Link <> 0 Then Return Gain
        If Type >= 30 AndAlso Type <= 33 Then Return CInt(10 ^ (Type - 30))
        Return 1
    End Function

    ''' <summary>
    ''' The grid as text, indexed (x, y), with (0, 0) left Nothing. Example: raw 25 with divider 10
    ''' shows as 2.5.
    ''' </summary>
    ReadOnly Property Values As String(,)
        Get
            Dim plotPoints((m_3DMap.xDimLength And 32767) - 1, (m_3DMap.yDimLength And 32767) - 1) As String
            For y As Integer = 0 To plotPoints.GetUpperBound(1)
                For x As Integer = 0 To plotPoints.GetUpperBound(0)
                    If x = 0 AndAlso y = 0 Then Continue For
                    Dim d As Integer = Divider(x, y)
                    Dim code As Integer = 33
                    If d = 1 Then code = 30 Else If d = 10 Then code = 31 Else If d = 100 Then code = 32
                    plotPoints(x, y) = DisplayHelper.GetDisplayString(m_3DMap.MapTable(y * ROW + x) / d, code, 2)
                Next
            Next
            Return plotPoints
        End Get
    End Property

    ''' <summary>
    ''' Values as one comma list, row by row with x varying fastest, the corner left empty; the
    ''' form UpdateValues takes.
    ''' </summary>
    ReadOnly Property ValueString() As String
        Get
            Dim v As String(,) = Values
            Dim items As New List(Of String)
            For y As Integer = 0 To v.GetUpperBound(1)
                For x As Integer = 0 To v.GetUpperBound(0)
                    items.Add(v(x, y))
                Next
            Next
            Return String.Join(",", items)
        End Get
    End Property

    ''' <summary>
    ''' Takes a comma list in the order of ValueString; entries past the grid are ignored and empty
    ''' ones keep their cell. Values are scaled back by each cell's divider and clamped to the Short
    ''' range. Nothing is stored unless every entry converts; then the axis limits are recomputed.
    ''' </summary>
    Public Function UpdateValues(ByVal NewValues As String) As Boolean
        Try
            Dim xLen As Integer = m_3DMap.xDimLength And 32767
            Dim yLen As Integer = m_3DMap.yDimLength And 32767
            Dim newValueArray() As String = NewValues.Split(","c)
            Dim tmpData() As Short = CType(m_3DMap.MapTable.Clone(), Short())
            For i As Integer = 0 To Math.Min(newValueArray.Length, xLen * yLen) - 1
                If newValueArray(i).Trim() = "" Then Continue For
                Dim x As Integer = i Mod xLen
                Dim y As Integer = i \ xLen
                Dim raw As Double = Math.Round(CDbl(newValueArray(i)) * Divider(x, y))
                tmpData(y * ROW + x) = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, raw)))
            Next
            m_3DMap.MapTable = tmpData
            m_3DMap.xMin = Short.MaxValue : m_3DMap.xMax = Short.MinValue
            For x As Integer = 1 To xLen - 1
                m_3DMap.xMin = Math.Min(m_3DMap.xMin, tmpData(x))
                m_3DMap.xMax = Math.Max(m_3DMap.xMax, tmpData(x))
            Next
            m_3DMap.yMin = Short.MaxValue : m_3DMap.yMax = Short.MinValue
            For y As Integer = 1 To yLen - 1
                m_3DMap.yMin = Math.Min(m_3DMap.yMin, tmpData(y * ROW))
                m_3DMap.yMax = Math.Max(m_3DMap.yMax, tmpData(y * ROW))
            Next
            RaiseEvent DataChanged(Me, EventArgs.Empty)
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Equal when both are the same object, or when Name and the whole grid match.
    ''' </summary>
    Public Shared Operator =(ByVal a As _3DMap, ByVal b As _3DMap) As Boolean
        If Object.ReferenceEquals(a, b) Then Return True
        If (a Is Nothing) Or (b Is Nothing) Then Return False
        If (a.m_3DMap.Name <> b.m_3DMap.Name) Then Return False
        Return Enumerable.SequenceEqual(a.m_3DMap.MapTable, b.m_3DMap.MapTable)
    End Operator

    Public Shared Operator <>(ByVal a As _3DMap, ByVal b As _3DMap) As Boolean
        Return Not (a = b)
    End Operator

End Class
