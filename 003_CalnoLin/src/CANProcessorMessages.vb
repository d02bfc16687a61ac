Imports System.Reflection
Imports ZalviRio

Public Class CANProcessorMessages
    ''' <summary>
    ''' Single shared instance created lazily by Instance. The constructor is Protected, so other
    ''' code reaches the parameter list through Instance.
    ''' </summary>
    Private Shared m_oCANProcessorMessagesInstance As CANProcessorMessages

    ''' <summary>
    ''' One lock guards both the first creation of the instance and every add, edit, replace and
    ''' remove on m_CANParameters.
    ''' </summary>
    Private Shared m_oCANParametersLock As Object = New Object


    ''' <summary>Stores the state of a CAN msg - marked when it was last seen</summary>
    Public Shared CANMsgList As New ArrayList

    ''' <summary>
    ''' Parameter definitions kept in insertion order. EditCANParameter, ReplaceCANParameter and
    ''' GetCANParameterByName look entries up by Name and act on the first match only.
    ''' </summary>
    Public m_CANParameters As List(Of CANParameter)

    ''' <summary>
    ''' Byte-order rule used when a field is cut out of a frame. The readers parse it with
    ''' Enum.Parse from the member name, because WriteCANParameters stores it as ToString text.
    ''' </summary>
    Public Enum EndianType
        BIG_ENDIAN = 0
        LITTLE_ENDIAN = 1
    End Enum

    ''' <summary>
    ''' Older parameter layout, read only by ReadCANParametersV2. Here Position and Len count bytes,
    ''' and an optional bit mask and shift narrow the field inside those bytes. It is converted to
    ''' CANParameter before being stored.
    ''' </summary>
    <Serializable()> Public Class CANParameterV2
        Private m_Name As String
        Private m_MsgID As UInt32
        Private m_Gain As Double
        Private m_Offset As Double
        Private m_Max As Double
        Private m_Min As Double
        Private m_Position As Byte
        Private m_Len As Byte
        Private m_Type As EndianType
        Private m_Unit As String
        Private m_Mask As UInt32
        Private m_Format As String
        Private m_Signed As Boolean
        Private m_HasBitMask As Boolean
        Private m_BitMask As UInt32
        Private m_BitShift As UInt32
        Private m_ExtenedID As Boolean

        Property Name() As String
            Get
                Return (m_Name)
            End Get
            Set(ByVal Value As String)
                m_Name = Value
            End Set
        End Property
        Property MsgID() As UInt32
            Get
                Return (m_MsgID)
            End Get
            Set(ByVal Value As UInt32)
                m_MsgID = Value
            End Set
        End Property
        Property Gain() As Double
            Get
                Return (m_Gain)
            End Get
            Set(ByVal Value As Double)
                m_Gain = Value
            End Set
        End Property
        Property Offset() As Double
            Get
                Return (m_Offset)
            End Get
            Set(ByVal Value As Double)
                m_Offset = Value
            End Set
        End Property
        Property Max() As Double
            Get
                Return (m_Max)
            End Get
            Set(ByVal Value As Double)
                m_Max = Value
            End Set
        End Property
        Property Min() As Double
            Get
                Return (m_Min)
            End Get
            Set(ByVal Value As Double)
                m_Min = Value
            End Set
        End Property
        Property Position() As Byte
            Get
                Return (m_Position)
            End Get
            Set(ByVal Value As Byte)
                m_Position = Value
            End Set
        End Property
        Property Len() As Byte
            Get
                Return (m_Len)
            End Get
            Set(ByVal Value As Byte)
                m_Len = Value
            End Set
        End Property
        Property Type() As EndianType
            Get
                Return (m_Type)
            End Get
            Set(ByVal Value As EndianType)
                m_Type = Value
            End Set
        End Property
        Property Unit() As String
            Get
                Return (m_Unit)
            End Get
            Set(ByVal Value As String)
                m_Unit = Value
            End Set
        End Property
        Property Mask() As UInt32
            Get
                Return (m_Mask)
            End Get
            Set(ByVal Value As UInt32)
                m_Mask = Value
            End Set
        End Property
        Property Format() As String
            Get
                Return (m_Format)
            End Get
            Set(ByVal Value As String)
                m_Format = Value
            End Set
        End Property
        Property Signed() As Boolean
            Get
                Return (m_Signed)
            End Get
            Set(ByVal Value As Boolean)
                m_Signed = Value
            End Set
        End Property
        Property HasBitMask() As Boolean
            Get
                Return (m_HasBitMask)
            End Get
            Set(ByVal Value As Boolean)
                m_HasBitMask = Value
            End Set
        End Property
        Property BitMask() As UInt32
            Get
                Return (m_BitMask)
            End Get
            Set(ByVal Value As UInt32)
                m_BitMask = Value
            End Set
        End Property
        Property BitShift() As UInt32
            Get
                Return (m_BitShift)
            End Get
            Set(ByVal Value As UInt32)
                m_BitShift = Value
            End Set
        End Property
        Property ExtenedID() As Boolean
            Get
                Return (m_ExtenedID)
            End Get
            Set(ByVal Value As Boolean)
                m_ExtenedID = Value
            End Set
        End Property

        ''' <summary>
        ''' Deep copy made by a binary round trip through a memory stream. This works only while the
        ''' class and every field type are serializable, so adding a field of a non-serializable
        ''' type would make Clone throw.
        ''' </summary>
        Function Clone() As CANParameterV2
            Dim stream As New System.IO.MemoryStream
            Using (stream)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                formatter.Serialize(stream, Me)
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                Return (CType(formatter.Deserialize(stream), CANParameterV2))
            End Using
        End Function
    End Class


    ''' <summary>
    ''' Current parameter definition. It covers where a value sits in an 8-byte frame (bit Position,
    ''' bit Len, byte order, sign) and how it is scaled (Gain and Offset, in the order chosen by
    ''' OffsetGain). It also covers smoothing (Filter), display (Format, Unit, Enums) and, when
    ''' multiplexed, which selector value the parameter belongs to.
    ''' </summary>
    <Serializable()> Public Class CANParameter
        Private m_Name As String
        Private m_MsgID As UInt32
        Private m_MsgIDSpecial As UInt32
        Private m_Gain As Double
        Private m_Offset As Double
        Private m_Max As Double
        Private m_Min As Double
        Private m_MaxViewable As Double
        Private m_MinViewable As Double
        Private m_Position As Integer
        Private m_Len As Integer
        Private m_Type As EndianType
        Private m_Unit As String
        Private m_Format As String
        Private m_Signed As Boolean
        Private m_ExtenedID As Boolean
        Private m_ShowEnums As Boolean
        ''' <summary>
        ''' Starts as empty text rather than Nothing, so GetEnumFromVal can split it without a null
        ''' check.
        ''' </summary>
        Private m_Enums As String = ""
        Private m_OffsetGain As Boolean
        Private m_CSVCreation_Selected As Boolean
        Private m_CSVCreation_ExistingParam As Boolean
        Private m_Filter As Double
        'Multiplexing
        Private m_Multiplexed As Boolean
        Private m_MUXParameterRef As String
        Private m_MUXStartBit As Integer
        Private m_MUXLength As Integer
        Private m_MUXIndex As Integer

        Property Name() As String
            Get
                Return (m_Name)
            End Get
            Set(ByVal Value As String)
                m_Name = Value
            End Set
        End Property
        Property MsgID() As UInt32
            Get
                Return (m_MsgID)
            End Get
            Set(ByVal Value As UInt32)
                m_MsgID = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter derives its value from MsgID and ExtenedID. For extended ids it adds bit 31,
        ''' so MsgID &amp;H18FF0001 with ExtenedID True gives &amp;H98FF0001; a standard id is
        ''' returned unchanged.
        ''' </summary>
        Property MsgIDSpecial() As UInt32
            Get
                If m_ExtenedID Then
                    Return (m_MsgID + (1UI << 31))
                Else
                    Return (m_MsgID)
                End If
            End Get
            Set(ByVal Value As UInt32)
                m_MsgIDSpecial = Value
            End Set
        End Property
        Property Gain() As Double
            Get
                Return (m_Gain)
            End Get
            Set(ByVal Value As Double)
                m_Gain = Value
            End Set
        End Property
        Property Offset() As Double
            Get
                Return (m_Offset)
            End Get
            Set(ByVal Value As Double)
                m_Offset = Value
            End Set
        End Property
        Property Max() As Double
            Get
                Return (m_Max)
            End Get
            Set(ByVal Value As Double)
                m_Max = Value
            End Set
        End Property
        Property Min() As Double
            Get
                Return (m_Min)
            End Get
            Set(ByVal Value As Double)
                m_Min = Value
            End Set
        End Property
        Property MaxViewable() As Double
            Get
                Return (m_MaxViewable)
            End Get
            Set(ByVal Value As Double)
                m_MaxViewable = Value
            End Set
        End Property
        Property MinViewable() As Double
            Get
                Return (m_MinViewable)
            End Get
            Set(ByVal Value As Double)
                m_MinViewable = Value
            End Set
        End Property
        Property Position() As Integer
            Get
                Return (m_Position)
            End Get
            Set(ByVal Value As Integer)
                m_Position = Value
            End Set
        End Property
        Property Len() As Integer
            Get
                Return (m_Len)
            End Get
            Set(ByVal Value As Integer)
                m_Len = Value
            End Set
        End Property
        Property Type() As EndianType
            Get
                Return (m_Type)
            End Get
            Set(ByVal Value As EndianType)
                m_Type = Value
            End Set
        End Property
        Property Unit() As String
            Get
                Return (m_Unit)
            End Get
            Set(ByVal Value As String)
                m_Unit = Value
            End Set
        End Property
        Property Format() As String
            Get
                Return (m_Format)
            End Get
            Set(ByVal Value As String)
                m_Format = Value
            End Set
        End Property
        Property Signed() As Boolean
            Get
                Return (m_Signed)
            End Get
            Set(ByVal Value As Boolean)
                m_Signed = Value
            End Set
        End Property
        Property ExtenedID() As Boolean
            Get
                Return (m_ExtenedID)
            End Get
            Set(ByVal Value As Boolean)
                m_ExtenedID = Value
            End Set
        End Property
        Property ShowEnums() As Boolean
            Get
                Return (m_ShowEnums)
            End Get
            Set(ByVal Value As Boolean)
                m_ShowEnums = Value
            End Set
        End Property
        Property Enums() As String
            Get
                Return (m_Enums)
            End Get
            Set(ByVal Value As String)
                m_Enums = Value
            End Set
        End Property
        Property OffsetGain() As Boolean
            Get
                Return (m_OffsetGain)
            End Get
            Set(ByVal Value As Boolean)
                m_OffsetGain = Value
            End Set
        End Property
        Property CSVCreation_Selected() As Boolean
            Get
                Return (m_CSVCreation_Selected)
            End Get
            Set(ByVal Value As Boolean)
                m_CSVCreation_Selected = Value
            End Set
        End Property
        Property CSVCreation_ExistingParam() As Boolean
            Get
                Return (m_CSVCreation_ExistingParam)
            End Get
            Set(ByVal Value As Boolean)
                m_CSVCreation_ExistingParam = Value
            End Set
        End Property
        Property Filter() As Double
            Get
                Return (m_Filter)
            End Get
            Set(ByVal Value As Double)
                m_Filter = Value
            End Set
        End Property

        Property Multiplexed() As Boolean
            Get
                Return (m_Multiplexed)
            End Get
            Set(ByVal Value As Boolean)
                m_Multiplexed = Value
            End Set
        End Property
        Property MUXParameterRef() As String
            Get
                Return (m_MUXParameterRef)
            End Get
            Set(ByVal Value As String)
                m_MUXParameterRef = Value
            End Set
        End Property

        Property MUXStartBit() As Integer
            Get
                Return (m_MUXStartBit)
            End Get
            Set(ByVal Value As Integer)
                m_MUXStartBit = Value
            End Set
        End Property
        Property MUXLength() As Integer
            Get
                Return (m_MUXLength)
            End Get
            Set(ByVal Value As Integer)
                m_MUXLength = Value
            End Set
        End Property
        Property MUXIndex() As Integer
            Get
                Return (m_MUXIndex)
            End Get
            Set(ByVal Value As Integer)
                m_MUXIndex = Value
            End Set
        End Property

        Function Clone() As CANParameter
            Dim stream As New System.IO.MemoryStream
            Using (stream)
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                formatter.Serialize(stream, Me)
                stream.Seek(0, System.IO.SeekOrigin.Begin)
                Return (CType(formatter.Deserialize(stream), CANParameter))
            End Using
        End Function
        'Gets the enum text for a value
        Public Function GetEnumFromVal(ByVal Value As Integer) As String
            Dim sRet As String = ""
            Dim vals() As String

            ' Enums holds pairs separated by Chr(3), each written as number@text. For example
            ' "0@Off" & Chr(3) & "1@On" returns "On" for Value 1. An empty Enums splits into one
            ' empty entry and the method returns "".
            vals = Enums.Split(Chr(3))
            If vals.Length > 0 Then
                If vals(0) <> "" Then
                    For Each val As String In vals
                        Dim Pair() As String = val.Split("@"c)
                        ' Scanning stops at the first entry that is not exactly one number and one
                        ' text, so pairs after it are never reached. A non-numeric left side makes
                        ' CInt throw out of this method.
                        If Pair.Length <> 2 Then
                            Exit For
                        End If
                        If Value = CInt(Pair(0)) Then
                            sRet = Pair(1)
                            Exit For
                        End If
                    Next
                End If
            End If

            Return (sRet)
        End Function

        ''' <summary>
        ''' Reads the first 8 bytes as one UInt64 in host byte order, so Data must hold at least 8
        ''' bytes or BitConverter throws.
        ''' </summary>
        Public Function CalculateOutputValue(ByVal Data() As Byte) As Double
            Return (CalculateOutputValue(BitConverter.ToUInt64(Data, 0)))
        End Function
        Public Function CalculateOutputValue(ByVal Data64 As UInt64) As Double
            Dim dblRetVal As Double = 0
            Select Case m_Type
                Case EndianType.BIG_ENDIAN
                    ' Big-endian: Position counts bits from the top of byte 0. Reversing the bytes
                    ' moves byte 0 into the high byte, then Shift brings the field down to bit 0.
                    ' On a little-endian host, bytes 12 34 with Position 0 and Len 16 give Shift
                    ' 48 and the value &H1234.
                    Dim Shift As Integer = (64 - m_Position) - m_Len
                    Dim Data As Byte() = BitConverter.GetBytes(Data64)
                    Array.Reverse(Data)
                    Data64 = BitConverter.ToUInt64(Data, 0)
                    Data64 >>= Shift
                    ' Mask of the Len lowest bits, e.g. Len 12 gives &HFFF. The power of two goes
                    ' through Int64 before 1 is subtracted.
                    Dim TestMask As UInt64 = CType(CType(Math.Pow(2.0, CType(m_Len, Double)), Int64) - 1, UInt64)
                    Data64 = Data64 And TestMask
                Case EndianType.LITTLE_ENDIAN
                    ' Little-endian: Position is the bit index within the host-order UInt64. For
                    ' example Position 8 and Len 4 give mask &HF00, so a frame holding &HA00 there
                    ' yields 10.
                    Dim TestMask As UInt64 = CType((CType(Math.Pow(2.0, CType(m_Len, Double)), Int64) - 1) << m_Position, UInt64)
                    Data64 = (Data64 And TestMask) >> m_Position
                Case Else
            End Select

            ' Two's complement decode of a Len-bit field. With Len 8 and raw &HFE, SignTest is
            ' &H80 and the Xor leaves &H7E. Not and the mask &H7F then leave 1, and the result is
            ' -1 - 1 = -2.
            If m_Signed Then
                Dim SignTest As UInt64 = CType(Math.Pow(2.0, CType(m_Len - 1, Double)), UInt64)
                If SignTest And Data64 Then
                    Data64 = Data64 Xor SignTest
                    Data64 = Not Data64
                    Dim TestMask As UInt64 = CType(Math.Pow(2.0, CType(m_Len - 1, Double)) - 1, UInt32)
                    Data64 = Data64 And TestMask
                    dblRetVal = -Data64 - 1
                Else
                    dblRetVal = Data64
                End If
            Else
                dblRetVal = Data64
            End If

            ' OffsetGain selects offset-first scaling. With raw 10, Offset 2 and Gain 0.5 it gives
            ' (10 + 2) * 0.5 = 6, while the default order gives 10 * 0.5 + 2 = 7.
            If OffsetGain Then
                dblRetVal = (dblRetVal + m_Offset) * m_Gain
            Else
                dblRetVal = (dblRetVal * m_Gain) + m_Offset
            End If

            Return (dblRetVal)
        End Function

        Public Function CheckMultiplexState(ByVal Data() As Byte) As Boolean
            Return (CheckMultiplexState(BitConverter.ToUInt64(Data, 0)))
        End Function
        ''' <summary>
        ''' Non-multiplexed parameters always pass. Otherwise the selector field at MUXStartBit and
        ''' MUXLength is extracted with the same byte-order rules as CalculateOutputValue, using
        ''' this parameter's Type, and compared with MUXIndex. This tells a caller whether the
        ''' frame's values belong to this parameter's selector.
        ''' </summary>
        Public Function CheckMultiplexState(ByVal Data64 As UInt64) As Boolean
            Dim bRetVal As Boolean = False
            If m_Multiplexed Then
                Dim iRetVal As Integer = 0
                Select Case m_Type
                    Case EndianType.BIG_ENDIAN
                        Dim Shift As Integer = (64 - m_MUXStartBit) - m_MUXLength
                        Dim Data As Byte() = BitConverter.GetBytes(Data64)
                        Array.Reverse(Data)
                        Data64 = BitConverter.ToUInt64(Data, 0)
                        Data64 >>= Shift
                        Dim TestMask As UInt64 = CType(CType(Math.Pow(2.0, CType(m_MUXLength, Double)), Int64) - 1, UInt64)
                        Data64 = Data64 And TestMask
                    Case EndianType.LITTLE_ENDIAN
                        Dim TestMask As UInt64 = CType((CType(Math.Pow(2.0, CType(m_MUXLength, Double)), Int64) - 1) << m_MUXStartBit, UInt64)
                        Data64 = (Data64 And TestMask) >> m_MUXStartBit
                    Case Else
                End Select
                ' A negative MUXIndex switches the selector to signed decoding, so it can match a
                ' field whose top bit is set. For example MUXLength 4 with raw &HF decodes to -1.
                If m_MUXIndex < 0 Then
                    Dim SignTest As UInt64 = CType(Math.Pow(2.0, CType(m_MUXLength - 1, Double)), UInt64)
                    If SignTest And Data64 Then
                        Data64 = Data64 Xor SignTest
                        Data64 = Not Data64
                        Dim TestMask As UInt64 = CType(Math.Pow(2.0, CType(m_MUXLength - 1, Double)) - 1, UInt32)
                        Data64 = Data64 And TestMask
                        iRetVal = -Data64 - 1
                    Else
                        iRetVal = Data64
                    End If
                Else
                    iRetVal = Data64
                End If

                If m_MUXIndex = iRetVal Then
                    bRetVal = True
                Else
                    bRetVal = False
                End If
            Else
                bRetVal = True
            End If

            Return (bRetVal)
        End Function

        ''' <summary>
        ''' Formats containing x or d in any case are treated as integer formats, so the value is
        ''' first converted to Int32 with Visual Basic rounding. For example "X4" with 26.6 gives
        ''' "001B" and "F2" with 3.14159 gives "3.14". A space and the unit always follow, so
        ''' m_Format and m_Unit must be set before calling.
        ''' </summary>
        Public Function FormatOutputValue(ByVal dblOutputValue As Double) As String
            Dim strRetVal As String = ""

            If m_Format.ToLower.Contains("x") Or m_Format.ToLower.Contains("d") Then
                'If the format involves 'x' or 'd' then we must round to a whole number
                strRetVal = CType(dblOutputValue, Int32).ToString(m_Format) & " " & m_Unit
            Else
                strRetVal = dblOutputValue.ToString(m_Format) & " " & m_Unit
            End If

            Return (strRetVal)
        End Function

        ''' <summary>
        ''' Exponential smoothing where Filter is the weight of the new sample. With Filter 0.25,
        ''' current 100 and new 200 the result is 75 + 50 = 125. A Filter of 0, or of 1 or more,
        ''' passes the new value straight through.
        ''' </summary>
        Public Function GetFiltertedValue(ByVal dblCurrentValue As Double, ByVal dblNewValue As Double) As Double
            Dim dblRetVal As Double = 0

            If (m_Filter = 0) OrElse (m_Filter >= 1) Then
                dblRetVal = dblNewValue
            Else
                dblRetVal = (dblCurrentValue * (1 - m_Filter)) + (dblNewValue * (m_Filter))
            End If

            Return (dblRetVal)
        End Function

        ''' <summary>
        ''' The readers use this to create an empty instance and then fill its properties one at a
        ''' time.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Appends without checking names, so duplicates can coexist and the name lookups then find
    ''' only the first. Returns False only when an exception was caught and logged.
    ''' </summary>
    Public Function AddNewCANParameter(ByVal nCANt As CANParameter) As Boolean
        Try
            SyncLock m_oCANParametersLock
                m_CANParameters.Add(nCANt)
            End SyncLock
            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try 'Try
    End Function

    ''' <summary>
    ''' Replaces the first entry whose Name equals nCANt.Name. When no name matches, nothing changes
    ''' and the result is still True, so True does not mean an entry was found.
    ''' </summary>
    Public Function EditCANParameter(ByVal nCANt As CANParameter) As Boolean
        Try
            SyncLock m_oCANParametersLock
                For CANcnt = 0 To m_CANParameters.Count - 1 Step 1
                    If m_CANParameters(CANcnt).Name = nCANt.Name Then
                        m_CANParameters(CANcnt) = nCANt
                        Exit For
                    End If
                Next
            End SyncLock
            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try 'Try
    End Function

    ''' <summary>
    ''' Works like EditCANParameter but matches on OldName. A renamed object can therefore take the
    ''' old entry's place at the same list position.
    ''' </summary>
    Public Function ReplaceCANParameter(ByVal nCANt As CANParameter, ByVal OldName As String) As Boolean
        Try
            SyncLock m_oCANParametersLock
                For CANcnt = 0 To m_CANParameters.Count - 1 Step 1
                    If m_CANParameters(CANcnt).Name = OldName Then
                        m_CANParameters(CANcnt) = nCANt
                        Exit For
                    End If
                Next
            End SyncLock
            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try 'Try
    End Function

    ''' <summary>
    ''' List.Remove matches by Equals, which CANParameter does not override, so only the very object
    ''' held in the list is removed. A Clone of it is not found, and the call still returns True.
    ''' </summary>
    Public Function RemoveCANParameter(ByVal nCANt As CANParameter) As Boolean
        Try
            SyncLock m_oCANParametersLock
                m_CANParameters.Remove(nCANt)
            End SyncLock
            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try 'Try
    End Function

    ''' <summary>
    ''' Linear search that returns the stored object itself, so changing its properties changes the
    ''' live definition. Returns Nothing when no name matches.
    ''' </summary>
    Public Function GetCANParameterByName(ByVal CPName As String) As CANParameter
        Try
            For Each CANt As CANParameter In m_CANParameters
                If CANt.Name = CPName Then
                    Return (CANt)
                End If
            Next
            Return Nothing
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return Nothing
        End Try 'Try
    End Function

    ''' <summary>
    ''' Protected, so instances come only through Instance or a derived class.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

        m_CANParameters = New List(Of CANParameter)
    End Sub

    ''' <summary>
    ''' Double-checked creation: the outer test skips locking once the instance exists. The inner
    ''' test stops two threads that both saw Nothing from each building an instance.
    ''' </summary>
    Public Shared Function Instance() As CANProcessorMessages
        If m_oCANProcessorMessagesInstance Is Nothing Then
            SyncLock (m_oCANParametersLock)
                If m_oCANProcessorMessagesInstance Is Nothing Then
                    m_oCANProcessorMessagesInstance = New CANProcessorMessages()
                End If
            End SyncLock
        End If
        Return m_oCANProcessorMessagesInstance
    End Function

    ''' <summary>
    ''' Writes one CANParam element per parameter, with one child element per public property named
    ''' after it and holding its ToString text; a Nothing value becomes empty text.
    ''' ReadCANParametersV3 reads this shape back by matching element names to property names.
    ''' </summary>
    Public Function WriteCANParameters(ByVal XmlDoc As System.Xml.XmlDocument, ByVal parentElement As System.Xml.XmlElement) As Boolean
        Try
            For Each CANt As CANProcessorMessages.CANParameter In m_CANParameters
                Dim CANtElement As System.Xml.XmlElement = XmlDoc.CreateElement("CANParam")
                ' GetProperties includes computed properties such as MsgIDSpecial, so their
                ' derived values are written too.
                Dim PInfos() As System.Reflection.PropertyInfo = CANt.GetType().GetProperties()
                For Each pi As System.Reflection.PropertyInfo In PInfos
                    Dim CANPElement As System.Xml.XmlElement = XmlDoc.CreateElement(pi.Name)
                    If (pi.GetValue(CANt, Nothing) IsNot Nothing) Then
                        CANPElement.InnerText = pi.GetValue(CANt, Nothing).ToString
                    Else
                        CANPElement.InnerText = ""
                    End If
                    CANtElement.AppendChild(CANPElement)
                Next
                parentElement.AppendChild(CANtElement)
            Next

            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Only a CANParameter and its EndianType may appear in a stored parameter. Any other type
    ''' name throws and ends the read.
    ''' </summary>
    Private Class CANParameterBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            For Each t As Type In {GetType(CANParameter), GetType(EndianType)}
                If typeName = t.FullName Then Return t
            Next
            Throw New System.Runtime.Serialization.SerializationException("Type not allowed: " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' Reads the binary form: each child node's first child holds base-64 text of one serialized
    ''' CANParameter. That object is deserialized through CANParameterBinder and added to the shared
    ''' instance. The first failure logs, returns False and leaves the parameters already added in
    ''' place.
    ''' </summary>
    Public Function ReadCANParameters(ByVal XMLNode As System.Xml.XmlNode) As Boolean
        Try
            If XMLNode.HasChildNodes Then
                For Each CMNode As System.Xml.XmlNode In XMLNode.ChildNodes
                    Dim Formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                    Formatter.Binder = New CANParameterBinder()
                    Dim CMStream As System.IO.MemoryStream
                    Dim eCMStream As Byte()
                    ' Parameters are added to the shared instance's list, not necessarily to Me.
                    Dim m As CANProcessorMessages = CANProcessorMessages.Instance

                    ' Each node must have a first child; a node without one throws here and ends
                    ' the read. Empty text decodes to zero bytes and is skipped by the length
                    ' test.
                    eCMStream = System.Convert.FromBase64String(CMNode.ChildNodes(0).InnerText)
                    If eCMStream.Length Then
                        CMStream = New System.IO.MemoryStream(eCMStream)
                        m.AddNewCANParameter(CType(Formatter.Deserialize(CMStream), CANProcessorMessages.CANParameter))
                        Formatter = Nothing
                        CMStream.Close()
                    End If
                Next
            End If

            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Reads the older element format. Each element of a child node is matched by name to a
    ''' CANParameterV2 property and its text is parsed according to that property's type; element
    ''' names with no matching property are ignored. The filled V2 object is then converted into a
    ''' CANParameter and added.
    ''' </summary>
    Public Function ReadCANParametersV2(ByVal XMLNode As System.Xml.XmlNode) As Boolean
        Dim m As CANProcessorMessages = CANProcessorMessages.Instance
        Dim CANParameterV2 As New CANParameterV2
        Dim CANParameter As New CANParameter
        Try
            If XMLNode.HasChildNodes Then
                For Each CMNode As System.Xml.XmlNode In XMLNode.ChildNodes
                    For Each CMElement As System.Xml.XmlNode In CMNode.ChildNodes
                        Dim PInfos() As System.Reflection.PropertyInfo = CANParameterV2.GetType().GetProperties()
                        For Each pi As System.Reflection.PropertyInfo In PInfos
                            ' Stops at the first property whose name equals the element name.
                            If pi.Name = CMElement.Name Then
                                If pi.PropertyType Is GetType(String) Then
                                    pi.SetValue(CANParameterV2, CMElement.InnerText, Nothing)
                                ElseIf pi.PropertyType Is GetType(UInt32) Then
                                    pi.SetValue(CANParameterV2, UInt32.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(Byte) Then
                                    pi.SetValue(CANParameterV2, Byte.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(Boolean) Then
                                    pi.SetValue(CANParameterV2, Boolean.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(Double) Then
                                    pi.SetValue(CANParameterV2, Double.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(CANProcessorMessages.EndianType) Then
                                    pi.SetValue(CANParameterV2, [System].Enum.Parse(GetType(CANProcessorMessages.EndianType), CMElement.InnerText), Nothing)
                                End If
                                Exit For
                            End If
                        Next
                    Next
                    ' Only these settings carry over. The settings that exist only in CANParameter
                    ' (viewable range, filter, enums, multiplexing) keep their defaults, so Filter
                    ' stays 0 and means pass-through.
                    CANParameter.Name = CANParameterV2.Name
                    CANParameter.MsgID = CANParameterV2.MsgID
                    CANParameter.Min = CANParameterV2.Min
                    CANParameter.Max = CANParameterV2.Max
                    CANParameter.Signed = CANParameterV2.Signed
                    CANParameter.Format = CANParameterV2.Format
                    CANParameter.Gain = CANParameterV2.Gain
                    CANParameter.Offset = CANParameterV2.Offset
                    CANParameter.Type = CANParameterV2.Type
                    CANParameter.Unit = CANParameterV2.Unit
                    CANParameter.ExtenedID = CANParameterV2.ExtenedID

                    ' V2 counts bytes while CANParameter counts bits, so byte Position 2 with Len
                    ' 1 becomes bit Position 16 with Len 8.
                    CANParameter.Position = CANParameterV2.Position * 8
                    CANParameter.Len = CANParameterV2.Len * 8

                    'Upconvert bit masks.
                    If CANParameterV2.HasBitMask Then
                        ' The shift moves the start inside the byte, and the number of set mask
                        ' bits becomes the length. For example Position 2, BitShift 3 and BitMask
                        ' &H38 give bit Position 19 and Len 3.
                        CANParameter.Position += CType(CANParameterV2.BitShift, Integer)
                        'The below function works when there is only one non-contiguous bit group.
                        CANParameter.Len = CountBits(CType(CANParameterV2.BitMask, Integer))
                    End If
                    m.AddNewCANParameter(CANParameter)

                    ' Fresh objects for the next node, so the parameter just added is not
                    ' overwritten by the next node's values.
                    CANParameterV2 = New CANParameterV2
                    CANParameter = New CANParameter
                Next
            End If

            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Reads the element format written by WriteCANParameters, matching element names to
    ''' CANParameter properties and parsing the text by property type. Integer is handled here
    ''' because positions and lengths are Integer in CANParameter. A parse failure logs, returns
    ''' False and keeps the parameters added so far.
    ''' </summary>
    Public Function ReadCANParametersV3(ByVal XMLNode As System.Xml.XmlNode) As Boolean
        Dim m As CANProcessorMessages = CANProcessorMessages.Instance
        Dim CANParameter As New CANParameter
        Try
            If XMLNode.HasChildNodes Then
                For Each CMNode As System.Xml.XmlNode In XMLNode.ChildNodes
                    For Each CMElement As System.Xml.XmlNode In CMNode.ChildNodes
                        Dim PInfos() As System.Reflection.PropertyInfo = CANParameter.GetType().GetProperties()
                        For Each pi As System.Reflection.PropertyInfo In PInfos
                            If pi.Name = CMElement.Name Then
                                If pi.PropertyType Is GetType(String) Then
                                    pi.SetValue(CANParameter, CMElement.InnerText, Nothing)
                                ElseIf pi.PropertyType Is GetType(Integer) Then
                                    pi.SetValue(CANParameter, Integer.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(UInt32) Then
                                    pi.SetValue(CANParameter, UInt32.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(Byte) Then
                                    pi.SetValue(CANParameter, Byte.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(Boolean) Then
                                    pi.SetValue(CANParameter, Boolean.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(Double) Then
                                    pi.SetValue(CANParameter, Double.Parse(CMElement.InnerText), Nothing)
                                ElseIf pi.PropertyType Is GetType(CANProcessorMessages.EndianType) Then
                                    pi.SetValue(CANParameter, [System].Enum.Parse(GetType(CANProcessorMessages.EndianType), CMElement.InnerText), Nothing)
                                End If
                                Exit For
                            End If
                        Next
                    Next

                    ' A parameter whose viewable range is 0 to 0, whether missing or saved that
                    ' way, gets Min and Max as its viewable range.
                    If (CANParameter.MinViewable = 0 AndAlso CANParameter.MaxViewable = 0) Then
                        CANParameter.MinViewable = CANParameter.Min
                        CANParameter.MaxViewable = CANParameter.Max
                    End If
                    ' Filter 0 becomes 1. Both mean pass-through in GetFiltertedValue, so this
                    ' only makes the setting explicit.
                    If (CANParameter.Filter = 0) Then
                        CANParameter.Filter = 1
                    End If

                    m.AddNewCANParameter(CANParameter)

                    ' A new object per node, so the one just added stays unchanged.
                    CANParameter = New CANParameter
                Next
            End If

            Return (True)
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Counts set bits among the lowest 8 only (testers 1 through 128), so &amp;H38 gives 3 and any
    ''' higher bits are ignored.
    ''' </summary>
    Public Function CountBits(ByVal BitMask As Integer) As Integer
        Dim nCount As Integer = 0
        Try
            Dim Tester As Integer = 1
            Do
                If (BitMask And Tester) <> 0 Then
                    nCount += 1
                End If
                Tester = Tester * 2
            Loop While Tester <= 128
            Return nCount
        Catch ex As Exception
            DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Live statistics for one CAN id seen on the bus: the latest message, how often it arrived,
    ''' the largest gap between timestamps and when it was last seen, plus display strings.
    ''' MarkedAsUpdated flags that something shown has changed.
    ''' </summary>
    Public Class CANMessageStatus
        Implements IComparable
        Private m_Msg As iFaceCANMsg
        Private m_TimeStamp As UInt32
        Private m_oldTimeStamp As UInt32
        Private m_Count As Integer
        Private m_bShowPeriod As Boolean
        Private m_bWasChanged As Boolean
        ''' <summary>
        ''' The last value computed by GetTimeString; IsActive reads it.
        ''' </summary>
        Private m_Period As UInt32
        Private m_MaxPeriod As UInt32
        Private m_LastSeen As Integer

        ''' <summary>
        ''' A new entry starts with count 1, period display on and marked as updated. m_LastSeen and
        ''' m_MaxPeriod start at 0.
        ''' </summary>
        Public Sub New(ByVal canMsg As iFaceCANMsg, ByVal canTimestamp As UInt32)
            m_Msg = canMsg
            m_TimeStamp = canTimestamp
            m_Count = 1
            m_bShowPeriod = True
            m_bWasChanged = True
        End Sub

        ''' <summary>
        ''' Tracks the largest gap between consecutive timestamps, in canTimestamp units; for
        ''' example timestamps 1000 then 1250 raise the maximum to 250 if it was lower. m_LastSeen
        ''' instead takes the local TickCount in milliseconds.
        ''' </summary>
        Public Sub Update(ByVal canMsg As iFaceCANMsg, ByVal canTimestamp As UInt32)
            m_Msg = canMsg
            m_oldTimeStamp = m_TimeStamp
            m_TimeStamp = canTimestamp
            If (m_TimeStamp - m_oldTimeStamp) > m_MaxPeriod Then
                m_MaxPeriod = (m_TimeStamp - m_oldTimeStamp)
            End If
            m_bWasChanged = True
            m_Count += 1
            m_LastSeen = [System].Environment.TickCount
        End Sub

        ''' <summary>
        ''' Orders entries by message id, so CANMsgList.Sort in RecvMsg keeps the list ascending by
        ''' id. obj must be a CANMessageStatus or the cast throws.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim Other As CANMessageStatus = CType(obj, CANMessageStatus)
            Return (Me.CANMsg.ID.CompareTo(Other.CANMsg.ID))
        End Function

        ''' <summary>
        ''' Reports EXTENDED only when every bit of IFACE_CAN_MSG_EXT_RTR is set in MsgType.
        ''' </summary>
        Private Function GetMsgTypeString() As String
            If ((m_Msg.MsgType And iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) = iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) Then
                Return ("EXTENDED")
            Else
                Return ("STANDARD")
            End If
        End Function

        ''' <summary>
        ''' Pads to 8 hex digits when that flag test holds and to 3 otherwise, so id 291 shows as
        ''' 123.
        ''' </summary>
        Private Function GetIdString() As String
            If ((m_Msg.MsgType And iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) = iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) Then
                Return String.Format("{0:X8}", m_Msg.ID)
            Else
                Return String.Format("{0:X3}", m_Msg.ID)
            End If
        End Function

        ''' <summary>
        ''' The same flag test as GetMsgTypeString chooses between the fixed text and the payload.
        ''' The payload shows at most 8 bytes as dash-separated hex, e.g. 12-34-AB.
        ''' </summary>
        Private Function GetDataString() As String
            Dim retStr As String = ""
            If ((m_Msg.MsgType And iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) = iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) Then
                retStr = "Remote Request"
            Else
                Return ([System].BitConverter.ToString(CANMsg.Data, 0, CInt(IIf(CANMsg.DataLength > 8, 8, CANMsg.DataLength))))
            End If
            Return retStr
        End Function

        ''' <summary>
        ''' With period display on, returns the gap between the last two timestamps instead of the
        ''' raw timestamp. A previous timestamp of 0 is first set to the current one, so that gap
        ''' reads 0. The shown value is stored in m_Period, so IsActive sees a period only after
        ''' TimeString has been read.
        ''' </summary>
        Private Function GetTimeString() As String
            Dim dblTimestamp As Double
            dblTimestamp = m_TimeStamp
            If m_bShowPeriod Then
                If m_oldTimeStamp = 0 Then
                    m_oldTimeStamp = m_TimeStamp
                End If
                dblTimestamp = dblTimestamp - m_oldTimeStamp
            End If
            m_Period = CUInt(dblTimestamp)
            Return (dblTimestamp.ToString("F0"))
        End Function

        Private Function GetMaxTimeString() As String
            Return (m_MaxPeriod.ToString("F0"))
        End Function

        ReadOnly Property CANMsg() As iFaceCANMsg
            Get
                Return (m_Msg)
            End Get
        End Property

        ReadOnly Property Timestamp() As UInt32
            Get
                Return (m_TimeStamp)
            End Get
        End Property

        ReadOnly Property TypeString() As String
            Get
                Return (GetMsgTypeString())
            End Get
        End Property

        ReadOnly Property IdString() As String
            Get
                Return (GetIdString())
            End Get
        End Property

        ReadOnly Property DataString() As String
            Get
                Return (GetDataString())
            End Get
        End Property

        ReadOnly Property Count() As Integer
            Get
                Return (m_Count)
            End Get
        End Property

        Property ShowingPeriod() As Boolean
            Get
                Return (m_bShowPeriod)
            End Get
            Set(ByVal value As Boolean)
                ' Xor of the old and new values: the entry is marked updated only when the setting
                ' actually changes.
                If (m_bShowPeriod Xor value) Then
                    m_bShowPeriod = value
                    m_bWasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set True by the constructor, by Update and by a real ShowingPeriod change; callers clear
        ''' it through this setter.
        ''' </summary>
        Property MarkedAsUpdated() As Boolean
            Get
                Return (m_bWasChanged)
            End Get
            Set(ByVal value As Boolean)
                m_bWasChanged = value
            End Set
        End Property

        ReadOnly Property TimeString() As String
            Get
                Return (GetTimeString())
            End Get
        End Property

        ReadOnly Property MaxTimeString() As String
            Get
                Return (GetMaxTimeString())
            End Get
        End Property

        ''' <summary>
        ''' Rx when the message was received, Tx otherwise.
        ''' </summary>
        ReadOnly Property Direction() As String
            Get
                Return (IIf(m_Msg.Recieve, "Rx", "Tx"))
            End Get
        End Property

        ''' <summary>
        ''' An entry with a nonzero period becomes inactive once TickCount passes m_LastSeen +
        ''' period + 1000. With period 100 and last seen at tick 5000, it turns inactive after tick
        ''' 6100. An entry with no period recorded stays active.
        ''' </summary>
        ReadOnly Property IsActive() As Boolean
            Get
                If m_Period Then
                    If [System].Environment.TickCount > (m_Period + m_LastSeen + 1000) Then
                        Return (False)
                    End If
                End If
                Return (True)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Records one frame. An existing entry is updated when the id matches and the types are equal
    ''' or fall in the same family: standard with standard remote request, or extended with extended
    ''' remote request. Otherwise a new entry is added and the list is re-sorted by id. The whole
    ''' search runs under CANMsgList.SyncRoot, the same lock ClearCANMsgs takes.
    ''' </summary>
    Public Shared Sub RecvMsg(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)

        SyncLock (CANMsgList.SyncRoot)

            For Each CANMst As CANMessageStatus In CANMsgList
                If CANMst.CANMsg.ID = CANMsg.ID AndAlso CANMst.CANMsg.MsgType = CANMsg.MsgType Then
                    CANMst.Update(CANMsg, CANTime)
                    Return
                ElseIf CANMst.CANMsg.ID = CANMsg.ID Then
                    ' Same id but a different type: a standard data frame and a standard remote
                    ' request share one entry.
                    If (CANMst.CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_STD) Or (CANMst.CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_RTR) Then
                        If (CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_RTR) Or (CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_STD) Then
                            CANMst.Update(CANMsg, CANTime)
                            Return
                        End If
                    Else
                        ' Extended data and extended remote request share one entry too. The same
                        ' id seen in both the standard and extended families falls through and
                        ' gets its own entry.
                        If (CANMst.CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT) Or (CANMst.CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) Then
                            If (CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR) Or (CANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT) Then
                                CANMst.Update(CANMsg, CANTime)
                                Return
                            End If
                        End If
                    End If
                End If
            Next

            CANMsgList.Add(New CANMessageStatus(CANMsg, CANTime))
            ' Re-sorting after each insert keeps the list ordered by id through CompareTo. Updates
            ' never change an entry's id, so they need no re-sort.
            CANMsgList.Sort()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Empties the message statistics under the same lock as RecvMsg, so no frame is added partway
    ''' through the clear.
    ''' </summary>
    Public Sub ClearCANMsgs()
        SyncLock (CANMsgList.SyncRoot)
            CANMsgList.Clear()
        End SyncLock
    End Sub
End Class
