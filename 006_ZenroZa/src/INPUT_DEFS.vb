' Wraps one input record from a packed binary configuration (Input_t) and exposes its fields as
' properties. Stored values are integers. Y points, alarms, default and live readings are divided
' by Divider for display and multiplied by it on entry. X points use the power of ten chosen by
' XType. The byte constructor reads one record and advances a shared offset, so records are read
' in sequence. UpdateLiveValues fills the live readings by matching addresses, and the = operator
' compares two inputs on a chosen subset of fields.
Imports System.Runtime.InteropServices

Public Class Input
    ''' <summary>
    ''' Source Name / Address when plotted in concertX
    ''' </summary>
    Private m_SourceName As String
    Public Property SourceName() As String
        Get
            Return m_SourceName
        End Get
        Set(ByVal Value As String)
            m_SourceName = Value
        End Set
    End Property

    ''' <summary>
    ''' Because this is a field rather than a property, callers and this class can assign members of
    ''' the structure in place instead of working on a copy.
    ''' </summary>
    Public m_Input As Input_t

    Public Property Name() As String
        Get
            Return m_Input.Name
        End Get
        Set(ByVal Value As String)
            ' Name is marshalled as a 16-byte ANSI string whose last byte is the terminator, so at
            ' most 15 characters are kept.
            If Value.Length > 15 Then
                m_Input.Name = Value.Substring(0, 15)
            Else
                m_Input.Name = Value
            End If

        End Set
    End Property

    Public Property Source() As UInt32
        Get
            Return m_Input.SourceAdd
        End Get
        Set(ByVal Value As UInt32)
            m_Input.SourceAdd = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the scale of the X half of CalTable. F0 to F3 mean 1, 10, 100 and 1000. An unknown
    ''' value leaves X strings as Nothing in Values and X entries as zero in UpdateValues, and
    ''' counts as 1 in UpdateSrcGain.
    ''' </summary>
    Private m_XType As String = "F0"
    ''' <summary>
    ''' The current fraction of the input
    ''' </summary>
    Public Property XType() As String
        Get
            Return m_XType
        End Get
        Set(ByVal value As String)
            m_XType = value

        End Set
    End Property

    ''' <summary>
    ''' The calibration values
    ''' </summary>
    Public Property Values() As String(,)
        Get
            ' Str(i, 0) is X point i from CalTable(i), and Str(i, 1) is Y point i from CalTable(11
            ' + i); for example, with XType F1 a stored X value of 125 is passed as 12.5 with code
            ' 31.
            Dim Str(10, 1) As String
            For j = 0 To 1
                For i = 0 To 10
                    If j = 0 Then

                        Select Case m_XType
                            Case "F0"
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i), 30, 4)
                            Case "F1"
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / 10, 31, 4)
                            Case "F2"
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / 100, 32, 4)
                            Case "F3"
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / 1000, 33, 4)
                        End Select
                    Else

                        ' The Divider range picks the code passed to GetDisplayString. 0 and 1
                        ' show the raw value, while anything above 1000 is divided but paired with
                        ' code 30; for example, Divider 100 and CalTable(13) = 2550 give 25.5 for
                        ' Str(2, 1).
                        Select Case m_Input.Divider
                            Case 0 To 1
                                Str(i, j) = DisplayHelper.GetDisplayString(CDbl(m_Input.CalTable((j * 11) + i)), 30, 4)
                            Case 2 To 10
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / m_Input.Divider, 31, 4)
                            Case 11 To 100
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / m_Input.Divider, 32, 4)
                            Case 101 To 1000
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / m_Input.Divider, 33, 4)
                            Case Else
                                Str(i, j) = DisplayHelper.GetDisplayString(m_Input.CalTable((j * 11) + i) / m_Input.Divider, 30, 4)
                        End Select
                    End If

                Next
            Next
            Return Str
        End Get
        Set(ByVal value As String(,))

        End Set
    End Property

    ''' <summary>
    ''' The calibration/curve table
    ''' </summary>
    Public Property Table() As Int32()
        Get
            ' Returns the stored array itself, not a copy, so changes made by the caller land
            ' directly in this input; UpdateValues relies on this when it copies into Me.Table.
            Return m_Input.CalTable
        End Get
        Set(ByVal Value As Int32())
            m_Input.CalTable = Value
        End Set
    End Property

    Public Property Units() As String
        Get
            Return m_Input.Unit
        End Get
        Set(ByVal Value As String)
            ' Unit is a 6-byte marshalled string including its terminator, which leaves room for 5
            ' characters.
            If Value.Length > 5 Then
                m_Input.Unit = Value.Substring(0, 5)
            Else
                m_Input.Unit = Value
            End If

        End Set
    End Property

    #Region "Error Value"
    Public Property ErrorMin() As Int32
        Get
            Return m_Input.ErrorMin
        End Get
        Set(ByVal Value As Int32)
            m_Input.ErrorMin = Value
        End Set
    End Property

    Public Property ErrorMax() As Int32
        Get
            Return m_Input.ErrorMax
        End Get
        Set(ByVal Value As Int32)
            m_Input.ErrorMax = Value
        End Set
    End Property


    Public Property ErrorType() As UInt16
        Get
            Return m_Input.ErrorType
        End Get
        Set(ByVal Value As UInt16)
            m_Input.ErrorType = Value
        End Set
    End Property
#End Region

#Region "Error Marking"
    ''' <summary>
    ''' The number of system scans over which to filter input
    ''' </summary>
    Public Property Filter() As UInt16
        Get
            Return m_Input.Filter
        End Get
        Set(ByVal Value As UInt16)
            m_Input.Filter = Value
        End Set
    End Property

    Public Property UseError() As UInt16
        Get
            Return m_Input.UseError
        End Get
        Set(ByVal Value As UInt16)
            m_Input.UseError = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Live readings: m_Source, m_uFilt and m_Final are what RawData, InterData and FinalData show,
    ''' while the two Temp fields hold readings until UpdateLiveValues commits a complete set.
    ''' </summary>
    Private m_Source As Int32
    Private m_uFilt As Int32
    Private m_SourceTemp As Int32
    Private m_uFiltTemp As Int32
    Private m_Final As Int32
    Public ReadOnly Property RawData() As Int32
        Get
            Return m_Source
        End Get
    End Property

    Public ReadOnly Property InterData() As String
        Get
            ' Uses the same Divider scaling as the Y points; for example, Divider 10 and m_uFilt
            ' 347 give 34.7 with code 31.
            Dim dblTemp As Double = m_uFilt
            Select Case m_Input.Divider
                Case 0 To 1
                    Return DisplayHelper.GetDisplayString(dblTemp, 30, 4)
                Case 2 To 10
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 31, 4)
                Case 11 To 100
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 32, 4)
                Case 101 To 1000
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 33, 4)
                Case Else
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 30, 4)
            End Select
        End Get
    End Property

    Public ReadOnly Property FinalData() As String
        Get
            Dim dblTemp As Double = m_Final
            Select Case m_Input.Divider
                Case 0 To 1
                    Return DisplayHelper.GetDisplayString(dblTemp, 30, 4)
                Case 2 To 10
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 31, 4)
                Case 11 To 100
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 32, 4)
                Case 101 To 1000
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 33, 4)
                Case Else
                    Return DisplayHelper.GetDisplayString(dblTemp / m_Input.Divider, 30, 4)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The Divider of the Input
    ''' </summary>
    Public Property Divider() As UInt16
        Get
            Return m_Input.Divider
        End Get
        Set(ByVal Value As UInt16)
            ' Switching Divider rescales the stored Y points, alarms and default so their
            ' displayed values stay the same. The factor is the integer quotient of the larger
            ' divider by the smaller; for example, going from 10 to 100 turns 250 into 2500, and
            ' going back turns 2505 into 250.
            If Value <> m_Input.Divider AndAlso m_Input.Divider <> 0 Then
                If Value > m_Input.Divider Then
                    ' Only indices 11 to 21, the Y half, depend on Divider; the X half follows
                    ' XType and is left unchanged.
                    For i As Integer = 11 To m_Input.CalTable.Length - 1
                        m_Input.CalTable(i) *= Value \ m_Input.Divider
                    Next
                    'These are ints not floats so rounding gets lost. Multiplication should not lead to loss of accuracy unless you are scaling something below the divider level
                    m_Input.AlarmMin *= Value \ m_Input.Divider
                    m_Input.AlarmMax *= Value \ m_Input.Divider


                    m_Input.DefaultValue *= Value \ m_Input.Divider
                Else
                    For i As Integer = 11 To m_Input.CalTable.Length - 1
                        m_Input.CalTable(i) \= m_Input.Divider \ Value
                    Next
                    'These are ints not floats so rounding gets lost. Division should find the original value
                    m_Input.AlarmMin \= m_Input.Divider \ Value
                    m_Input.AlarmMax \= m_Input.Divider \ Value


                    m_Input.DefaultValue \= m_Input.Divider \ Value
                End If
            End If
            ' The new Divider is always stored. When the old Divider was 0, nothing is rescaled,
            ' so the existing stored values are taken as already being in the new scale.
            m_Input.Divider = Value
        End Set
    End Property

    ''' <summary>
    ''' The Name or alias of the input
    ''' </summary>
    Public Property AliasName() As String
        Get
            Return m_Input.AliasText
        End Get
        Set(ByVal Value As String)
            ' If the text is longer than AliasLen, it is cut to at most 6 characters; otherwise at
            ' most 15 are kept to fit the 16-byte field. With AliasLen 0, as set for older
            ' configurations, any non-empty text ends up with at most 6 characters.
            If Value.Length > (m_Input.AliasLen) Then
                m_Input.AliasText = Value.Substring(0, Math.Min(6, Value.Length))
            Else
                If Value.Length > 15 Then
                    Value = Value.Substring(0, 15)
                End If
                m_Input.AliasText = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' What is the low fault/alarm.
    ''' </summary>
    Public Property AlarmMin() As String
        Get
            Select Case m_Input.Divider
                Case 0 To 1
                    Return DisplayHelper.GetDisplayString(CDbl(m_Input.AlarmMin), 30, 4)
                Case 2 To 10
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMin / m_Input.Divider, 31, 4)
                Case 11 To 100
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMin / m_Input.Divider, 32, 4)
                Case 101 To 1000
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMin / m_Input.Divider, 33, 4)
                Case Else
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMin / m_Input.Divider, 30, 4)
            End Select
        End Get
        Set(ByVal Value As String)
            ' The text is converted implicitly and multiplied by Divider before being stored as an
            ' integer; for example, "2.5" with Divider 10 stores 25.
            m_Input.AlarmMin = Value * m_Input.Divider
        End Set
    End Property

    ''' <summary>
    ''' What is the high fault/alarm.
    ''' </summary>
    Public Property AlarmMax() As String
        Get
            Select Case m_Input.Divider
                Case 0 To 1
                    Return DisplayHelper.GetDisplayString(CDbl(m_Input.AlarmMax), 30, 4)
                Case 2 To 10
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMax / m_Input.Divider, 31, 4)
                Case 11 To 100
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMax / m_Input.Divider, 32, 4)
                Case 101 To 1000
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMax / m_Input.Divider, 33, 4)
                Case Else
                    Return DisplayHelper.GetDisplayString(m_Input.AlarmMax / m_Input.Divider, 30, 4)
            End Select
        End Get
        Set(ByVal Value As String)
            m_Input.AlarmMax = Value * m_Input.Divider
        End Set
    End Property

    ''' <summary>
    ''' What is the Default Value.
    ''' </summary>
    Public Property DefaultValue() As String
        Get
            Select Case m_Input.Divider
                Case 0 To 1
                    Return DisplayHelper.GetDisplayString(CDbl(m_Input.DefaultValue), 30, 4)
                Case 2 To 10
                    Return DisplayHelper.GetDisplayString(m_Input.DefaultValue / m_Input.Divider, 31, 4)
                Case 11 To 100
                    Return DisplayHelper.GetDisplayString(m_Input.DefaultValue / m_Input.Divider, 32, 4)
                Case 101 To 1000
                    Return DisplayHelper.GetDisplayString(m_Input.DefaultValue / m_Input.Divider, 33, 4)
                Case Else
                    Return DisplayHelper.GetDisplayString(m_Input.DefaultValue / m_Input.Divider, 30, 4)
            End Select
        End Get
        Set(ByVal Value As String)
            m_Input.DefaultValue = Value * m_Input.Divider
        End Set
    End Property

    ''' <summary>
    ''' What is the master gain value - not selectable for test digitals
    ''' </summary>
    Public ReadOnly Property MasterGain() As UInt32
        Get
            Return m_Input.MasterGain
        End Get
    End Property

    ''' <summary>
    ''' Position of the field in the communication frame
    ''' </summary>
    Public Property CANTimeoutPos() As UInt16
        Get
            Return m_Input.CANTOPos
        End Get
        Set(ByVal Value As UInt16)
            m_Input.CANTOPos = Value
        End Set
    End Property

    Private m_sHelperText As String = ""
    ''' <summary>
    ''' The helper text provided by the Ixbedor Device File
    ''' </summary>
    Public Property HelperText() As String
        Get
            Return m_sHelperText
        End Get
        Set(ByVal value As String)
            m_sHelperText = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the list itself, so items the caller adds or removes change this input.
    ''' </summary>
    Private m_lstHideFromVariant As New List(Of String)
    ''' <summary>
    ''' Variants to hide the option from
    ''' </summary>
    Public Property HideFromVariant() As List(Of String)
        Get
            Return m_lstHideFromVariant
        End Get
        Set(ByVal value As List(Of String))
            m_lstHideFromVariant = value
        End Set
    End Property

    Public Sub New()
        ' Allocates 22 entries, matching SizeConst of CalTable: 11 X points followed by 11 Y
        ' points.
        m_Input.CalTable = New Int32(21) {}
    End Sub

    ''' <summary>
    ''' Reads one Input_t from Data at Offset and moves Offset past the bytes consumed, so a caller
    ''' can read consecutive records from one buffer. CFGLevel selects how many bytes count as
    ''' consumed.
    ''' </summary>
    Public Sub New(ByVal Data As Byte(), ByRef Offset As Integer, ByVal CFGLevel As Integer)

        Dim SS As Byte()
        ' The buffer is sized to the marshalled size of Input_t; with Pack 1 this is the plain sum
        ' of the field sizes.
        ReDim SS((System.Runtime.InteropServices.Marshal.SizeOf(m_Input) - 1))

        ' BlockCopy throws if fewer than that many bytes remain after Offset.
        Buffer.BlockCopy(Data, Offset, SS, 0, SS.Length)
        Dim pinnedArray As GCHandle = GCHandle.Alloc(SS, GCHandleType.Pinned)
        Offset += Marshal.SizeOf(m_Input)

        ' The buffer is pinned so its address stays fixed while PtrToStructure builds the
        ' structure, including its strings and the CalTable array.
        m_Input = CType(Marshal.PtrToStructure(pinnedArray.AddrOfPinnedObject, m_Input.GetType), Input_t)
        ' Below level 6, a record is 26 bytes shorter, so Offset is pulled back and the next
        ' record starts at the right place. The alarm, switch and alias fields are reset, because
        ' the bytes read into them are not used for these levels.
        If CFGLevel < 6 Then
            Offset -= 26
            m_Input.AlarmMask = 0  'Can only have one fault, cannot have error mem.
            m_Input.AlarmMin = 0
            m_Input.AlarmMax = 0
            m_Input.SwitchInput = 0
            m_Input.SwLatching = 0
            m_Input.AliasLen = 0
            m_Input.AliasText = ""

        End If


        ' Releases the pin once the structure has been copied out.
        pinnedArray.Free()
    End Sub

    Public Function UpdateValues(ByVal NewValues As String) As Boolean
        Try
            ' In a two-dimensional Int32 array, row 0 (X) comes first in memory and row 1 (Y)
            ' follows, each taking 44 bytes. This matches the order of CalTable, so a single
            ' 88-byte copy fills all 22 entries.
            Dim table(1, 10) As Int32
            ' At least 22 comma-separated numbers are expected; if there are fewer, the index
            ' exception is caught below before anything is copied, so the table stays unchanged.
            Dim tmparray As String() = NewValues.Split(","c)

            For j = 0 To 1
                For i = 0 To 10
                    If j = 0 Then
                        Select Case m_XType
                            Case "F0"
                                ' X entries are multiplied by the XType scale and rounded into
                                ' Int32; for example, "1.5" with F1 stores 15.
                                table(j, i) = CDbl(tmparray((j * 11) + i))
                            Case "F1"
                                table(j, i) = tmparray((j * 11) + i) * 10
                            Case "F2"
                                table(j, i) = tmparray((j * 11) + i) * 100
                            Case "F3"
                                table(j, i) = tmparray((j * 11) + i) * 1000
                        End Select
                    Else
                        ' Y entries use the Divider scale, so they read back through Values
                        ' unchanged; with Divider 0 every Y entry becomes 0.
                        table(j, i) = tmparray((j * 11) + i) * m_Input.Divider
                    End If

                Next
            Next
            ' Copies into the existing CalTable array in place, so it must already hold at least
            ' 22 entries.
            Buffer.BlockCopy(table, 0, Me.Table, 0, 88)
            Return True
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

    Public Sub UpdateLiveValues(ByVal Address As UInt32, ByVal Data As Int32)
        ' Only the low 24 bits of each configured address are compared. If two configured
        ' addresses match the same Address, the earlier branch wins.
        If (m_Input.SourceAdd And &HFFFFFF) = Address Then
            m_SourceTemp = Data
        ElseIf (m_Input.UnFiltAddr And &HFFFFFF) = Address Then
            m_uFiltTemp = Data
        ElseIf (m_Input.OutputAddr And &HFFFFFF) = Address Then
            ' The output reading commits the buffered source and unfiltered readings together with
            ' itself, so the three displayed values always come from one set. A source or
            ' unfiltered reading that arrives after the output waits for the next output reading.
            m_Source = m_SourceTemp
            m_uFilt = m_uFiltTemp
            m_Final = Data
        End If
    End Sub

    ''' <summary>
    ''' This rescales the X half from the current XType scale to SrcGain. For example, XType F1
    ''' (10) with SrcGain 100 multiplies by 10. Alarms and default follow Divider and are left
    ''' alone. XType itself is not changed here, and exceptions are logged and swallowed.
    ''' </summary>
    Public Sub UpdateSrcGain(ByVal SrcGain As Integer)
        'Handles reverse multiplication due to resolution change with threshold
        Try
            ' Same mapping of XType to a scale as Values and UpdateValues, except that any
            ' unrecognised text counts as 1.
            Dim Multip As Integer
            Select Case XType.ToUpper
                Case "F0"
                    Multip = 1
                Case "F1"
                    Multip = 10
                Case "F2"
                    Multip = 100
                Case "F3"
                    Multip = 1000
                Case Else
                    Multip = 1
            End Select
            ' Equal scales leave the table untouched, and only the X half (indices 0 to 10) is
            ' ever changed.
            If SrcGain <> Multip Then
                If Multip < SrcGain Then
                    For i As Integer = 0 To 10
                        'These are ints not floats so rounding gets lost. Multiplication should not lead to loss of accuracy unless you are scaling something below the divider level
                        m_Input.CalTable(i) *= SrcGain \ Multip
                    Next
                Else
                    ' For example, XType F3 with SrcGain 10 divides by 100, turning 12345 into
                    ' 123. A SrcGain of 0 throws on the integer division before any entry changes.
                    For i As Integer = 0 To 10
                        'These are ints not floats so rounding gets lost. Division should find the original value
                        m_Input.CalTable(i) \= Multip \ SrcGain
                    Next
                End If
            End If

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try


    End Sub
    ''' <summary>
    ''' Two Nothing references count as equal, and a single Nothing counts as unequal. Divider,
    ''' XType, MasterGain, CANTOPos, the output and unfiltered addresses, the masks and the switch
    ''' fields are not compared.
    ''' </summary>
    Public Shared Operator =(ByVal a As Input, ByVal b As Input) As Boolean
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If
        If a Is Nothing Or b Is Nothing Then
            Return False
        End If
        If a.m_Input.Name <> b.m_Input.Name Then Return False
        ' A difference in source address is accepted as long as SourceName matches.
        If a.m_Input.SourceAdd <> b.m_Input.SourceAdd Then
            ''Dot this to support older config files that don't have source add
            If a.SourceName <> b.SourceName Then
                Return False
            End If
        End If
        ' All 22 calibration entries must match in order.
        If a.m_Input.CalTable.SequenceEqual(b.m_Input.CalTable) = False Then Return False
        If a.m_Input.ErrorMin <> b.m_Input.ErrorMin Then Return False
        If a.m_Input.ErrorMax <> b.m_Input.ErrorMax Then Return False
        If a.m_Input.ErrorType <> b.m_Input.ErrorType Then Return False
        If a.m_Input.Unit <> b.m_Input.Unit Then Return False
        If a.m_Input.Filter <> b.m_Input.Filter Then Return False
        If a.m_Input.UseError <> b.m_Input.UseError Then Return False
        If a.m_Input.AliasText <> b.m_Input.AliasText Then Return False
        If a.m_Input.AlarmMin <> b.m_Input.AlarmMin Then Return False
        If a.m_Input.AlarmMax <> b.m_Input.AlarmMax Then Return False
        If a.m_Input.AliasLen <> b.m_Input.AliasLen Then Return False

        If a.m_Input.DefaultValue <> b.m_Input.DefaultValue Then Return False


        Return True
    End Operator
    ''' <summary>
    ''' Defined as the exact negation of =, so both operators always agree.
    ''' </summary>
    Public Shared Operator <>(ByVal a As Input, ByVal b As Input) As Boolean
        Return Not (a = b)
    End Operator
    ''' <summary>
    ''' Pack 1 with Sequential layout places the fields back to back with no padding, in the order
    ''' declared, which is the order of the bytes in the configuration stream. ByValTStr fields are
    ''' ANSI, and each one reserves its last byte for the terminator.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
Public Structure Input_t
        'Input Info
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> _
        Public Name As String
        ''' <summary>
        ''' These addresses are compared with only their low 24 bits in UpdateLiveValues.
        ''' </summary>
        Public SourceAdd As UInt32
        Public OutputAddr As UInt32
        Public UnFiltAddr As UInt32
        Public FiltHelperaddr As UInt32
        'CalTable
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=22)> _
        Public CalTable() As Int32
        'ErrorVal
        Public ErrorMin As Int32
        Public ErrorMax As Int32
        Public ErrorType As UInt16
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=6)> _
        Public Unit As String
        'ErrorMark
        Public Filter As UInt16
        Public UseError As UInt16
        Public MaskHelper As UInt32
        Public ErrorMask As UInt32
        Public AlarmMask As UInt32
        ''' <summary>
        ''' Divides the stored Y points, alarms, default and live readings for display, and scales
        ''' user entries on the way in.
        ''' </summary>
        Public Divider As UInt16
        Public Packing As UInt16
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> _
        Public AliasText As String
        Public AlarmMin As Int32
        Public AlarmMax As Int32
        Public SwitchInput As Byte
        Public SwLatching As Byte
        ''' <summary>
        ''' Limits how long an alias can be before AliasName cuts it to 6 characters.
        ''' </summary>
        Public AliasLen As Byte
        'Additional Master Gain
        Public MasterGain As Byte
        ''' <summary>
        ''' Stored in Divider scale, like AlarmMin and AlarmMax, and rescaled when Divider changes.
        ''' </summary>
        Public DefaultValue As Int32

        Public CANTOPos As UInt16
        Public SpareW As UInt16
    End Structure
End Class
