' Drives a USB serial CAN analyser through the FTDI driver: it opens the port, sends a heartbeat
' at least once a second that carries command flags, and turns the analyser's replies into CAN
' message events, bus status, bus load and log downloads. A listener thread polls the port and
' queues raw chunks in DataRxQ. A processing thread dequeues them, cuts them into packets that
' begin with a known marker byte, and passes each one to ProcessRxData, which checks the checksum
' and dispatches on the first byte. Every outgoing packet goes through SendToCANAnalyser under
' sendSyncObj, or over the remote link in server mode. GUI calls only set flags, which the next
' heartbeat turns into bits and then clears.
Imports FTD2XX_NET
Imports System.Threading
Imports ZalviRio
Imports System.IO


''' <summary>
''' Owns one FTDI handle and two worker threads. Connect must succeed before the threads run, and
''' Release or Dispose stops them and closes the port.
''' </summary>
Public Class IxbedorCAN
    Implements IDisposable

    Private Declare Auto Function LoadLibrary Lib "kernel32.dll" (ByVal dll As String) As IntPtr

    ''' <summary>
    ''' Holds the latest frame seen for one CAN ID, with a count of how often it has been set. The
    ''' constructor counts as the first sighting, so Count starts at 1, and each Update adds one.
    ''' </summary>
    Public Class CANAnalyserMsg
        Private m_ID As UInt32
        Private m_IsEID As Boolean
        Private m_msTimeStamp As UInt32
        Private m_DataLen As Integer
        ''' <summary>
        ''' Starts as an eight-byte buffer, but the constructor and Update replace it with the
        ''' caller's array, so its length is whatever the caller passed.
        ''' </summary>
        Private m_Data(7) As Byte
        Private m_Count As Integer
        Private m_Period As UInt32

        Public Sub New(ByVal ID As UInt32, ByVal IsEID As Boolean, ByVal msTimeStamp As UInt32, ByVal DataLen As Integer, ByVal Data() As Byte)
            m_ID = ID
            m_IsEID = IsEID
            m_msTimeStamp = msTimeStamp
            ' Arrays are reference types, so the caller's array is kept rather than copied, and
            ' later changes to it show through Data.
            m_Data = Data
            m_DataLen = DataLen
            m_Count += 1

        End Sub

        ''' <summary>
        ''' Overwrites timestamp, frame type, length and data; the ID stays the one given at
        ''' construction.
        ''' </summary>
        Public Sub Update(ByVal msTimeStamp As UInt32, ByVal IsEID As Boolean, ByVal DataLen As Integer, ByVal Data() As Byte)
            m_msTimeStamp = msTimeStamp
            m_DataLen = DataLen
            m_IsEID = IsEID
            m_Data = Data
            m_Count += 1
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Count
            End Get
        End Property

        Public ReadOnly Property TimeStamp() As UInt32
            Get
                Return m_msTimeStamp
            End Get
        End Property

        Public ReadOnly Property Data() As Byte()
            Get
                Return m_Data
            End Get
        End Property

        Public ReadOnly Property DataLen() As Integer
            Get
                Return m_DataLen
            End Get
        End Property

        Public ReadOnly Property ID() As UInt32
            Get
                Return m_ID
            End Get
        End Property

        Public ReadOnly Property IsEID() As Boolean
            Get
                Return m_IsEID
            End Get
        End Property

    End Class
    ' Re-changed Back from Extension Packet.
    Public Structure RxData
        ''' <summary>
        ''' Raw chunk read from the port by the listener. Data is a 4096-byte buffer, and only its
        ''' first Len bytes are valid.
        ''' </summary>
        Public Data() As Byte
        Public Len As Integer
    End Structure

    ''' <summary>
    ''' Derived in ProcessRxData from the analyser's transmit and receive error counters: OK while
    ''' both are at most 96, BUS_LIGHT above 96, BUS_HEAVY above 127 and BUS_OFF at 255.
    ''' </summary>
    Public Enum BUS_STATUS
        OK
        BUS_LIGHT
        BUS_HEAVY
        BUS_OFF
    End Enum


    '''''''''''''''''''''''''''CAN Analyser Packet'''''''''''''''''''''''''''
    'Start           | Hbt:   0xCE | - | - | 0xCF | - | 0xC1 | 0xC2 | Resub: | CAN Msg:       | - | Chksm
    'Marker| Data Len| Baud:  RST  | - | - | HBTR | - | - | 0xC3 | 0xC4 | 0xC5 | LongDta: 0xC6  |   | 
    'PktId | 1 Byte  | 1 Byte      |   |   | 1Byt |   | 8 |   1  2 Byte  |   | 0xx | SendCANMsg: 0xC7 |   |  |
    'Byte | 1 Byte  | 4 Bytes     |   |   |      |   |   |      |              | 1 Byte | CANMsg(Decl):0xC8|   | 1 Byte |
    '                                                         | Write: 0xC9 |       |           |   | 
    '                                                         | 0x02  | 0x04  \ 0x08  |  0x10  |   |
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '0xC1[2 Bytes MiliSec Since Power up. 2 Bytes CheckSum]
    'TX  | RX  | Remainder of the constituent packets
    '0xC2| 0xC3|Resub [Only GCU]
    '0xC4| -   |ID(4) | NO_OF_BYTES(1) | MSG(NO_OF_BYTES)
    '0xXX| 0xC5|ID(4) | NO_OF_BYTES(1) | MSG(NO_BYTES)
    '0xC6| -   |ADDR_OFFSET(4) | NO_OF_BYTES(1) | MSG(NO_OF_BYTES)
    'Eg 0xc2412 = Transmit ID = 0x100 Len =1 Able to receive = 0x12
    '0xc412102223 Transmit (0x21 0x02) Len = 3[0x22, 0x22, 0x23]


    Public Enum BUS_NUM
        FIRST_CAN_BUS = 1

    End Enum

#Region "NEW_C#_Constants"

    ''' <summary>
    ''' Serial rate of the USB link itself. It does not depend on the CAN rate code passed to
    ''' Connect.
    ''' </summary>
    Private Const CAN_ANALYSER_BAUD As Integer = 2000000
    ''' <summary>
    ''' Size of every normal packet from the analyser, including the marker byte and the trailing
    ''' checksum byte. 0xDB and 0xDC packets use 1028 instead while a large transaction is active.
    ''' </summary>
    Private Const CAN_ANALYSER_PACKET_LEN As Integer = 15

#End Region

#Region "Events"

    ''' <summary>
    ''' Each instance has its own queue, made by its constructor and cleared by its Release.
    ''' </summary>
    Public DataRxQ As Queue(Of RxData)

    Public Delegate Sub CANAnalyserConnectedDeleg()
    Public Delegate Sub CANAnalyserDisconnectedDeleg()
    Public Delegate Sub CANAnalyserFWUpgradeDeleg()

    Public Event CANAnalyserConnected()
    Public Event CANAnalyserDisconnected()
    Public Event CANAnalyserFWUpgrade(ByVal Progress As Integer)
    ''' <summary>
    ''' Raised for each 0xC1 packet with the analyser's last status timestamp. It runs on the
    ''' processing thread, or on the remote link's receive path, so handlers that touch forms must
    ''' marshal to the UI thread.
    ''' </summary>
    Public Event CANMessageRcvd(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
    Public Event MRAMLogDataDownloaded()
    Public Event SDLogDataDownloaded()
    Public Event SDLogDataDownloadedAll()
    ''' <summary>
    ''' Raised with a percentage for 0xDA downloads, but with a running byte count for 0xDB and 0xDC
    ''' downloads.
    ''' </summary>
    Public Event MRAMLogDataProgress(ByVal Progress As Integer)
    Public Event SDLogDataProgress(ByVal Progress As Integer)

#End Region

#Region "Properties"

    Private m_Disposed As Boolean
    Private m_FTDI As FTDI
    Private m_FTDIHndl As UInteger

    ''' <summary>
    ''' Shared stop flag for both worker loops. Release and FlushData clear it, and the listener
    ''' clears it itself on a driver I/O error.
    ''' </summary>
    Private m_ThreadRunning As Boolean = True
    ''' <summary>
    ''' Both threads are created with the object. A .NET Thread can be started only once, so only
    ''' the first successful Connect on an instance can start them.
    ''' </summary>
    Private m_ListenerThr As New Thread(AddressOf CANAnalyserListener)
    Private m_DataProcessThr As New Thread(AddressOf ProcessThread)
    ''' <summary>
    ''' These command flags are set by the GUI methods and consumed by SendCANHBT, which turns each
    ''' into a bit of heartbeat byte 8 and clears it. m_GUIBusy is the exception: it stays set until
    ''' GUIBusy(False).
    ''' </summary>
    Private m_Reset As Boolean
    Private m_SoftReset As Boolean
    Private m_Download As Boolean
    ''' <summary>
    ''' One-based log number to fetch. Zero means no single download is pending.
    ''' </summary>
    Private m_DownloadSingle As Integer = 0
    ''' <summary>
    ''' Bytes received in the current log download. A download request restarts it, and it drives
    ''' both progress and the heartbeat sent every 10240 bytes.
    ''' </summary>
    Private m_DownloadedData As Integer
    ''' <summary>
    ''' Set when a download is requested and cleared by that download's end marker. While it is set,
    ''' 0xDB and 0xDC packets are framed as 1028 bytes.
    ''' </summary>
    Private m_LargeTransaction As Boolean
    Private m_Erase As Boolean
    Private m_Cancel As Boolean
    Private m_GUIBusy As Boolean
    Private m_FTDIReads As Integer = 0
    ''' <summary>
    ''' Environment.TickCount when the last packet with a good checksum was processed. AnalyserAlive
    ''' compares against it.
    ''' </summary>
    Private m_LastDataTick As Integer = 0


#End Region

#Region "Analyser Hbt"

    ''' <summary>
    ''' DateTime ticks of the last heartbeat. The listener sends another once this is more than ten
    ''' million ticks old, which is one second.
    ''' </summary>
    Private LastHbtTick As Long
    ''' <summary>
    ''' Analyser timestamp at the start of the current bus load window. Zero means no window has
    ''' started yet.
    ''' </summary>
    Private m_StartLoadTick As UInt32
    Private m_Load As Integer
    ''' <summary>
    ''' Estimated bits seen on the bus in the current load window, added to for each received frame.
    ''' </summary>
    Private m_BitCount As Long
    Private m_ChkSumErrs As UInt32

    Private m_BusStatus As BUS_STATUS
    Private m_TxErr As Integer
    Private m_RxErr As Integer
    Private m_FWMaj, m_FWMin As Byte
    ''' <summary>
    ''' Analyser milliseconds since power-up, from the last 0xC2 reply. It is also attached to each
    ''' CAN message received after that reply.
    ''' </summary>
    Private m_MsTimeStamp As UInt32
    Private m_Name As String
    ''' <summary>
    ''' CAN rate code passed to Connect. It is sent in heartbeat byte 1 and matched against
    ''' IxbedorPacket.BAUD_RATE_1000 values when the load is computed.
    ''' </summary>
    Private m_Baud As Integer
    Private m_CANReceiveQueueLength As Integer

    Public ReadOnly Property BusStatus As BUS_STATUS
        Get
            Return m_BusStatus
        End Get
    End Property

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return m_FTDI.IsOpen
        End Get
    End Property

    Public ReadOnly Property TxErr As Integer
        Get
            Return m_TxErr
        End Get
    End Property

    Public ReadOnly Property RxErr As Integer
        Get
            Return m_RxErr
        End Get
    End Property

    Public ReadOnly Property Firmware As String
        Get
            ' Both parts are shown in hex, so major 1 and minor 10 read as 1.A.
            Return m_FWMaj.ToString("X") & "." & m_FWMin.ToString("X")
        End Get
    End Property

    Private ReadOnly Property FirmwareByte As Byte
        Get
            ' Puts major in the high nibble and minor in the low nibble, so version 1.7 gives
            ' 0x17. That value is the threshold from which remote-frame bits in received IDs are
            ' decoded.
            Return (m_FWMaj << 4) Or m_FWMin
        End Get
    End Property

    Public ReadOnly Property UpTime As String
        Get
            ' The hh format shows only the hours within a day. For example, 3,725,000 ms shows as
            ' 01:02:05, and whole days are not shown.
            Return TimeSpan.FromMilliseconds(m_MsTimeStamp).ToString("hh\:mm\:ss")
        End Get
    End Property

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public ReadOnly Property BusLoad As Integer
        Get
            Return m_Load
        End Get
    End Property

    Public ReadOnly Property CheckSumErrors As UInt32
        Get
            Return m_ChkSumErrs
        End Get
    End Property

    Public ReadOnly Property AnalyserAlive As Boolean
        Get
            ' True when a good packet arrived within the last 1000 ms. For example, with a last
            ' tick of 5000, the analyser is alive at 5800 but not at 6100. Before any packet
            ' arrives, the stored tick is 0.
            If Me.m_LastDataTick + 1000 > System.Environment.TickCount Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    Public ReadOnly Property DeviceType As enumDeviceType
        Get
            ' Checked in order, so a name that contains both words counts as an analyser.
            If m_Name Like "*Analyser*" OrElse m_Name Like "*ANALYSER*" OrElse m_Name Like "*analyser*" Then
                Return enumDeviceType.IXBEDOR_ANALYSER
            ElseIf m_Name Like "*GCU*" OrElse m_Name Like "*gcu*" Then
                Return enumDeviceType.IXBEDOR_GCU
            Else
                Return enumDeviceType.UNKNOWN_IXBEDOR_DEVICE
            End If

        End Get
    End Property

    Public ReadOnly Property CANReceiveQueueLength() As Integer
        Get
            ' Snapshot of DataRxQ.Count written by the processing thread. It can trail the real
            ' queue, and it reads 0 after the thread ends normally.
            Return Me.m_CANReceiveQueueLength
        End Get
    End Property



#End Region

#Region "Log Data"

    ''' <summary>
    ''' File for the log download in progress. The first packet of a download creates it, and that
    ''' download's end marker closes and clears it.
    ''' </summary>
    Private DataFile As FileStream
    ''' <summary>
    ''' Firmware progress counters: rows expected, taken from the loader's page lines, and rows
    ''' written so far.
    ''' </summary>
    Private m_WriteRowCnt As Integer
    Private m_WrittenRowCnt As Integer

#End Region

#Region "Thread Lock handle"

    ''' <summary>
    ''' Serialises all writes to the port. The GUI, the listener's heartbeat, the processor's
    ''' download heartbeats and remote server data can all send.
    ''' </summary>
    Public sendSyncObj As Object = New Object
    ''' <summary>
    ''' Guards DataRxQ between the listener, which enqueues, and the processor, which dequeues.
    ''' </summary>
    Public QSyncLock As Object = New Object
#End Region

    ''' <summary>
    ''' Exceptions here are swallowed, so a failure leaves the queue or m_FTDI as Nothing, and later
    ''' calls on them fail.
    ''' </summary>
    Public Sub New()
        Try
            DataRxQ = New Queue(Of RxData)
            m_FTDI = New FTDI
        Catch ex As Exception

        End Try
    End Sub

#Region "GUI Methods"

    ''' <summary>
    ''' Each of these GUI methods only sets a flag; nothing is sent until the next heartbeat.
    ''' Download, erase, cancel, busy and single-download bits go out only for devices whose name
    ''' contains bridge or gcu.
    ''' </summary>
    Public Sub DownloadData()
        m_Download = True
    End Sub

    Public Sub EraseData()
        m_Erase = True
    End Sub

    Public Sub Cancel()
        m_Cancel = True
    End Sub

    Public Sub GUIBusy(ByVal Busy As Boolean)
        m_GUIBusy = Busy
    End Sub

    ''' <summary>
    ''' LogNum is one-based, and the heartbeat sends LogNum - 1 in byte 9, so DownloadSingle(3)
    ''' sends 2.
    ''' </summary>
    Public Sub DownloadSingle(ByVal LogNum As Integer)
        m_DownloadSingle = LogNum
    End Sub

#End Region

    ''' <summary>
    ''' Uses a temporary FTDI object, so the instance's own handle is left alone. Returns Nothing on
    ''' a driver error or when no FTDI devices exist, and an empty array when devices exist but none
    ''' match. Otherwise it returns one "Ixbedor CAN\description serial" string per match, which
    ''' Connect accepts because it looks for the serial number inside the string.
    ''' </summary>
    Public Function EnumerateDevices() As String()

        Try
            Dim ftdStat As FTDI.FT_STATUS
            Dim ftdiNumDev As UInt32
            Dim IxbedorCANsStr As String() = Nothing
            Dim x As Integer = 0


            'Create New instance of FTDI Class
            Dim ftdiCANAnalyzer As FTDI = New FTDI

            'Get Number of Devices
            ftdStat = ftdiCANAnalyzer.GetNumberOfDevices(ftdiNumDev)

            If CheckError(ftdStat) Then
                Return Nothing
            End If

            ' A UInt32 count used in an If is true when it is non-zero.
            If ftdiNumDev Then

                'Populate our device list
                Dim ftdiDeviceList(ftdiNumDev - 1) As FTDI.FT_DEVICE_INFO_NODE

                ftdStat = ftdiCANAnalyzer.GetDeviceList(ftdiDeviceList)

                If Not CheckError(ftdStat) Then

                    ' Sized for every device first, then trimmed to the x matches. With x = 0,
                    ' ReDim Preserve to -1 leaves a zero-length array.
                    ReDim IxbedorCANsStr(ftdiDeviceList.Length - 1)

                    For i = 0 To ftdiDeviceList.Length - 1

                        ' Matching is case-insensitive on "ixbedor" in the device description.
                        If ftdiDeviceList(i).Description.ToLower.Contains("ixbedor") Then
                            IxbedorCANsStr(x) = "Ixbedor CAN\" & ftdiDeviceList(i).Description & " " & ftdiDeviceList(i).SerialNumber
                            x = x + 1
                        End If

                    Next

                    ReDim Preserve IxbedorCANsStr(x - 1)

                End If

            End If

            ftdiCANAnalyzer.Close()
            ftdiCANAnalyzer = Nothing

            Return IxbedorCANsStr

        Catch ex As Exception
            'Ugly
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Finds the first device of known type whose serial number appears in ConnectStr, opens and
    ''' configures it, and starts the worker threads. Returns False when no device matches. If any
    ''' setup step fails, it throws into the catch, which logs the error, closes the port and
    ''' returns False.
    ''' </summary>
    Public Function Connect(ByVal ConnectStr As String, ByVal Baud As Integer) As Boolean
        Dim ret As Boolean = False
        Dim ftdStat As FTDI.FT_STATUS
        Dim ftdiNumDev As UInt32

        Try

            ' Stored before opening, because the heartbeat sent below carries it in byte 1.
            m_Baud = Baud
            ftdStat = m_FTDI.GetNumberOfDevices(ftdiNumDev)

            If CheckError(ftdStat) Then
                Return False
            End If

            If ftdiNumDev Then

                'Populate our device list
                Dim ftdiDeviceList(ftdiNumDev - 1) As FTDI.FT_DEVICE_INFO_NODE

                ftdStat = m_FTDI.GetDeviceList(ftdiDeviceList)

                If Not CheckError(ftdStat) Then

                    For i = 0 To ftdiDeviceList.Length - 1

                        If ftdiDeviceList(i).Type = FTDI.FT_DEVICE.FT_DEVICE_UNKNOWN Then
                            Continue For
                        End If

                        If ConnectStr.Contains(ftdiDeviceList(i).SerialNumber) Then

                            m_Name = ftdiDeviceList(i).Description & " " & ftdiDeviceList(i).SerialNumber

                            ftdStat = m_FTDI.OpenBySerialNumber(ftdiDeviceList(i).SerialNumber)

                            If CheckError(ftdStat) Then
                                ret = False
                                Throw New System.Exception("Open Failed")
                            End If

                            ' The port always runs at CAN_ANALYSER_BAUD; the Baud argument is the
                            ' CAN rate code, not this rate.
                            ftdStat = m_FTDI.SetBaudRate(CAN_ANALYSER_BAUD)

                            If CheckError(ftdStat) Then
                                ret = False
                                Throw New System.Exception("Open Failed")
                            End If

                            ftdStat = m_FTDI.SetDataCharacteristics(FTDI.FT_DATA_BITS.FT_BITS_8, FTDI.FT_STOP_BITS.FT_STOP_BITS_1, FTDI.FT_PARITY.FT_PARITY_NONE)

                            If CheckError(ftdStat) Then
                                ret = False
                                Throw New System.Exception("Open Failed")
                            End If

                            ftdStat = m_FTDI.SetFlowControl(FTDI.FT_FLOW_CONTROL.FT_FLOW_NONE, 0, 0)

                            If CheckError(ftdStat) Then
                                ret = False
                                Throw New System.Exception("Open Failed")
                            End If

                            ' Read and write timeouts of 20 ms and a 4 ms latency timer keep each
                            ' read short, so the listener's poll loop stays responsive.
                            ftdStat = m_FTDI.SetTimeouts(20, 20)

                            If CheckError(ftdStat) Then
                                ret = False
                                Throw New System.Exception("Timeouts Failed")
                            End If

                            ftdStat = m_FTDI.SetLatency(4)

                            If CheckError(ftdStat) Then
                                ret = False
                                Throw New System.Exception("Latency Failed")
                            End If

                            ' Drops bytes left over from before the open, so the framer does not
                            ' start on stale data.
                            m_FTDI.Purge(FTDI.FT_PURGE.FT_PURGE_RX)
                            SendCANHBT()

                            ' Set before the threads start so their loops do not end at once, for
                            ' example after an earlier FlushData cleared it.
                            m_ThreadRunning = True
                            m_DataProcessThr.Start()
                            m_ListenerThr.Start()
                            ' From here until Release, packets from a remote viewing copy are
                            ' forwarded to this analyser.
                            AddHandler RemoteConnection.Instance().Server_DataReceived, AddressOf RemoteConnection_Server_DataReceived

                            RaiseEvent CANAnalyserConnected()

                            ret = True

                            Exit For

                        End If

                    Next

                End If

            End If


            Return ret

        Catch ex As Exception
            'Ugly
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            If m_FTDI IsNot Nothing AndAlso m_FTDI.IsOpen Then
                m_FTDI.Close()
            End If
            Return ret
        End Try
    End Function

    ''' <summary>
    ''' Stops the loops, waits 100 ms for them to see the flag, empties and drops the queue, then
    ''' closes the port. Returns False only when the close reports an error status. An exception is
    ''' logged and still gives True.
    ''' </summary>
    Public Function Release() As Boolean

        Try

            Dim ftStatus As FTDI.FT_STATUS

            m_ThreadRunning = False
            RemoveHandler RemoteConnection.Instance().Server_DataReceived, AddressOf RemoteConnection_Server_DataReceived

            Thread.Sleep(100)

            If DataRxQ IsNot Nothing Then
                SyncLock QSyncLock
                    DataRxQ.Clear()
                End SyncLock
                ' Once the queue is Nothing, a processing loop that is still running throws. Its
                ' catch does not log this, because the flag is already cleared.
                DataRxQ = Nothing
            End If

            ftStatus = m_FTDI.Close()

            If CheckError(ftStatus) Then
                Return False
            End If


            Return True
        Catch ex As Exception
            'Ugly
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Works only on an already open port: it reads the COM name, drains the port, closes it and
    ''' runs the loader without the soft-reset step. Returns False if the port is closed or the
    ''' loader exits with a non-zero code. Exceptions are logged and rethrown.
    ''' </summary>
    Public Function FwRecovery(ByVal DevStr As String, ByVal FirmwareFile As String) As Boolean

        Try

            Dim ftStatus As FTDI.FT_STATUS
            Dim ftComPort As String = ""
            Dim ftDataBits As FTDI.FT_DATA_BITS
            Dim ftStopBits As FTDI.FT_STOP_BITS
            Dim ftParity As FTDI.FT_PARITY

            If m_FTDI.IsOpen Then

                'Get the logical com port name
                ftStatus = m_FTDI.GetCOMPort(ftComPort)

                If CheckError(ftStatus) Then

                    Throw New System.Exception("Com Name unavialable")
                End If

                'Flush data from our buffers
                FlushData(m_FTDI)

                ' The port must be closed before the loader can open the same COM port.
                m_FTDI.Close()

            Else
                Return False
            End If

            'Do the Firmware Update
            Dim Status As Integer = DoFWUpdate(ftComPort, FirmwareFile)

            If Status Then
                Return False
            End If


            Return True

        Catch ex As Exception

            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)

            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' Validates the file first. It then either reuses the open port or opens the device whose
    ''' serial appears in DevStr, sends a soft reset, closes the port and runs the loader. Returns
    ''' True only for a zero loader exit code, and False when validation fails or no device matches.
    ''' Exceptions are logged and rethrown.
    ''' </summary>
    Public Function FwUpgrade(DevStr As String, FirmWareFile As String) As Boolean

        Try

            Dim ftStatus As FTDI.FT_STATUS
            Dim ftComPort As String = ""
            Dim ftNumDevs As UInt32
            Dim ftDB As FTDI.FT_DATA_BITS
            Dim ftSB As FTDI.FT_STOP_BITS
            Dim ftP As FTDI.FT_PARITY
            Dim ftFC As FTDI.FT_FLOW_CONTROL

            'Check the firmware
            If DoFWCheck(FirmWareFile) <> 0 Then
                Return False
            End If

            If m_FTDI.IsOpen Then

                'Flush data from our buffers
                FlushData(m_FTDI)

                'Get the logical com port name
                ftStatus = m_FTDI.GetCOMPort(ftComPort)

                If CheckError(ftStatus) Then

                    Throw New System.Exception("Latency Failed")
                End If

                ' 2. Send a Soft reset to the s
                m_SoftReset = True
                SendCANHBT()

                m_FTDI.Close()

                'Do the Firmware Update
                Dim Status As Integer = DoFWUpdate(ftComPort, FirmWareFile)

                If Status Then
                    Return False
                End If

                Return True

            End If

            ftStatus = m_FTDI.GetNumberOfDevices(ftNumDevs)

            If CheckError(ftStatus) Then
                Return False
            End If

            If ftNumDevs Then

                Dim ftDevList(ftNumDevs - 1) As FTDI.FT_DEVICE_INFO_NODE

                ftStatus = m_FTDI.GetDeviceList(ftDevList)

                If CheckError(ftStatus) Then
                    Return False
                End If

                'Find the required serial number and open it
                For x = 0 To ftDevList.Length - 1

                    If DevStr.Contains(ftDevList(x).SerialNumber) Then
                        m_Name = ftDevList(x).Description & " " & ftDevList(x).SerialNumber
                        ftStatus = m_FTDI.OpenBySerialNumber(ftDevList(x).SerialNumber)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Open Failed")
                        End If

                        'Set the baud
                        ftStatus = m_FTDI.SetBaudRate(CAN_ANALYSER_BAUD)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Open Failed")
                        End If

                        'Set data characteristics - Data bits, Stop bits, Parity
                        ftStatus = m_FTDI.SetDataCharacteristics(FTDI.FT_DATA_BITS.FT_BITS_8, FTDI.FT_STOP_BITS.FT_STOP_BITS_1, FTDI.FT_PARITY.FT_PARITY_NONE)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Open Failed")
                        End If

                        'Set flow control - no flow control
                        ftStatus = m_FTDI.SetFlowControl(FTDI.FT_FLOW_CONTROL.FT_FLOW_NONE, 0, 0)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Open Failed")
                        End If

                        ' The write timeout is 5 ms here, against 20 ms in Connect.
                        ftStatus = m_FTDI.SetTimeouts(20, 5)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Timeouts Failed")
                        End If

                        ftStatus = m_FTDI.SetLatency(4)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Latency Failed")
                        End If

                        'Send the GCU into programming mode to dump the CAN.
                        '1. Get the Com Port number
                        ftStatus = m_FTDI.GetCOMPort(ftComPort)

                        If CheckError(ftStatus) Then
                            Throw New System.Exception("Latency Failed")
                        End If

                        ' 3. Flush the data from the CAN Buffer on the GCU
                        FlushData(m_FTDI)

                        ' 2. Send a Soft reset to the s
                        m_SoftReset = True
                        SendCANHBT()

                        m_FTDI.Close()

                        'Do the Firmware Update
                        Dim Status As Integer = DoFWUpdate(ftComPort, FirmWareFile)

                        If Status Then
                            Return False
                        End If

                        Return True

                    Else

                        Continue For

                    End If

                Next

            End If

            Return False

        Catch ex As Exception

            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Reads and discards whatever the driver holds until nothing is left or the availability query
    ''' fails. It then clears m_ThreadRunning, so both worker loops end.
    ''' </summary>
    Private Sub FlushData(ByRef FTDIPort As FTDI)

        'Purge the Buffer
        Dim ftAvail As UInt32 = 0

        FTDIPort.GetRxBytesAvailable(ftAvail)

        Dim ftReadBytes As UInt32

        While ftAvail

            Dim ftReadData(ftAvail - 1) As Byte

            FTDIPort.Read(ftReadData, ftAvail, ftReadBytes)

            ' The returned FT_STATUS is used as a Boolean, so any non-zero status ends the loop.
            ' FT_OK is not non-zero.
            If FTDIPort.GetRxBytesAvailable(ftAvail) Then
                Exit While
            End If

        End While

        'Give the thread a sec to exit.
        Thread.Sleep(5)
        m_ThreadRunning = False

    End Sub


    ''' <summary>
    ''' Runs the loader console in parse-only mode on FWFile and returns its exit code. The caller
    ''' treats 0 as a valid file.
    ''' </summary>
    Private Function DoFWCheck(ByVal FWFile As String) As Integer

        Dim ps As New Process()
        Dim psArg As String = ""

        psArg = psArg & "-d=PIC32MX795F512L "
        ' Chr(34) wraps the path in double quotes, so a path with spaces stays one argument.
        psArg = psArg & "-f=" & Chr(34) & FWFile & Chr(34) & " "
        psArg = psArg & "--parse-only "
        psArg = psArg & "-p "

        ps.StartInfo = New ProcessStartInfo("ds30LoaderConsole", psArg)

        ps.StartInfo.UseShellExecute = False
        ps.StartInfo.RedirectStandardOutput = False
        ps.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        ps.StartInfo.CreateNoWindow = True

        ps.Start()

        ' Spins until the process exits. WaitForExit afterwards makes sure ExitCode can be read.
        Do
        Loop Until ps.HasExited

        ps.WaitForExit()

        Return ps.ExitCode

    End Function

    'Perform the Firmware upgrade
    Private Function DoFWUpdate(ByVal CommName As String, ByVal FWFile As String) As Integer

        ' Runs the loader against CommName at 115200. It reads the loader's output line by line to
        ' raise CANAnalyserFWUpgrade percentages, then returns the exit code; callers treat
        ' non-zero as failure.
        Dim ps As New Process()
        Dim psArg As String = ""

        psArg = psArg & "-d=PIC32MX795F512L "
        psArg = psArg & "-k=" & CommName & " "
        psArg = psArg & "-r=115200 "
        psArg = psArg & "-f=" & Chr(34) & FWFile & Chr(34) & " "
        psArg = psArg & "-p "
        psArg = psArg & "-o "
        psArg = psArg & "-l "

        ps.StartInfo = New ProcessStartInfo("ds30LoaderConsole", psArg)

        ps.StartInfo.UseShellExecute = False
        ' Output is redirected so AnalyseFirmwareLine can count rows. ReadLine blocks until a line
        ' arrives or the stream ends.
        ps.StartInfo.RedirectStandardOutput = True
        ps.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        ps.StartInfo.CreateNoWindow = True

        ps.Start()

        ' The counters restart for each update, so progress starts from zero.
        m_WriteRowCnt = 0
        m_WrittenRowCnt = 0

        While Not ps.HasExited
            Dim line As String

            line = ps.StandardOutput.ReadLine

            If line Is Nothing = False Then
                AnalyseFirmwareLine(line)
            End If

            ' Progress is raised only once both counters are non-zero. For example, 10 page lines
            ' give 80 expected rows, and 20 writing-row lines then give 25.
            If (m_WriteRowCnt <> 0 AndAlso m_WrittenRowCnt <> 0) Then
                RaiseEvent CANAnalyserFWUpgrade(CType((m_WrittenRowCnt / m_WriteRowCnt) * 100, Integer))
            End If

        End While

        ps.WaitForExit()

        Return ps.ExitCode

    End Function

    Private Sub AnalyseFirmwareLine(ByVal Dataline As String)

            ' Matching ignores case. Each main flash page line adds eight expected rows, and each
            ' writing row line adds one written row.
            If Dataline.ToLower.Contains("main flash page") Then
                m_WriteRowCnt += 8
            ElseIf Dataline.ToLower.Contains("writing row") Then
                m_WrittenRowCnt += 1
            End If

    End Sub


    Public Function Unsubscribe() As Boolean
        Try
            ' CANMessageRcvdEvent is the backing delegate that Visual Basic generates for the
            ' CANMessageRcvd event. Setting it to Nothing drops every handler at once.
            CANMessageRcvdEvent = Nothing
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    Public Function Reset() As Boolean
        ' Sets the full-reset flag. The next heartbeat sends bit 1 of byte 8 whatever the device
        ' type.
        m_Reset = True
        Return True
    End Function

    Public Function SendCANMsgToCANAnalyser(ByVal CANMsgID As Integer, ByVal DLC As Integer, ByVal IsExtended As Boolean, ByVal Data As Byte(), Optional ByVal Delete As Boolean = False) As Boolean
        ' Overload that sends with an interval of 0.
        Return SendCANMsgToCANAnalyser(CANMsgID, DLC, 0, IsExtended, Data, Delete)
    End Function

    Private Sub SendCANHBT()

        ' Builds the 19-byte 0xCE heartbeat. Byte 1 holds m_Baud, byte 8 holds the pending command
        ' bits, byte 9 holds the single-log index, and byte 18 is the sum of bytes 0, 1 and 8.
        ' Every flag it sends is cleared, except GUI busy. Name must already be set, as Connect
        ' does.
        Dim TxBuff(18) As Byte

        'Start Pkt ID
        TxBuff(0) = &HCE

        'Baud Rate
        TxBuff(1) = m_Baud

        'Reset and Soft Reset Byte
        If m_Reset Then
            TxBuff(8) = 1
            m_Reset = False
        End If

        ' Only names containing bridge or gcu get the log and GUI bits. Other devices can receive
        ' reset and soft reset only.
        If Me.Name.ToLower.Contains("bridge") Or Me.Name.ToLower.Contains("gcu") Then

            ' Bit values in byte 8: 2 soft reset, 4 download all, 8 erase, 0x10 single download,
            ' 0x20 GUI busy, 0x80 cancel.
            If m_SoftReset Then
                TxBuff(8) = TxBuff(8) Or 2
                m_SoftReset = False
            End If

            If m_Download Then
                TxBuff(8) = TxBuff(8) Or 4
                m_Download = False
                m_DownloadedData = 0
                ' Switches the framer to 1028-byte 0xDB and 0xDC packets until the download's end
                ' marker arrives.
                m_LargeTransaction = True
            End If

            If m_Erase Then
                TxBuff(8) = TxBuff(8) Or 8
                m_Erase = False
            End If

            If m_Cancel Then
                TxBuff(8) = TxBuff(8) Or &H80
                m_Cancel = False
            End If

            If m_GUIBusy Then
                TxBuff(8) = TxBuff(8) Or &H20
            End If

            If m_DownloadSingle Then
                TxBuff(8) = TxBuff(8) Or &H10
                TxBuff(9) = CByte(m_DownloadSingle - 1)
                m_DownloadSingle = 0
                m_DownloadedData = 0
                m_LargeTransaction = True
            End If
        Else

            If m_SoftReset Then
                TxBuff(8) = TxBuff(8) Or 2
                m_SoftReset = False
            End If

        End If

        '04 means Write Latest CAN Messages to MRAM


        'Calculate checksum
        TxBuff(18) = TxBuff(0) + TxBuff(1) + TxBuff(8)

        'Send the message
        SendToCANAnalyser(TxBuff)
        ' Recorded even when SendToCANAnalyser refused the packet, so the listener's one-second
        ' timer restarts either way.
        LastHbtTick = Now.Ticks

    End Sub

    ''' <summary>
    ''' Builds a 19-byte 0xCF packet. Byte 1 is the DLC, bytes 2-5 the interval, bytes 6-9 the ID in
    ''' little-endian order, bytes 10 onward the data, and byte 18 the sum of bytes 0-17. A DLC of
    ''' up to 8 fits in bytes 10-17. Returns False only when an exception is thrown, not when the
    ''' send itself is refused.
    ''' </summary>
    Public Function SendCANMsgToCANAnalyser(ByVal CANMsgID As Integer, ByVal DLC As Integer, ByVal Interval As Integer, ByVal IsExtended As Boolean, ByVal Data As Byte(), Optional ByVal Delete As Boolean = False) As Boolean

        Try

            Dim CANMsg(18) As Byte

            'Start Pkt ID
            CANMsg(0) = &HCF

            'DLC
            CANMsg(1) = CByte(DLC)

            'ID
            Dim LocalArray() As Byte = BitConverter.GetBytes(CANMsgID)
            ' Sets bit 5 of the ID's top byte, which is bit 29 of the 32-bit ID, for extended
            ' frames. For example, 0x18FF0001 goes out as bytes 01 00 FF 38. The receive side
            ' tests the same bit.
            LocalArray(3) = LocalArray(3) Or CByte(CType(IIf(IsExtended, 1, 0), Integer) << 5)
            System.Buffer.BlockCopy(LocalArray, 0, CANMsg, 6, 4)

            'Data
            System.Buffer.BlockCopy(Data, 0, CANMsg, 10, DLC)

            'Interval
            If Delete Then
                Interval = Interval Or &H80000000
            End If

            ' The interval goes into bytes 2-5 in little-endian order.
            System.Buffer.BlockCopy(BitConverter.GetBytes(CType(Interval, UInt32)), 0, CANMsg, 2, 4)

            'Checksum
            Dim ChkSum As Byte = 0

            ' Sums every byte except the checksum slot itself.
            For x As Integer = 0 To CANMsg.Length - 2
                ChkSum = ChkSum + CANMsg(x)
            Next

            CANMsg(18) = ChkSum

            SendToCANAnalyser(CANMsg)

            Return True
        Catch ex As Exception
            'Ugly
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Every send passes through here under sendSyncObj. A packet is refused unless a good packet
    ''' arrived within the last second or byte 8 is 2. In RemoteConnection server mode, the packet
    ''' goes over the remote link instead of the port.
    ''' </summary>
    Public Function SendToCANAnalyser(ByVal TxBuff As Byte()) As Boolean

        Dim ftWritten As UInt32
        Dim ftStat As FTDI.FT_STATUS

        SyncLock sendSyncObj
            Dim Num As Integer = 5
            ' Byte 8 is read from every packet, so callers must pass at least nine bytes.
            ' Heartbeats and CAN packets are both 19 bytes.
            If Not AnalyserAlive And TxBuff(8) <> 2 Then
                Return False
            End If

            ' A viewing copy's analyser is the serving copy's, at the other end of the TCP link.
            If RemoteConnection.Instance().RemoteiFaceServerMode Then
                Return RemoteConnection.Instance().SendServerData(TxBuff, TxBuff.Length)
            End If

            If Not CheckError(m_FTDI.Write(TxBuff, TxBuff.Length, ftWritten)) Then


                ' After a short first write, the unwritten tail is resent in a retry loop bounded
                ' by Num, and this path returns False.
                If ftWritten <> TxBuff.Length Then
                    Dim Buff() As Byte
                    Do
                        ReDim Buff(TxBuff.Length - ftWritten - 1)
                        Buffer.BlockCopy(TxBuff, ftWritten, Buff, 0, Buff.Length)
                        CheckError(m_FTDI.Write(Buff, Buff.Length, ftWritten))

                        If Num = 0 Then
                            Exit Do
                        End If

                        Num -= 1
                    Loop While (ftWritten = Buff.Length) OrElse (Num = 0)

                    Return False
                End If

                Return True

            Else
                Return False
            End If

        End SyncLock

    End Function

    ''' <summary>
    ''' Listener thread. It polls the driver, reads available bytes in chunks of at most 4096 into
    ''' fresh RxData buffers, queues them for ProcessThread, and sends a heartbeat whenever the last
    ''' one is more than a second old. It ends when m_ThreadRunning clears or the driver reports an
    ''' I/O error. On an I/O error it closes the port, and in both cases CANAnalyserDisconnected is
    ''' raised.
    ''' </summary>
    Private Sub CANAnalyserListener()
        Try
            Dim ftAvail As UInt32
            Dim ftReadBytes As UInt32

            Do While m_ThreadRunning

                If m_FTDI.GetRxBytesAvailable(ftAvail) = FTDI.FT_STATUS.FT_IO_ERROR Then
                    m_ThreadRunning = False
                    m_FTDI.Close()
                    Exit Do
                End If

                m_FTDIReads += 1

                While ftAvail

                    Dim LocalRxBytes As RxData = New RxData
                    ' A new buffer is allocated for each chunk, because the queued structure
                    ' shares its array with the processor.
                    ReDim LocalRxBytes.Data(4095)

                    If ftAvail > 4096 Then

                        m_FTDI.Read(LocalRxBytes.Data, 4096, ftReadBytes)
                        LocalRxBytes.Len = ftReadBytes

                    Else

                        m_FTDI.Read(LocalRxBytes.Data, ftAvail, ftReadBytes)
                        LocalRxBytes.Len = ftReadBytes

                    End If

                    SyncLock QSyncLock
                        DataRxQ.Enqueue(LocalRxBytes)
                    End SyncLock


                    ' The inner loop runs until the count taken at poll time is used up. Bytes
                    ' that arrive meanwhile wait for the next poll.
                    ftAvail = ftAvail - ftReadBytes

                End While

                Thread.Sleep(1)

                ' Ticks are 100 ns, so 10,000,000 ticks is one second.
                If LastHbtTick < (Now.Ticks - 10000000) Then
                    SendCANHBT()
                End If

            Loop

            RaiseEvent CANAnalyserDisconnected()
        Catch ex As Exception
            'Ugly
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Processing thread. A packet starts at a marker byte (0xC1, 0xC2, 0xDA, 0xDB or 0xDC) and is
    ''' CAN_ANALYSER_PACKET_LEN bytes long, or 1028 bytes for 0xDB and 0xDC during a large
    ''' transaction. A packet that lies wholly inside a chunk is copied to BuildBytes and passed to
    ''' ProcessRxData. One that runs past the end of the chunk is kept in BuildBytes with
    ''' BytesInProgress set, to be completed from later chunks.
    ''' </summary>
    Private Sub ProcessThread()

        Try
            Dim ftMsgID As UInt32
            ' 1028 bytes, which is the largest packet length.
            Dim BuildBytes(1027) As Byte
            Dim BytesInProgress As Boolean = False
            Dim BuildLength As Integer
            Dim LLength As Integer
            Dim CntrBufferReady As Boolean = False


            Do While m_ThreadRunning

                ' Count is read outside QSyncLock; only the Dequeue is locked.
                While DataRxQ.Count

                    Dim LocalRxBytes As RxData

                    SyncLock QSyncLock
                        LocalRxBytes = DataRxQ.Dequeue
                    End SyncLock

                    If IsNothing(LocalRxBytes) Then
                        ' Nothing to do. Next Data
                        GoTo NextData
                    End If

                    For x As Integer = 0 To LocalRxBytes.Len - 1
                        'Look to see if the last attempt at extraction was successful.
                        'We had a partial buffer and the rest is pending.
                        If BytesInProgress Then

                            'Add the processing buffer until the length is met for progress hence copy bytes till length.
                            Do While x < LocalRxBytes.Len And x + BuildLength < LLength
                                BuildBytes(x + BuildLength) = LocalRxBytes.Data(x)
                                x = x + 1
                            Loop

                            BuildLength = BuildLength + x

                            'If the length is not met yet wait for the rest of the data.
                            If BuildLength <> LLength Then
                                Exit For
                            End If

                            'Do the True Data Processing Wrt the Length and Code.
                            ProcessRxData(BuildBytes, LLength)
                            BytesInProgress = False

                            'If we havent copied all the data from the buffer .. meaning bytesinprogress remains false.
                            If x < LocalRxBytes.Len Then
                                GoTo FullBuffer

                            End If

                            Exit For
' Reached from FullBuffer when a byte is not a marker. It moves on one byte and restores the
' normal length before the next byte is tested.
NextByte:
                            x = x + 1
                            LLength = CAN_ANALYSER_PACKET_LEN
                            If x > LocalRxBytes.Len - 1 Then
                                Exit For
                            End If
                        End If

' Tests a byte as a possible packet start. It is used for fresh chunks and for bytes left after a
' completed partial packet.
FullBuffer:

                        ' Non-marker bytes are skipped, so after noise the framer picks up at the
                        ' next byte that has a marker value. A data byte equal to a marker
                        ' produces a packet that may fail the checksum in ProcessRxData and be
                        ' counted as an error.
                        If LocalRxBytes.Data(x) <> &HC1 And LocalRxBytes.Data(x) <> &HC2 And LocalRxBytes.Data(x) <> &HDA And LocalRxBytes.Data(x) <> &HDB And LocalRxBytes.Data(x) <> &HDC Then
                            GoTo NextByte
                        Else

                            ' The 1028 length applies only while m_LargeTransaction is set, so a
                            ' 0xDB or 0xDC seen outside a download is framed as 15 bytes.
                            If m_LargeTransaction Then
                                If LocalRxBytes.Data(x) = &HDB Or LocalRxBytes.Data(x) = &HDC Then
                                    LLength = 1028
                                Else
                                    LLength = CAN_ANALYSER_PACKET_LEN
                                End If
                            Else
                                LLength = CAN_ANALYSER_PACKET_LEN
                            End If

                            'if the extraction length is greater than the remaining buffer lets say its in progress.
                            If (x + LLength - 1) >= LocalRxBytes.Len Then
                                BuildLength = 0
                                Array.Clear(BuildBytes, 0, BuildBytes.Length)


                                'Until we reach the end of the buffer.
                                For y = 0 To LocalRxBytes.Len - x - 1

                                    'Get the Remaining Data.
                                    BuildBytes(y) = LocalRxBytes.Data(x)

                                    BuildLength = BuildLength + 1
                                    x = x + 1
                                    BytesInProgress = True
                                Next

                                Exit For
                            Else

                                For y = 0 To LLength - 1
                                    BuildBytes(y) = LocalRxBytes.Data(x)
                                    x = x + 1
                                Next

                                ' Steps back one so that the For loop's own increment lands on the
                                ' first byte after the packet.
                                x = x - 1
                                ProcessRxData(BuildBytes, LLength)
                            End If
                        End If

                    Next

                    ' Published through CANReceiveQueueLength as a measure of backlog.
                    Me.m_CANReceiveQueueLength = DataRxQ.Count
NextData:
                End While

                Me.m_CANReceiveQueueLength = DataRxQ.Count

                Thread.Sleep(1)

            Loop

            Me.m_CANReceiveQueueLength = 0
        Catch ex As Exception
            ' Exceptions raised after the flag is cleared, during shutdown, are not logged.
            If m_ThreadRunning Then
                DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            End If

        End Try

    End Sub


    Public Sub ConnectRemoteMode()
        ' Lets this instance process packets pushed from the remote link's client side as if they
        ' were read from its own port.
        AddHandler RemoteConnection.Instance().Client_DataReceived, AddressOf RemoteConnection_Client_DataReceived
    End Sub

    Public Sub DisconnectRemoteMode()
        RemoveHandler RemoteConnection.Instance().Client_DataReceived, AddressOf RemoteConnection_Client_DataReceived
    End Sub

    Private Sub RemoteConnection_Client_DataReceived(ByVal oData() As Byte, ByVal iDataLength As Integer)
        ' Each received block goes to ProcessRxData as one packet of iDataLength bytes, without
        ' passing through the framer.
        Me.ProcessRxData(oData, iDataLength)
    End Sub

    ''' <summary>A viewing copy's packet, sent on to this copy's analyser.</summary>
    Private Sub RemoteConnection_Server_DataReceived(ByVal oData() As Byte, ByVal iDataLength As Integer)
        ' Forwarded unchanged, and subject to the same alive check as local sends.
        Me.SendToCANAnalyser(oData)
    End Sub

    ''' <summary>
    ''' Validates and dispatches one packet. Byte PacketLen-1 must equal the sum of the bytes before
    ''' it; otherwise m_ChkSumErrs is incremented and nothing else happens. A good packet refreshes
    ''' m_LastDataTick and is handled by its first byte. In RemoteConnection client mode, every
    ''' packet, good or bad, is first sent over the remote link.
    ''' </summary>
    Private Sub ProcessRxData(ByVal RxBytes() As Byte, ByVal PacketLen As Integer)
        Try

            If RemoteConnection.Instance().RemoteiFaceClientMode Then
                RemoteConnection.Instance().SendClientData(RxBytes, PacketLen)
            End If

            Dim ChkSum As Byte
            For i As Integer = 0 To PacketLen - 2
                ChkSum += RxBytes(i)
            Next

            If ChkSum <> RxBytes(PacketLen - 1) Then
                m_ChkSumErrs += 1
                Exit Sub
            End If

            m_LastDataTick = System.Environment.TickCount

            Select Case RxBytes(0)

                ' Status reply. Bytes 1-2 are the firmware major and minor, bytes 3-4 the transmit
                ' and receive error counters, and bytes 6-9 the analyser's milliseconds since
                ' power-up. It also restarts the SD packet sequence.
                Case &HC2

                    m_NextSDPacketID = 0
                    m_FWMaj = RxBytes(1)
                    m_FWMin = RxBytes(2)
                    m_TxErr = CType(RxBytes(3), Integer)
                    m_RxErr = CType(RxBytes(4), Integer)

                    ' The checks run in rising order, so the last one that matches wins. For
                    ' example, TxErr 130 with RxErr 10 passes the first two checks and gives
                    ' BUS_HEAVY.
                    If m_TxErr <= 96 AndAlso m_RxErr <= 96 Then
                        m_BusStatus = BUS_STATUS.OK
                    Else

                        If m_TxErr > 96 Or m_RxErr > 96 Then
                            m_BusStatus = BUS_STATUS.BUS_LIGHT
                        End If

                        If m_TxErr > 127 Or m_RxErr > 127 Then
                            m_BusStatus = BUS_STATUS.BUS_HEAVY
                        End If

                        If m_TxErr >= 255 Or m_RxErr >= 255 Then
                            m_BusStatus = BUS_STATUS.BUS_OFF
                        End If

                    End If

                    m_MsTimeStamp = BitConverter.ToUInt32(RxBytes, 6)

                    ' The first status reply only starts the load window. Load is computed from
                    ' the next reply that is more than 1000 ms later.
                    If m_StartLoadTick = 0 Then
                        m_StartLoadTick = m_MsTimeStamp
                        Exit Sub
                    End If

                    ' Load in percent is the bits counted in the window times 100, divided by the
                    ' CANWrapper.enumBaud value for the current rate, and capped at 100. For
                    ' example, 250,000 bits against a divisor of 500,000 gives 50. A rate that
                    ' matches no case leaves m_Load unchanged.
                    If m_MsTimeStamp > (m_StartLoadTick + 1000) Then

                        Select Case m_Baud

                            Case IxbedorPacket.BAUD_RATE_1000.Baud2000K

                                m_Load = CInt(m_BitCount * 100 \ CANWrapper.enumBaud.BAUD_2000k)

                            Case IxbedorPacket.BAUD_RATE_1000.Baud1000K

                                m_Load = CInt(m_BitCount * 100 \ CANWrapper.enumBaud.BAUD_1000k)

                            Case IxbedorPacket.BAUD_RATE_1000.Baud500K

                                m_Load = CInt(m_BitCount * 100 \ CANWrapper.enumBaud.BAUD_500k)

                            Case IxbedorPacket.BAUD_RATE_1000.Baud250K

                                m_Load = CInt(m_BitCount * 100 \ CANWrapper.enumBaud.BAUD_250k)

                            Case IxbedorPacket.BAUD_RATE_1000.Baud125K

                                m_Load = CInt(m_BitCount * 100 \ CANWrapper.enumBaud.BAUD_125k)

                        End Select

                        If m_Load > 100 Then
                            m_Load = 100
                        End If

                        m_BitCount = 0
                        m_StartLoadTick = m_MsTimeStamp

                    ElseIf m_MsTimeStamp < (m_StartLoadTick - 1000) Then

                        ' A timestamp more than a second before the window start discards the
                        ' window, and the next reply begins a new one.
                        m_StartLoadTick = 0

                    End If

                Case &HC1 'Received Msg' iFace Return to Real World Type

                    ' CAN frame. The low nibble of byte 1 is the DLC and bit 0x10 of byte 1 is the
                    ' receive flag. Bytes 2-5 hold the ID with flag bits: 29 extended, 31 remote,
                    ' and 30 remote for extended frames. Bytes 6-13 are copied as data in full,
                    ' whatever the DLC.
                    Dim iFaceCANMsg As New iFaceCANMsg

                    iFaceCANMsg.Data = New Byte(7) {}

                    ' The 0x1FFFFFFF mask keeps the 29 ID bits and drops the flag bits.
                    iFaceCANMsg.ID = BitConverter.ToUInt32(RxBytes, 2) And &H1FFFFFFF

                    ' Each frame adds an estimated bit count to m_BitCount: 54 for extended or 44
                    ' for standard, plus 8 per data byte and 3 more. A standard 8-byte frame
                    ' therefore adds 111.
                    If ((BitConverter.ToUInt32(RxBytes, 2) And &H20000000) >> 29) <> 0 Then
                        iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT
                        m_BitCount += 54

                    Else
                        iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_STD
                        m_BitCount += 44
                    End If

                    ' Remote bits are decoded only from firmware 1.7 on, where FirmwareByte is
                    ' 0x17. A standard frame needs only bit 31 set, while an extended frame needs
                    ' both bits 31 and 30.
                    If FirmwareByte >= &H17 Then
                        If (BitConverter.ToUInt32(RxBytes, 2) And &H80000000) >> 31 <> 0 Then
                            If iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT Then
                                If (BitConverter.ToUInt32(RxBytes, 2) And &H40000000) >> 30 Then
                                    iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT_RTR
                                End If
                            Else
                                iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_RTR
                            End If
                        End If
                    End If

                    iFaceCANMsg.DataLength = CByte(RxBytes(1) And &HF)
                    m_BitCount += iFaceCANMsg.DataLength * 8
                    System.Buffer.BlockCopy(RxBytes, 6, iFaceCANMsg.Data, 0, 8)

                    If (RxBytes(1) And &H10) <> 0 Then
                        iFaceCANMsg.Recieve = True
                    Else
                        iFaceCANMsg.Recieve = False
                    End If

                    m_BitCount += 3

                    ' Both calls receive the timestamp of the last status reply, not a time for
                    ' each frame.
                    Call CANProcessorMessages.RecvMsg(iFaceCANMsg, Me.m_MsTimeStamp)
                    RaiseEvent CANMessageRcvd(iFaceCANMsg, Me.m_MsTimeStamp)

                ' MRAM log chunk. The high nibble of byte 1 is the data byte count, with data from
                ' byte 2, and byte 1 equal to 255 ends the download. Data goes to TempData.Dat
                ' beside the executable, the file MakeCSVFromTempFile reads.
                Case &HDA

                    If DataFile Is Nothing Then
                        DataFile = New FileStream(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\TempData.Dat", FileMode.Create)
                    End If

                    If RxBytes(1) = 255 Then
                        DataFile.Close()
                        RaiseEvent MRAMLogDataDownloaded()
                        m_LargeTransaction = False
                        DataFile = Nothing
                        Exit Sub
                    End If

                    Dim BytesReceived As Integer = (RxBytes(1) And &HF0) >> 4
                    Dim Progress As Integer

                    m_DownloadedData += BytesReceived
                    DataFile.Write(RxBytes, 2, BytesReceived)

                    ' Progress is measured against 524,288 bytes, so 262,144 bytes gives 50. It is
                    ' capped at 100.
                    Progress = m_DownloadedData * 100 \ 524288
                    If Progress > 100 Then
                        Progress = 100
                    End If

                    RaiseEvent MRAMLogDataProgress(Progress)


                ' SD log chunk. Bytes 1-2 in little-endian order hold the byte count in the upper
                ' 12 bits and a packet number from 0 to 15 in the low 4 bits; 0xFFFF ends the
                ' download. For example, 0x4003 means 1024 data bytes from byte 3, packet 3.
                Case &HDB

                    If DataFile Is Nothing Then
                        DataFile = New FileStream(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\TempSDData.Dat", FileMode.Create)
                    End If

                    If BitConverter.ToUInt16(RxBytes, 1) = &HFFFF Then
                        DataFile.Close()
                        RaiseEvent SDLogDataDownloaded()
                        m_LargeTransaction = False
                        DataFile = Nothing
                        Exit Sub
                    End If

                    Dim BytesReceived As Integer = (BitConverter.ToUInt16(RxBytes, 1) And &HFFF0) >> 4
                    Dim PacketID As Integer = BitConverter.ToUInt16(RxBytes, 1) And &HF
                    Dim Progress As Integer
                    ' m_NextSDPacketID moves on only when the expected sequence number arrives, and
                    ' it wraps from 15 back to 0. It is reset by each 0xC2 heartbeat reply.
                    If m_NextSDPacketID = PacketID Then
                        m_NextSDPacketID += 1
                        If m_NextSDPacketID > 15 Then m_NextSDPacketID = 0
                    End If
                    m_DownloadedData += BytesReceived
                    DataFile.Write(RxBytes, 3, BytesReceived)

                    ' Every 10,240 bytes, which is 20 blocks of 512, a heartbeat is sent from this
                    ' thread. The count lands on exact multiples only when chunk sizes divide
                    ' 10,240, as with ten 1024-byte chunks.
                    If m_DownloadedData <> 0 AndAlso (m_DownloadedData Mod (512 * 20)) = 0 Then
                        SendCANHBT()
                    End If

                    RaiseEvent MRAMLogDataProgress(m_DownloadedData)

                ' Same layout as 0xDB, but written to TempSDAllData.Dat.
                Case &HDC

                    If DataFile Is Nothing Then
                        DataFile = New FileStream(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\TempSDAllData.Dat", FileMode.Create)
                    End If

                    If BitConverter.ToUInt16(RxBytes, 1) = &HFFFF Then
                        DataFile.Close()
                        RaiseEvent SDLogDataDownloadedAll()
                        ' After a full SD download ends, the large-transaction mode is turned off.
                        m_LargeTransaction = False
                        DataFile = Nothing
                    Else

                        Dim BytesReceived As Integer = (BitConverter.ToUInt16(RxBytes, 1) And &HFFF0) >> 4
                        Dim PacketID As Integer = BitConverter.ToUInt16(RxBytes, 1) And &HF
                        Dim Progress As Integer
                        If m_NextSDPacketID = PacketID Then
                            m_NextSDPacketID += 1
                            If m_NextSDPacketID > 15 Then m_NextSDPacketID = 0
                        End If
                        m_DownloadedData += BytesReceived
                        If (m_DownloadedData <> 0 AndAlso (m_DownloadedData Mod (512 * 20)) = 0) Then
                            SendCANHBT()
                        End If

                        DataFile.Write(RxBytes, 3, BytesReceived)
                        RaiseEvent MRAMLogDataProgress(m_DownloadedData)
                    End If
            End Select


        Catch ex As Exception
            'Ugly
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Next expected SD packet number, from 0 to 15.
    ''' </summary>
    Dim m_NextSDPacketID As Integer
    ''' <summary>
    ''' Splits TempData.Dat into CSV files under RAMLog, reading it as 32-byte records. A record
    ''' whose first 16-bit value is 65535 ends the conversion. One whose first value is 3599 closes
    ''' the current CSV, so the next record starts a new numbered file. Any other record becomes a
    ''' row.
    ''' </summary>
    Private Sub MakeCSVFromTempFile()

        Dim Line(31) As Byte
        Dim DataFile = New FileStream(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\TempData.Dat", FileMode.Open)
        Dim CSVFile As TextWriter = Nothing

        DataFile.Read(Line, 0, 32)

        While BitConverter.ToUInt16(Line, 0) <> 65535 AndAlso DataFile.Position <> DataFile.Length

            If CSVFile Is Nothing Then
                CSVFile = New StreamWriter(GetNextLogName)
                ' The header names a time column and twelve 16-bit values, matching the thirteen
                ' fields from CreateRAMLogLine.
                CSVFile.WriteLine("Time, Switch1, Switch2, VBatt1, VBatt2, Vbatt3, VMotor, TBatteries, TController, TPowerStage, MotorCurrent, Speed, Duty")
            End If

            If BitConverter.ToUInt16(Line, 0) = 3599 Then

                CSVFile.Close()
                CSVFile = Nothing

            Else

                CSVFile.WriteLine(CreateRAMLogLine(Line))

            End If

            DataFile.Read(Line, 0, 32)

        End While

        If CSVFile IsNot Nothing Then
            CSVFile.Close()
            CSVFile = Nothing
        End If

        If DataFile IsNot Nothing Then
            DataFile.Close()
            DataFile = Nothing
        End If


    End Sub

    Private Function CreateRAMLogLine(ByVal LineData() As Byte) As String

        Dim Line As String

        ' Bytes 2-5 hold milliseconds, written as seconds with three decimals, so 12345 becomes
        ' 12.345.
        Dim Time As Double = CType(BitConverter.ToUInt32(LineData, 2), Double) / 1000

        Line = Time.ToString("F3") + ","

        ' Then come twelve UInt16 values from bytes 6 to 29, separated by commas; the trailing
        ' comma is removed afterwards.
        For y = 0 To 11
            Line = Line + CStr(BitConverter.ToUInt16(LineData, (y * &H2) + 6)) + ","
        Next

        Line = Line.Substring(0, Line.Length - 1)

        Return Line

    End Function

    ''' <summary>
    ''' Finds the highest number in characters 3-6 of RAMLog file names containing Log, and adds
    ''' one. With Log0007.csv present, the result is Log0008.csv, and an empty folder gives
    ''' Log0001.csv. The folder is created if it is missing.
    ''' </summary>
    Private Function GetNextLogName() As String

        Dim Dir As New DirectoryInfo(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\RAMLog")
        Dim LogCount As Integer

        If Not Dir.Exists Then Dir.Create()

        For Each FI As FileInfo In Dir.GetFiles()
            If FI.Name.Contains("Log") Then
                Dim LogNum As Integer = Integer.Parse(FI.Name.Substring(3, 4))
                If LogNum > LogCount Then
                    LogCount = LogNum
                End If
            End If
        Next
        LogCount += 1
        Return Dir.FullName & "\Log" & LogCount.ToString("D4") & ".csv"

    End Function

    'Check for error
    Private Function CheckError(ByVal fStatus As FTDI.FT_STATUS) As Boolean

        ' Returns True on failure, meaning any status other than FT_OK.
        If fStatus = FTDI.FT_STATUS.FT_OK Then
            Return False
        Else
            Return True
        End If

    End Function

    'CAN Analyser To CAN iFace
    Public Function FromIxbedorCANtoIFace(ByVal AnalyserMsg As IxbedorCAN.CANAnalyserMsg) As iFaceCANMsg

        ' Maps only the extended or standard type; CANAnalyserMsg cannot express a remote frame.
        ' The Data array is shared, not copied.
        Dim iFaceCANMsg As New iFaceCANMsg

        iFaceCANMsg.ID = AnalyserMsg.ID
        If AnalyserMsg.IsEID Then
            iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_EXT
        Else
            iFaceCANMsg.MsgType = iFaceCANMsgType.IFACE_CAN_MSG_STD
        End If

        iFaceCANMsg.DataLength = CByte(AnalyserMsg.DataLen)
        iFaceCANMsg.Data = AnalyserMsg.Data

        Return iFaceCANMsg

    End Function

#Region "IDisposable Support"

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)

        GC.SuppressFinalize(Me)

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Disposing calls Release, which closes the port and stops the threads.
        If Not m_Disposed Then
            If disposing Then
                Release()
            End If
        End If

        ' Set after the first call, so later calls skip Release.
        m_Disposed = True

    End Sub

#End Region

End Class
