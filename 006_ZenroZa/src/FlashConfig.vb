' Parses a flat configuration image into a header and typed element lists, and exposes header
' fields, load-state flags and helpers over them. LoadFromBytes marshals a Header_t from the start
' of the byte array and checks its company name and header version. It then builds each element
' list in a fixed order, handing every constructor the same buffer, the running offset StructLen
' and the header version. Later sections resolve one-based input-link numbers into m_Inputs for
' divider and units, so inputs must be loaded before variables, configurables, tables and maps.
' CheckUpdate compares new bytes with the held image and, on any difference, builds a temporary
' FlashConfig from them and passes it to UpdateFromCfg.
Imports ZalviRio

Partial Public Class FlashConfig

#Region " Constants "

    ''' <summary>
    ''' Single-bit flag values, 1 and 2, so they can be combined with Or and tested apart with And.
    ''' </summary>
    Private Const NO_UPDATE As Integer = 1 << 0
    Private Const DEFAULT_ZERO As Integer = 1 << 1
    ''' <summary>
    ''' An image whose stored checksum is the setup tool's placeholder &amp;HDEFD was compiled by that
    ''' tool without a checksum, and loads as it is.
    ''' </summary>
    Private Const CompileTime As Boolean = True
    ''' <summary>
    ''' The header version of the current layout, the newest the version checks here know.
    ''' </summary>
    Public Const CFG_NONCOMP_FILE_HEADER_VER As UShort = 14

#End Region

#Region " Private Data "

    ''' <summary>
    ''' Starts empty and is only read back through DuplicateInfo.
    ''' </summary>
    Private m_DuplicateInfoStr As String = ""
    ''' <summary>
    ''' Starts at 0 and is set and read only through the MaxWriteSize property.
    ''' </summary>
    Private m_MaxWriteSize As UInteger = 0

#End Region

#Region " Structures "

#End Region

#Region " VARIABLES "


#End Region

#Region " Public Data "

    ''' <summary>
    ''' Filled by marshalling in LoadFromBytes; its count fields set how many times each section
    ''' loop runs, and its version decides which sections are read.
    ''' </summary>
    Public m_Hdr As Header_t
    Public CalibrationNotes As CalNotes
    ''' <summary>
    ''' Each list is appended to in the order the elements appear in the image, so positions matter:
    ''' a link value n in a later section refers to m_Inputs(n - 1).
    ''' </summary>
    Public m_TabsCol As New List(Of Tab)
    Public m_Groups As New List(Of Group)
    Public m_Sources As New List(Of Source)
    Public m_Inputs As New List(Of Input)
    Public m_Vars As New List(Of Variable)
    Public m_Confs8bit As New List(Of Configureable8Bit)
    Public m_Confs16bit As New List(Of Configureable16Bit)
    Public m_Confs32bit As New List(Of Configureable32Bit)
    Public m_ConfsFloat As New List(Of ConfigureableFloat)
    Public m_GearTables As New List(Of GearTable)
    Public m_InterpTables As New List(Of InterpolationTable)
    Public m_CANInputs As New List(Of CANInput)
    Public m_CANOutputs As New List(Of CANOutput)
    Public m_StrTables As New List(Of StringTable)
    Public m_BitFields As New List(Of BitMasks)
    Public m_LoggerChans As New List(Of LoggerChannels)
    Public m_FunctionTest As New List(Of FunctionTest)
    Public m_GearMaps As New List(Of GearMap)
    Public m_3DMaps As New List(Of _3DMap)

#End Region

#Region " Private Data "

    ''' <summary>
    ''' The image currently held. CheckUpdate compares incoming bytes against it position by
    ''' position.
    ''' </summary>
    Private m_CfgBytes As Byte()
    ''' <summary>
    ''' These three flags are only stored and returned here; no routine in this class sets them.
    ''' </summary>
    Private m_Updating As Boolean
    Private m_Offline As Boolean
    Private m_Live As Boolean
    Private m_oXMLAccess As XMLAccess
    Private m_OrphanMatchesCol As New Collection
    Private m_LostChanges As New List(Of String)

#End Region

#Region " Public Properties "

    ' Value access properties
    Public Property CompanyName() As String
        Get
            Return (m_Hdr.CompanyName)
        End Get
        Set(ByVal Value As String)
            m_Hdr.CompanyName = Value
        End Set
    End Property
    Public ReadOnly Property ProductName() As String
        Get
            Return (m_Hdr.ProductName)
        End Get
    End Property
    Public Property SerialNumber() As String
        Get
            Return (m_Hdr.SerialNum)
        End Get
        Set(ByVal Value As String)
            ' There is a defect where garbage gets left at the end of the serial #(i didn't wanna add a reset to the code at
            ' last minute) so we'll fake it here, if the string is too long then truncate
            If Value.Length > 11 Then
                ' Keeps at most 11 characters, so a 14-character value keeps its first 11 and
                ' anything 11 or shorter is stored unchanged.
                Value = Value.Substring(0, 11)
            End If
            m_Hdr.SerialNum = Value
            ' Unlike the other setters, this one calls UpdateConfig(True) after storing the new
            ' value.
            UpdateConfig(True)
        End Set
    End Property
    Public Property ConfigName() As String
        Get
            Return (m_Hdr.ConfigName)
        End Get
        Set(ByVal value As String)
            m_Hdr.ConfigName = value
        End Set
    End Property
    Public ReadOnly Property BuildDate() As String
        Get
            Return (m_Hdr.BuildDate)
        End Get
    End Property
    Public ReadOnly Property BuildTime() As String
        Get
            Return (m_Hdr.BuildTime)
        End Get
    End Property
    Public ReadOnly Property HeaderVersion() As UShort
        Get
            Return (m_Hdr.HeaderVersion)
        End Get
    End Property
    Public ReadOnly Property CodeLevel() As String
        Get
            ' Each part is printed in hexadecimal, so major 1 and minor 10 give "1.A".
            Return (m_Hdr.VersionMajor.ToString("X") & "." & m_Hdr.VersionMinor.ToString("X"))
        End Get
    End Property
    Public ReadOnly Property CodeLevelByte() As Byte
        Get
            ' Packs major into the high nibble and minor into the low one, so major 1 and minor 10
            ' give &H1A (26). One byte holds both only while each part is below 16.
            Return (m_Hdr.VersionMajor << 4) Or m_Hdr.VersionMinor
        End Get
    End Property
    Public ReadOnly Property MaxOutputs() As Integer
        Get
            Return (m_Hdr.MaxOutputs)
        End Get
    End Property
    Public Property Updating() As Boolean
        Get
            Return (m_Updating)
        End Get
        Set(ByVal Value As Boolean)
            m_Updating = Value
        End Set
    End Property
    Public Property Live() As Boolean
        Get
            Return (m_Live)
        End Get
        Set(ByVal value As Boolean)
            m_Live = value
        End Set
    End Property
    Public Property Offline() As Boolean
        Get
            Return (m_Offline)
        End Get
        Set(ByVal value As Boolean)
            m_Offline = value
        End Set
    End Property
    Public ReadOnly Property CANTxAdv() As Boolean
        Get
            ' True when bit 0 of the header flags is set, so Flags 3 gives True and Flags 2 gives
            ' False.
            Return (CBool(m_Hdr.Flags And 1))
        End Get
    End Property
    Public ReadOnly Property DuplicateInfo() As String
        Get
            Return (m_DuplicateInfoStr)
        End Get
    End Property
    Public Property MaxWriteSize() As UInteger
        Get
            Return (m_MaxWriteSize)
        End Get
        Set(ByVal value As UInteger)
            m_MaxWriteSize = value
        End Set
    End Property
    Public ReadOnly Property FlashCfgBytes() As Byte()
        Get
            ' Returns the held array itself, so a caller writing into it also changes what
            ' CheckUpdate compares against.
            Return (m_CfgBytes)
        End Get
    End Property

#End Region

#Region " Events/Delegates "

    Public Event ConfigChanged As ConfigChangedEventHandler
    Public Event ConfigUpdate As ConfigUpdateEventHandler

#End Region

#Region " Properties "

    Private m_Parent As Form
    Public Property Parent() As Form
        Get
            Return m_Parent
        End Get
        Set(ByVal value As Form)
            m_Parent = value
        End Set
    End Property

    ''' <summary>
    ''' Its ProductName is set by the loading constructors, and LoadFromBytes loads its help text
    ''' from the header's product name.
    ''' </summary>
    Public HelpContext As XmlHelpTxt = New XmlHelpTxt

#End Region

#Region " Constructors "

    Public Sub New()
        ' Leaves the header at its default and every list empty until LoadFromBytes is called.
        CalibrationNotes = New CalNotes()
    End Sub
    Public Sub New(ByVal FlashConfigFile As String, ByVal Parent As Form)
        ' Exceptions are logged and not rethrown, so the caller can get an object whose lists are
        ' only partly filled.
        Try
            m_Parent = Parent
            Dim FlashCfg() As Byte = Nothing
            ' The bytes are kept and parsed only when LoadConfigFromFile returns True; otherwise
            ' the header stays at its default.
            If (LoadConfigFromFile(FlashConfigFile, FlashCfg) = True) Then
                m_CfgBytes = FlashCfg
                LoadFromBytes(m_CfgBytes)
            End If
            ' Runs whether or not the file loaded, taking whatever product name the header holds.
            HelpContext.ProductName = m_Hdr.ProductName
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Public Sub New(ByVal FlashConfig As Byte(), ByRef Result As Boolean, ByVal Parent As Form)
        ' Result is written only once LoadFromBytes has run; if the clone is Nothing or an
        ' exception is caught, the caller's value stays as it was.
        Try
            m_Parent = Parent
            ' Copy brand new flash to conf
            m_CfgBytes = Cloning.DeepClone(FlashConfig)
            ' Leaving here also skips setting HelpContext.ProductName.
            If m_CfgBytes Is Nothing Then Exit Sub
            If LoadFromBytes(m_CfgBytes) = True Then
                Result = True
            Else
                Result = False
            End If
            HelpContext.ProductName = m_Hdr.ProductName
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for an unknown company name, a header version below 7 or any caught exception.
    ''' On a checksum mismatch it returns early with CompileTime for the &amp;HDEFD placeholder or
    ''' with the user's Yes/No answer, skipping CheckMagicGain and the help text. Otherwise it
    ''' returns True once every section is read.
    ''' </summary>
    Public Function LoadFromBytes(ByVal FlashConfig As Byte()) As Boolean
        Try
            ' Running byte offset into the image. The header is read by pinning the array and
            ' marshalling a Header_t from its first byte, so the array must be at least
            ' Marshal.SizeOf(Header_t) long; the offset then starts just past the header.
            Dim StructLen As Integer = 0

            ' Create a handle on the memory
            Dim handle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(FlashConfig, Runtime.InteropServices.GCHandleType.Pinned)
            ' Fill the declared structure with the values stored in the pointer, >> MAKE SURE STRUCT IS DEFINED PUBLICALY and HAS [Serializable] above it << if you don't it'll not work!
            m_Hdr = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(handle.AddrOfPinnedObject, Me.m_Hdr.GetType), Header_t)
            'Get the size of this part of the struct
            StructLen += Runtime.InteropServices.Marshal.SizeOf(Me.m_Hdr)
            ' Free the handle on the unmanaged memory so it can be collected if it needs to be
            handle.Free()

            ' Check that the file contains our cofig 
            If Not m_Hdr.CompanyName = "Ixbedor Ltd" Then
                ' Thrown on purpose so the Catch below logs it and the method returns False.
                Throw New Exception("Invalid Config")
            End If
            If m_Hdr.HeaderVersion < 7 Then
                ' Layouts older than header version 7 are refused before any section is read, so
                ' the lists stay empty.
                MessageBox.Show("Unable to load configuration as it is an older layout, please use an older version of the iFace", "Loading Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            If m_Hdr.HeaderVersion < 5 Then
                StructLen -= 16
            End If


            'Calibration notes
            CalibrationNotes = New CalNotes(FlashConfig, StructLen, m_Hdr.HeaderVersion)
            'Tabs TabsSize
            Dim i As Integer
            Dim TB As Tab
            ' A count of zero skips the section entirely; the loop bound is the header count minus
            ' one.
            For i = 0 To m_Hdr.TabsSize - 1
                TB = New Tab(FlashConfig, StructLen)
                m_TabsCol.Add(TB)
            Next i

            'Groups GroupsSize
            Dim GR As Group
            For i = 0 To m_Hdr.GroupsSize - 1
                GR = New Group(FlashConfig, StructLen)
                m_Groups.Add(GR)
            Next i

            'Sources SourceSize
            Dim S As Source
            For i = 0 To m_Hdr.SourceSize - 1
                ' Sources are read before inputs because each input looks up its source's name by
                ' address.
                S = New Source(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_Sources.Add(S)
            Next i

            'Inputs InputLinkSize
            Dim I_ As Input
            If (m_Hdr.HeaderVersion >= 5) Then
                For i = 0 To m_Hdr.InputLinkSize - 1
                    I_ = New Input(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                    ' The name comes from the address the input points at, using the sources
                    ' loaded just above.
                    I_.SourceName = GetSourceNameFromAddress(I_.Source)
                    m_Inputs.Add(I_)
                Next i
            Else
                StructLen += m_Hdr.InputLinkSize * 92
            End If
            ' Variables
            Dim V As Variable
            Dim VB As Variable
            Dim VW As Variable

            'Variable8bitSize
            For i = 0 To m_Hdr.Variable8bitSize - 1
                ' Eight-bit variables scale by the reciprocal of their stored gain, so a gain of
                ' 0.1 gives a MagicGain of 10.
                V = New Variable(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                V.Type = Variable.SizeType.SIZE_BYTE
                V.MagicGain = 1 / V.m_Variable.VaribleInfo.Gain
                m_Vars.Add(V)
            Next i
            'Variable16bitSize
            For i = 0 To m_Hdr.Variable16bitSize - 1
                VW = New Variable(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                VW.Type = Variable.SizeType.SIZE_WORD
                ' A nonzero InputLink is one-based, so link 3 takes the divider and units of
                ' m_Inputs(2) instead of using the variable's own gain.
                If (VW.m_Variable.VaribleInfo.InputLink) Then
                    VW.MagicGain = m_Inputs((VW.m_Variable.VaribleInfo.InputLink - 1)).Divider
                    VW.Units = m_Inputs((VW.m_Variable.VaribleInfo.InputLink - 1)).Units
                Else
                    VW.MagicGain = 1 / VW.m_Variable.VaribleInfo.Gain
                End If
                m_Vars.Add(VW)
            Next i
            'Variable32bitSize
            For i = 0 To m_Hdr.Variable32bitSize - 1
                ' Thirty-two-bit variables get no MagicGain or units here; they keep whatever
                ' their constructor set.
                VB = New Variable(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                VB.Type = Variable.SizeType.SIZE_DWORD
                m_Vars.Add(VB)
            Next i

            'Configureable8BitSize
            Dim C8 As Configureable8Bit
            For i = 0 To m_Hdr.Config8bitSize - 1
                C8 = New Configureable8Bit(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_Confs8bit.Add(C8)
            Next i

            'Configureable16BitSize
            Dim CW As Configureable16Bit
            For i = 0 To m_Hdr.Config16bitSize - 1
                CW = New Configureable16Bit(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                ' Linked 16-bit configurables take divider and units from the input; unlinked ones
                ' keep the values their constructor set.
                If (CW.m_Configurable.ConfigurableInfo.InputLink) Then
                    CW.MagicGain = m_Inputs((CW.m_Configurable.ConfigurableInfo.InputLink - 1)).Divider
                    CW.Units = m_Inputs((CW.m_Configurable.ConfigurableInfo.InputLink - 1)).Units
                End If
                m_Confs16bit.Add(CW)
            Next i

            'Configureable32BitSize
            Dim CB As Configureable32Bit
            For i = 0 To m_Hdr.Config32bitSize - 1
                CB = New Configureable32Bit(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_Confs32bit.Add(CB)
            Next i

            'ConfigFloats
            Dim CF As ConfigureableFloat
            For i = 0 To m_Hdr.ConfigFloatSize - 1
                CF = New ConfigureableFloat(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_ConfsFloat.Add(CF)
            Next i

            'Gear Tables
            Dim G As GearTable
            For i = 0 To m_Hdr.GearTableSize - 1
                G = New GearTable(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                ' Comparing a number with Nothing compares it with zero, so this branch runs only
                ' for a nonzero link.
                If Not G.InputLink = Nothing Then
                    G.LinkedGain = m_Inputs((G.InputLink - 1)).Divider
                    G.LinkedUnit = m_Inputs((G.InputLink - 1)).Units
                Else
                    ' If we are not linked then we gotta detect these types and do a quick unit change here
                    If G.Flags And &H8000 Then
                        ' Bit 15 of the flags marks milliseconds and bit 14 percent; if both are
                        ' set, "%" wins because it is checked second.
                        G.LinkedUnit = "mS"
                    End If
                    If G.Flags And &H4000 Then
                        G.LinkedUnit = "%"
                    End If
                End If
                m_GearTables.Add(G)
            Next i

            'InterpTables
            Dim I8 As InterpolationTable
            For i = 0 To m_Hdr.InterpTableSize - 1
                I8 = New InterpolationTable(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                ' An unlinked axis picks its divider from the decade of its gain: 0.1 passes the
                ' 0.09 test and gives 10, 0.001 passes only the 0.0009 test and gives 1000. A gain
                ' below 0.0009 leaves the divider as the constructor set it.
                If Not I8.m_InterpTable.InputLinkX = Nothing Then
                    I8.DividerX = m_Inputs((I8.m_InterpTable.InputLinkX - 1)).Divider
                Else
                    If I8.GainX >= 0.9 Then
                        I8.DividerX = 1
                    ElseIf I8.GainX >= 0.09 Then
                        I8.DividerX = 10
                    ElseIf I8.GainX >= 0.009 Then
                        I8.DividerX = 100
                    ElseIf I8.GainX >= 0.0009 Then
                        I8.DividerX = 1000
                    End If
                End If
                ' Same decade rule as the X axis, applied to the Y gain.
                If Not I8.m_InterpTable.InputLinkY = Nothing Then
                    I8.DividerY = m_Inputs((I8.m_InterpTable.InputLinkY - 1)).Divider
                Else
                    If I8.GainY >= 0.9 Then
                        I8.DividerY = 1
                    ElseIf I8.GainY >= 0.09 Then
                        I8.DividerY = 10
                    ElseIf I8.GainY >= 0.009 Then
                        I8.DividerY = 100
                    ElseIf I8.GainY >= 0.0009 Then
                        I8.DividerY = 1000
                    End If
                End If
                m_InterpTables.Add(I8)
            Next i

            'CANInputs
            If (m_Hdr.HeaderVersion > 2) Then
                Dim CI As CANInput
                ' CANRxIndex records each input's zero-based position in the order read.
                For i = 0 To m_Hdr.CANInputNum - 1
                    CI = New CANInput(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                    CI.CANRxIndex = i
                    m_CANInputs.Add(CI)
                Next i
            End If


            'CanOutputs
            Dim CO As CANOutput
            For i = 0 To m_Hdr.CanOutputNum - 1
                CO = New CANOutput(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                ' CANTxIndex records each output's zero-based position in the order read.
                CO.CANTxIndex = i
                'Quick loop to fill in the source names
                For j As Integer = 0 To 9
                    ' Every output resolves exactly ten message sources, slots 0 to 9, so
                    ' MessageSource and SourceNames need at least ten entries.
                    CO.SourceNames(j) = GetSourceNameFromAddress(CO.MessageSource(j))
                Next
                m_CANOutputs.Add(CO)
            Next i

            'StringTables
            Dim SbST As StringTable
            For i = 0 To m_Hdr.StringTableSize - 1
                SbST = New StringTable(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_StrTables.Add(SbST)
            Next

            'StringBytes
            Dim Sb As BitMasks
            ' The BitFieldsSize count drives the BitMasks section, read after the string tables.
            For i = 0 To m_Hdr.BitFieldsSize - 1
                Sb = New BitMasks(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_BitFields.Add(Sb)
            Next i

            ' Logger Channels
            Dim LoggerCh As LoggerChannels
            For i = 0 To m_Hdr.LoggerChanSize - 1
                LoggerCh = New LoggerChannels(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                ' Indx is the channel's zero-based position, and its source address is turned into
                ' a name from the loaded sources.
                LoggerCh.Indx = i
                LoggerCh.SourceName = GetSourceNameFromAddress(LoggerCh.Source)
                m_LoggerChans.Add(LoggerCh)
            Next i

            ' Function test
            Dim FT As FunctionTest
            For i = 0 To m_Hdr.FunctionTestSize - 1
                FT = New FunctionTest(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                m_FunctionTest.Add(FT)
            Next i

            'Gear Maps
            Dim GM As GearMap
            For i = 0 To m_Hdr.GearMapSize - 1
                GM = New GearMap(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                ' Added before its links are resolved; the list holds the same object, so the
                ' gains and units set below still show in m_GearMaps.
                m_GearMaps.Add(GM)
                If (GM.xInputLink) Then
                    GM.xLinkedGain = m_Inputs((GM.xInputLink - 1)).Divider
                    GM.xLinkedUnit = m_Inputs((GM.xInputLink - 1)).Units
                End If
                If (GM.yInputLink) Then
                    GM.yLinkedGain = m_Inputs((GM.yInputLink - 1)).Divider
                    GM.yLinkedUnit = m_Inputs((GM.yInputLink - 1)).Units
                End If
                If (GM.zInputLink) Then
                    ' The Z link sets only a gain; no unit is taken for Z.
                    GM.zLinkedGain = m_Inputs((GM.zInputLink - 1)).Divider
                End If
            Next i

            'ThreeD Maps
            Dim TDM As _3DMap
            For i = 0 To m_Hdr.ThreeDMapSize - 1
                TDM = New _3DMap(FlashConfig, StructLen, m_Hdr.HeaderVersion)
                If (TDM.xInputLink) Then
                    TDM.xLinkedGain = m_Inputs((TDM.xInputLink - 1)).Divider
                    TDM.xLinkedUnit = m_Inputs((TDM.xInputLink - 1)).Units
                Else
                    ' An unlinked axis falls back to the unit stored in the map itself, while its
                    ' gain is left as the constructor set it.
                    TDM.xLinkedUnit = TDM.m_3DMap.UnitX
                End If
                If (TDM.yInputLink) Then
                    TDM.yLinkedGain = m_Inputs((TDM.yInputLink - 1)).Divider
                    TDM.yLinkedUnit = m_Inputs((TDM.yInputLink - 1)).Units
                Else
                    TDM.yLinkedUnit = TDM.m_3DMap.UnitY
                End If
                If (TDM.zInputLink) Then
                    ' As with gear maps, the Z link sets only a gain and no unit.
                    TDM.zLinkedGain = m_Inputs((TDM.zInputLink - 1)).Divider
                End If
                m_3DMaps.Add(TDM)
            Next i

            ' Checksum is excluded from the check, its at the end of the first block
            ' We are already provided with a copy of the config to check against
            If (m_Hdr.HeaderVersion >= 7 AndAlso (GetConfigChecksum(FlashConfig) <> m_Hdr.CfgCheckSum)) Then
                ' The checksum is compared only after every section is parsed, so a mismatching
                ' image has already filled the lists when the method returns here.
                If m_Hdr.CfgCheckSum = &HDEFD Then 'aka display config file was compiled in ifacessetup
                    Return CompileTime
                Else
                    ' Yes returns True and No returns False; either way the checks below are
                    ' skipped.
                    Return MessageBox.Show("File checksum error, config file is corrupt. Continue loading?", "Congfiguration Loader", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes
                End If
            End If

            'below function causes errors if being called after loading a config file
            'it uses the current menu being displayed rather than the new file loaded
            If Not Parent Is Nothing Then
                ' Runs only when a parent form was supplied; CheckUpdate's temporary copy is given
                ' the same parent, so it runs there too.
                CheckMagicGain()
            End If
            ''Setup XML
            HelpContext.LoadXMlHelptxt(m_Hdr.ProductName)
            Return (True)
        Catch ex As Exception
            ' Sections read before the failure stay in their lists.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function

    Public Function GetElementCount() As Integer
        ' Adds up header counts, not list lengths, for 17 element kinds; bit fields, function
        ' tests, gear maps and 3D maps are not included.
        GetElementCount += m_Hdr.CANInputNum
        GetElementCount += m_Hdr.CanOutputNum
        GetElementCount += m_Hdr.SourceSize
        GetElementCount += m_Hdr.InputLinkSize
        GetElementCount += m_Hdr.Config8bitSize
        GetElementCount += m_Hdr.Config16bitSize
        GetElementCount += m_Hdr.Config32bitSize
        GetElementCount += m_Hdr.ConfigFloatSize
        GetElementCount += m_Hdr.Variable8bitSize
        GetElementCount += m_Hdr.Variable16bitSize
        GetElementCount += m_Hdr.Variable32bitSize
        GetElementCount += m_Hdr.InterpTableSize
        GetElementCount += m_Hdr.GearTableSize
        GetElementCount += m_Hdr.LoggerChanSize
        GetElementCount += m_Hdr.TabsSize
        GetElementCount += m_Hdr.GroupsSize
        GetElementCount += m_Hdr.StringTableSize
    End Function

#End Region

#Region " Private Routines "
    Private Function GetConfigChecksum(ByVal Config As Byte()) As UInt16
        Try
            Dim ConfigChecksum As UInt16 = 0
            ' One 16-bit word per two bytes; with BlockCopy the words take the machine's byte
            ' order, so bytes 01 00 02 00 give words 1 and 2 on a little-endian machine.
            Dim ConfArray((Config.Length \ 2) - 1) As UInt16

            ' Form config into 16bit array
            Buffer.BlockCopy(Config, 0, ConfArray, 0, Config.Length)

            ' From struct definitions, exclude actual checksum value , is compared against validation file
            For i As Integer = 0 To ConfArray.Length - 1
                ' The checksum is the 16-bit sum, wrapping, of every word except word 63, bytes 126
                ' and 127 where the stored checksum sits. Without that skip, the stored value
                ' would feed into its own check.
                If Not i = 63 Then ConfigChecksum = CUShort((CInt(ConfigChecksum) + ConfArray(i)) And &HFFFF)
            Next

            ' The And &HFFFF keeps the sum to 16 bits, so &HFFFF plus 2 gives 1.
            Return ConfigChecksum
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            ' Rethrown after logging, so it reaches LoadFromBytes's Catch and that load returns
            ' False.
            Throw ex
        End Try
    End Function
#End Region

#Region " Public Routines "
    ''' <summary>
    ''' Returns True when the bytes differ from the held image, whether or not the temporary load
    ''' succeeded, and False when they match or an exception is caught.
    ''' </summary>
    Public Function CheckUpdate(ByVal Data As Byte()) As Boolean
        Try
            'Compare
            Dim Diff As Boolean = False
            For i As Integer = 0 To Data.Length - 1
                ' Stops at the first differing byte; the loop runs over the length of Data, not of
                ' the held image.
                If Not Data(i) = m_CfgBytes(i) Then
                    Diff = True
                    Exit For
                End If
            Next
            ' Somethings different time to update
            If Diff Then

                ' Result receives Nothing here, so the temporary load's success is not checked
                ' before UpdateFromCfg(CfgTemp, True) runs.
                Dim CfgTemp As New FlashConfig(Data, Nothing, Parent)
                UpdateFromCfg(CfgTemp, True)
                CfgTemp = Nothing
            End If

            Return (Diff)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function


    ''' <summary>
    ''' Only acts when Inp has a nonzero MasterGain; otherwise it returns True at once. Every input
    ''' sharing that master takes Inp's divider. Every source whose LinkGain equals the master gets
    ''' gain 1/divider, for example divider 100 giving 0.01, with any divider other than 1, 10, 100
    ''' or 1000 giving 1. Each input reading from such a source then gets
    ''' UpdateSrcGain(UpdatedGain).
    ''' </summary>
    Public Function CheckInputLinkGains(ByRef Inp As Input) As Boolean
        Try
            ' Stays 1 unless some input in m_Inputs shares Inp's master, in which case it becomes
            ' Inp's divider.
            Dim UpdatedGain As Integer = 1
            'Check the current gains are as sensible as possible
            If Not Inp.MasterGain = Nothing Then
                'Master affect
                For Each Inpp As Input In m_Inputs
                    If Inpp.MasterGain = Inp.MasterGain Then
                        UpdatedGain = Inp.Divider
                        Inpp.Divider = Inp.Divider
                    End If
                Next
                For Each S As Source In m_Sources
                    If S.LinkGain = Inp.MasterGain Then
                        Select Case Inp.Divider
                            Case 1
                                S.m_Source.Gain = 1
                            Case 10
                                S.m_Source.Gain = 0.1
                            Case 100
                                S.m_Source.Gain = 0.01
                            Case 1000
                                S.m_Source.Gain = 0.001
                            Case Else
                                S.m_Source.Gain = 1
                        End Select
                        'Link is alter Inp and have multiple inputs updating source var
                        For Each inpp As Input In m_Inputs
                            If S.VarAddr = inpp.Source Then
                                inpp.UpdateSrcGain(UpdatedGain)
                            End If
                        Next

                    End If
                Next

            End If
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return (False)
        End Try
    End Function

    Protected Overridable Sub OnConfigChanged(e As ConfigChangedEventArgs)
        Try
            ' An exception thrown by a handler is logged here and not passed back to the caller.
            RaiseEvent ConfigChanged(Me, e)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Public Function GetTabNames() As String()
        ' With no tabs this declares temp(-1), a zero-length array, so an empty array is returned
        ' rather than Nothing.
        Dim temp(m_TabsCol.Count - 1) As String
        For i As Integer = 0 To m_TabsCol.Count - 1
            temp(i) = m_TabsCol.Item(i).Name
        Next
        Return temp
    End Function
#End Region

End Class
