' Provides one shared front end over a CAN analyser. Instance returns a single CANWrapper, and
' that object keeps the current analyser in m_CANProcRef. Connect, ConnectRemoteiFace,
' UpgradeFirmware and RecoverFirmware set it, and Disconnect or an analyser disconnect clears it.
' While an IxbedorCAN is held, its events go to private relay methods that re-raise them as this
' class's own events, so listeners subscribe once to the wrapper and keep that subscription across
' reconnects. Status properties read through to the IxbedorCAN or return fixed defaults, and
' commands are forwarded only when an IxbedorCAN is held.
Imports System.Reflection
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Windows.Forms

Imports ZalviRio
Imports ZalviRio.ProjectFileRepresentations

Public Class CANWrapper
    ''' <summary>
    ''' The one shared instance, created lazily by Instance and never replaced once set.
    ''' </summary>
    Private Shared m_oCANWrapperInstance As CANWrapper
    ''' <summary>
    ''' Lock object used only to serialise the first creation of the shared instance.
    ''' </summary>
    Private Shared m_oCANWrapperLock As New Object
    ''' <summary>
    ''' The last rate passed to Connect, in bits/s, recorded whether or not a connection followed.
    ''' </summary>
    Private m_BaudRate As Integer

    ''' <summary>
    ''' The CAN bus rates, in bits/s, that Connect accepts.
    ''' </summary>
    Public Enum enumBaud
        BAUD_2000k = 2000000
        BAUD_1000k = 1000000
        BAUD_500k = 500000
        BAUD_250k = 250000
        BAUD_125k = 125000
    End Enum

    Public Shared Function Instance() As CANWrapper

        ' Double-checked creation: the outer test skips the lock once the instance exists. The
        ' inner test stops a second thread, which also saw Nothing before taking the lock, from
        ' creating another object.
        If m_oCANWrapperInstance Is Nothing Then
            SyncLock m_oCANWrapperLock
                If m_oCANWrapperInstance Is Nothing Then
                    m_oCANWrapperInstance = New CANWrapper()
                End If
            End SyncLock
        End If
        Return m_oCANWrapperInstance

    End Function

    ''' <summary>
    ''' Protected, so code outside the class and its subclasses cannot create further wrappers and
    ''' has to go through Instance.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public ReadOnly Property BaudRate As Integer
        Get
            Return m_BaudRate
        End Get
    End Property

    ''' <summary>
    ''' The current analyser, typed as Object, with Nothing meaning not connected; every property
    ''' and command checks its runtime type before casting.
    ''' </summary>
    Private m_CANProcRef As Object

    Public ReadOnly Property TxErr As Integer
        Get
            If Not m_CANProcRef Is Nothing Then
                ' An exact type comparison, so a subclass of IxbedorCAN falls to the Else
                ' branch here, unlike the TypeOf checks in the methods below.
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).TxErr
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property RxErr As Integer
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).RxErr
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property RxLost As UInt32
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    ' RxLost reports the analyser's CheckSumErrors count; there is no separate
                    ' lost-frame counter behind it.
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).CheckSumErrors
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Get
    End Property


    ''' <summary>
    ''' Nothing connected reports "None". A non-IxbedorCAN object reports "PCAN".
    ''' </summary>
    Public ReadOnly Property DeviceName As String
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).Name
                Else
                    Return "PCAN"
                End If
            Else
                Return "None"
            End If
        End Get
    End Property

    Public ReadOnly Property Firmware As String
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).Firmware
                Else
                    Return "0.0"
                End If
            Else
                Return "0.0"
            End If
        End Get
    End Property

    Public ReadOnly Property UpTime As String
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).UpTime
                Else
                    Return "00:00:00"
                End If
            Else
                Return "00:00:00"
            End If
        End Get
    End Property

    ''' <summary>
    ''' A non-IxbedorCAN object is always treated as alive. Nothing connected is not alive.
    ''' </summary>
    Public ReadOnly Property AnalyserAlive As Boolean
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).AnalyserAlive
                Else
                    Return True
                End If
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property BusLoad As Integer
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).BusLoad
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property DeviceType As enumDeviceType
        Get
            ' NONE means nothing is held, while UNKNOWN_OTHER_DEVICE means an object other than an
            ' exact IxbedorCAN is held.
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).DeviceType
                Else
                    Return enumDeviceType.UNKNOWN_OTHER_DEVICE
                End If
            Else
                Return enumDeviceType.NONE
            End If
        End Get
    End Property

    Public ReadOnly Property CANReceiveQueueLength As Integer
        Get
            If Not m_CANProcRef Is Nothing Then
                If m_CANProcRef.[GetType]() = GetType(IxbedorCAN) Then
                    Return (DirectCast(m_CANProcRef, IxbedorCAN)).CANReceiveQueueLength
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' The message object and timestamp arrive from IxbedorCAN through NewCANRelay and are passed
    ''' on unchanged.
    ''' </summary>
    Public Event CANMessageRcvd(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
    Public Event CANConnected()
    Public Event CANDisconnected()
    Public Event CANFWUpgrade(ByVal Progress As Integer)
    Public Event MRAMLogDataDownloaded()
    Public Event MRAMDownloadProgress(ByVal Progress As Integer)
    Public Event SDLogDataDownloaded()
    Public Event SDLogDataDownloadedAll()


    ''' <summary>
    ''' Populates a list containing all available communication channels
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EnumerateDevices() As String()
        Try
            ' Stays Nothing when no device is found, so callers get Nothing rather than an empty
            ' array both for no devices and for an error.
            Dim tmpRetDevices As String() = Nothing
            Dim AvailableItems As Integer = 0
            Dim CumulativeIncludedItems As Integer = 0

            '1.Enumerate IxbedorCAN devices
            Dim CAN As New IxbedorCAN()
            ' A temporary IxbedorCAN used only for enumeration; it is not stored in m_CANProcRef
            ' and does not affect the current connection.
            Dim tmpIxbedorCANDevice As String() = CAN.EnumerateDevices()
            If Not tmpIxbedorCANDevice Is Nothing Then
                AvailableItems += tmpIxbedorCANDevice.Length
            End If

            'CopyArray contents into single array
            If AvailableItems <> 0 Then
                ' A VB array bound is the highest index, so three devices give New String(2) with
                ' slots 0 to 2, exactly AvailableItems entries.
                tmpRetDevices = New String(AvailableItems - 1) {}

                '1.IxbedorCAN devices
                If Not tmpIxbedorCANDevice Is Nothing Then
                    ' CumulativeIncludedItems is the write offset. Further device sources
                    ' would be appended after the IxbedorCAN entries using it.
                    Array.Copy(tmpIxbedorCANDevice, 0, tmpRetDevices, CumulativeIncludedItems, tmpIxbedorCANDevice.Length)
                    CumulativeIncludedItems += tmpIxbedorCANDevice.Length
                End If
            End If
            Return tmpRetDevices
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            ' The error is logged and also shown to the user here, so the caller only sees a
            ' Nothing result.
            MessageBox.Show("An error occured whilst looking for CAN analysers", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    Public Function Connect(ByVal ConnectString As String, ByVal BaudRate As Integer) As Boolean
        ' Stored before the connect string is checked, so BaudRate reports the requested value
        ' even if no analyser is opened.
        m_BaudRate = BaudRate
        ' Case-insensitive, so "IXBEDOR" and "Ixbedor" both match. Any other string leaves
        ' m_CANProcRef as it was and raises no event.
        If (ConnectString.ToLower().Contains("ixbedor")) Then
            Dim iFace As New IxbedorCAN()
            'Connect settings hardwired
            Select Case BaudRate
                ' The Integer is compared with the enumBaud values, so 250000 selects Baud250K. An
                ' unlisted rate such as 800000 falls to Case Else and opens at 1 Mbit/s, while the
                ' BaudRate property still reports 800000.
                Case enumBaud.BAUD_2000k
                    iFace.Connect(ConnectString, IxbedorPacket.BAUD_RATE_1000.Baud2000K) 'Set 2mbps baudrate 
                Case enumBaud.BAUD_1000k
                    iFace.Connect(ConnectString, IxbedorPacket.BAUD_RATE_1000.Baud1000K) 'Set 1mbps baudrate 
                Case enumBaud.BAUD_500k
                    iFace.Connect(ConnectString, IxbedorPacket.BAUD_RATE_1000.Baud500K) 'Set 500kps baudrate 
                Case enumBaud.BAUD_250k
                    iFace.Connect(ConnectString, IxbedorPacket.BAUD_RATE_1000.Baud250K) 'Set 250kps baudrate
                Case enumBaud.BAUD_125k
                    iFace.Connect(ConnectString, IxbedorPacket.BAUD_RATE_1000.Baud125K) 'Set 125kps baudrate 
                Case Else
                    iFace.Connect(ConnectString, IxbedorPacket.BAUD_RATE_1000.Baud1000K) 'set 1mbps baudrate
            End Select

            ' The relays are attached before the object is published in m_CANProcRef and
            ' CANConnected is raised, so analyser events reach wrapper subscribers from then on.
            AddHandler iFace.CANMessageRcvd, AddressOf NewCANRelay
            AddHandler iFace.CANAnalyserDisconnected, AddressOf CANDisconnectedRelay
            AddHandler iFace.CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
            AddHandler iFace.MRAMLogDataDownloaded, AddressOf MRAMLoggerDownloadedRelay
            AddHandler iFace.MRAMLogDataProgress, AddressOf MRAMloggerDataProgressRelay
            AddHandler iFace.SDLogDataDownloaded, AddressOf SDLogDataDownloadedRelay
            AddHandler iFace.SDLogDataDownloadedAll, AddressOf SDLogDataDownloadedAllRelay

            m_CANProcRef = iFace
            RaiseEvent CANConnected()

        End If
        ' Every path returns False, so the CANConnected event is the only sign from this method
        ' that a connection was made.
        Return False
    End Function

    ''' <summary>
    ''' Opens an IxbedorCAN in remote mode with no device string or rate. It is named so that
    ''' DeviceName reports "Remote Connection", and m_BaudRate is left as it was.
    ''' </summary>
    Public Sub ConnectRemoteiFace()
        Dim iFace As New IxbedorCAN()
        iFace.Name = "Remote Connection"
        AddHandler iFace.CANMessageRcvd, AddressOf NewCANRelay
        AddHandler iFace.CANAnalyserDisconnected, AddressOf CANDisconnectedRelay
        AddHandler iFace.CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
        AddHandler iFace.MRAMLogDataDownloaded, AddressOf MRAMLoggerDownloadedRelay
        AddHandler iFace.MRAMLogDataProgress, AddressOf MRAMloggerDataProgressRelay
        AddHandler iFace.SDLogDataDownloaded, AddressOf SDLogDataDownloadedRelay
        AddHandler iFace.SDLogDataDownloadedAll, AddressOf SDLogDataDownloadedAllRelay
        ' Handlers are already attached here, so events raised while ConnectRemoteMode runs are
        ' relayed.
        iFace.ConnectRemoteMode()
        m_CANProcRef = iFace
        RaiseEvent CANConnected()
    End Sub

    Public Function Disconnect() As Boolean
        Try
            ' TypeOf also accepts subclasses of IxbedorCAN, unlike the exact type test used by the
            ' status properties.
            If TypeOf (m_CANProcRef) Is IxbedorCAN Then
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).CANMessageRcvd, AddressOf NewCANRelay
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).MRAMLogDataDownloaded, AddressOf MRAMLoggerDownloadedRelay
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).MRAMLogDataProgress, AddressOf MRAMloggerDataProgressRelay
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).SDLogDataDownloaded, AddressOf SDLogDataDownloadedRelay
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).SDLogDataDownloadedAll, AddressOf SDLogDataDownloadedAllRelay
                ' Set mode = disconnected, don't just drop connection
                ' This ensures that the Embedded Firmware deltes any messages
                ' that have been inserted into the CAN fifo by the ShiftERD application
                DirectCast(m_CANProcRef, IxbedorCAN).DisconnectRemoteMode()
                ' The reference is cleared whatever Release returns. If Release throws, the clear
                ' is skipped and the Catch returns False with the object still held.
                Dim RetVal As Boolean = (DirectCast(m_CANProcRef, IxbedorCAN)).Release()
                m_CANProcRef = Nothing
                Return RetVal
            End If
            ' With nothing held, or an object of another type, nothing changes and the result is
            ' False.
            Return False
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    Public Function UpgradeFirmware(ByVal DevString As String, ByVal FirmWareFile As String) As Boolean
        Try
            ' With no analyser connected, a fresh IxbedorCAN is created for the upgrade and
            ' stays in m_CANProcRef afterwards. DeviceName then reports its Name, and a later
            ' Disconnect releases it.
            If m_CANProcRef Is Nothing Then
                m_CANProcRef = New IxbedorCAN()
            End If

            If TypeOf (m_CANProcRef) Is IxbedorCAN Then
                ' The progress relay is attached only around FwUpgrade and removed once it
                ' returns, so listeners see CANFWUpgrade progress for this upgrade.
                AddHandler DirectCast(m_CANProcRef, IxbedorCAN).CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
                Dim RetVal As Boolean = (DirectCast(m_CANProcRef, IxbedorCAN)).FwUpgrade(DevString, FirmWareFile)
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
                Return RetVal
            End If
            Return False
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

    Public Function RecoverFirmware(ByVal DevString As String, ByVal FirmWareFile As String) As Boolean
        Try
            ' Same as UpgradeFirmware: an unconnected wrapper keeps the IxbedorCAN created
            ' here.
            If m_CANProcRef Is Nothing Then
                m_CANProcRef = New IxbedorCAN()
            End If

            If TypeOf (m_CANProcRef) Is IxbedorCAN Then
                AddHandler DirectCast(m_CANProcRef, IxbedorCAN).CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
                ' Same handler bracketing as UpgradeFirmware, but calls FwRecovery with the same
                ' device string and file arguments.
                Dim RetVal As Boolean = (DirectCast(m_CANProcRef, IxbedorCAN)).FwRecovery(DevString, FirmWareFile)
                RemoveHandler DirectCast(m_CANProcRef, IxbedorCAN).CANAnalyserFWUpgrade, AddressOf CANFWUpgradeRelay
                Return RetVal
            End If
            Return False
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

    Public Function Unsubscribe() As Boolean
        Try
            'Remove any handling of received messages
            CANMessageRcvdEvent = Nothing
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The parameter order differs from SendCANMsgToCANAnalyser, which takes DLC, Interval and
    ''' IsExt before Data, so the arguments are reordered in the call. Delete defaults to False.
    ''' </summary>
    Public Function SendCANMsg(ByVal ID As Integer, ByVal Data As Byte(), ByVal DLC As Integer, ByVal Interval As Integer, ByVal IsExt As Boolean, Optional ByVal Delete As Boolean = False) As Boolean
        If m_CANProcRef Is Nothing Then
            Return False
        ElseIf TypeOf (m_CANProcRef) Is IxbedorCAN Then
            Return (DirectCast(m_CANProcRef, IxbedorCAN)).SendCANMsgToCANAnalyser(ID, DLC, Interval, IsExt, Data, Delete)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Re-raises each analyser message to wrapper subscribers. Exceptions thrown by those
    ''' subscribers are logged here and do not propagate back into IxbedorCAN.
    ''' </summary>
    Private Sub NewCANRelay(ByVal CANMsg As iFaceCANMsg, ByVal CANtime As UInt32)
        Try
            'Then pass on the message from the analyser
            RaiseEvent CANMessageRcvd(CANMsg, CANtime)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Subscribers are told first, while m_CANProcRef still holds the analyser, so properties read
    ''' inside CANDisconnected handlers still report that device. After Release the wrapper returns
    ''' to its unconnected defaults.
    ''' </summary>
    Private Sub CANDisconnectedRelay()
        Try
            RaiseEvent CANDisconnected()
            'Release it properly
            If TypeOf m_CANProcRef Is IxbedorCAN Then
                DirectCast(m_CANProcRef, IxbedorCAN).Release()
                m_CANProcRef = Nothing
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the analyser's progress value through unchanged, both for a connected analyser and
    ''' during UpgradeFirmware or RecoverFirmware.
    ''' </summary>
    Private Sub CANFWUpgradeRelay(ByVal Progress As Integer)
        Try
            RaiseEvent CANFWUpgrade(Progress)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Like the other relays, exceptions from subscribers are logged so they do not reach the
    ''' analyser's event source.
    ''' </summary>
    Private Sub MRAMLoggerDownloadedRelay()
        Try
            RaiseEvent MRAMLogDataDownloaded()
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try

    End Sub

    Private Sub SDLogDataDownloadedRelay()
        Try
            RaiseEvent SDLogDataDownloaded()
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Separate from SDLogDataDownloaded, so subscribers can tell a single-log completion from a
    ''' download of all logs.
    ''' </summary>
    Private Sub SDLogDataDownloadedAllRelay()
        Try
            RaiseEvent SDLogDataDownloadedAll()
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The progress value is forwarded as MRAMDownloadProgress without scaling or range checks.
    ''' </summary>
    Private Sub MRAMloggerDataProgressRelay(ByVal Data As Integer)
        Try
            RaiseEvent MRAMDownloadProgress(Data)
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' False is returned both when no IxbedorCAN is held and when Reset itself returns False, so
    ''' callers cannot tell the two apart.
    ''' </summary>
    Public Function ResetCAN() As Boolean
        If TypeOf (m_CANProcRef) Is IxbedorCAN Then
            Return (DirectCast(m_CANProcRef, IxbedorCAN)).Reset()
        End If
        Return False
    End Function

    ''' <summary>
    ''' This and the following commands do nothing when no IxbedorCAN is connected, and give no
    ''' indication of that.
    ''' </summary>
    Public Sub DownLoadData()
        If TypeOf (m_CANProcRef) Is IxbedorCAN Then
            DirectCast(m_CANProcRef, IxbedorCAN).DownloadData()
        End If
    End Sub

    Public Sub EraseData()
        If TypeOf (m_CANProcRef) Is IxbedorCAN Then
            DirectCast(m_CANProcRef, IxbedorCAN).EraseData()
        End If
    End Sub

    ''' <summary>
    ''' LogNum is passed through unchecked, and any range rule is left to IxbedorCAN.DownloadSingle.
    ''' </summary>
    Public Sub DownloadSingle(ByVal LogNum As Integer)
        If TypeOf (m_CANProcRef) Is IxbedorCAN Then
            DirectCast(m_CANProcRef, IxbedorCAN).DownloadSingle(LogNum)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the cancel request to the analyser. Whether a running download stops, and which
    ''' events follow, is decided by IxbedorCAN.
    ''' </summary>
    Public Sub Cancel()
        If TypeOf (m_CANProcRef) Is IxbedorCAN Then
            DirectCast(m_CANProcRef, IxbedorCAN).Cancel()
        End If
    End Sub

    ''' <summary>
    ''' Passes the busy flag straight to the analyser. With no IxbedorCAN held, the call does
    ''' nothing.
    ''' </summary>
    Public Sub GUIBusy(ByVal Busy As Boolean)
        If TypeOf (m_CANProcRef) Is IxbedorCAN Then
            DirectCast(m_CANProcRef, IxbedorCAN).GUIBusy(Busy)
        End If
    End Sub

End Class
