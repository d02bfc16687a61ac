Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports ZalviRio

''' <summary>
''' Links two running copies of the program over the local network, one serving and one viewing, and
''' carries length-framed, checksummed packets between them over TCP. A serving copy, once enabled
''' through the dialog, broadcasts its name and IPv4 addresses over UDP each second and waits for
''' connect requests. A viewing copy listens for those broadcasts to list devices, broadcasts a
''' request naming one, and opens a TCP listener on its local address that shares the device's first
''' three octets. The serving copy answers a matching request by connecting to that listener. From
''' then on SendClientData and Server_DataReceived make up its side, and SendServerData and
''' Client_DataReceived the viewing side. The UDP listeners and the TCP listener each run on a
''' background thread steered by a Boolean flag that the thread clears as it ends, the serving
''' copy's reader runs on one more, and the single shared instance comes from Instance.
''' </summary>
Public Class RemoteConnection
    Implements IDisposable

    ''' <summary>
    ''' Every TCP packet starts with these two bytes, then one length byte, the payload and one XOR
    ''' checksum byte; both readers look for this pair to find where packets begin.
    ''' </summary>
    Private Const TCP_PACKET_START_BYTE_1 As Byte = 170
    Private Const TCP_PACKET_START_BYTE_2 As Byte = 187

    ''' <summary>
    ''' The send clients are made lazily on first use and kept until Dispose; the listen clients are
    ''' made by their listener threads and closed to stop those threads.
    ''' </summary>
    Private m_oUDPClient_BroadcastDeviceSend As UdpClient
    Private m_oUDPClient_ConnectionSend As UdpClient
    Private m_oUDPClient_BroadcastListen As UdpClient
    Private m_oUDPClient_ConnectionListen As UdpClient

    ''' <summary>
    ''' Replaced by a new TcpClient on each connect try in DoWork_UDPListen_Connection, and set to
    ''' Nothing when SendClientData fails or on Dispose.
    ''' </summary>
    Private m_oTCPClient As TcpClient = New TcpClient
    Private m_oTCPClientNetworkStream As NetworkStream

    ''' <summary>
    ''' Fires every second while serving mode is enabled, each time broadcasting this copy's name
    ''' and addresses.
    ''' </summary>
    Private WithEvents m_oUDPBraodcastDeviceMessageTimer As Timers.Timer

    Private m_oUDPListenThread_BroadcastDevice As Threading.Thread
    Private m_oUDPListenThread_Connection As Threading.Thread
    Private m_oTCPServerThread As Threading.Thread
    ''' <summary>
    ''' Each flag keeps its thread's loop running; the Enable methods and SetupTCPServer set them,
    ''' and each thread sets its own flag back to False on exit, even after a failure, so it can be
    ''' started again.
    ''' </summary>
    Private m_bEnableThread_BroadcastListen As Boolean = False
    Private m_bEnableThread_ConnectionListen As Boolean = False
    Private m_bEnableThread_TCPServer As Boolean = False

    Private Const m_sConnectionType As String = "Remote iFace Connection"
    ''' <summary>
    ''' Target address for both UDP send clients, read from the settings once when the instance is
    ''' built.
    ''' </summary>
    Private ReadOnly m_sUDPBroadcastAddress As String = My.Settings.UDPBroadcastAddress
    ''' <summary>
    ''' Ports 8000 and 8001 carry the UDP device broadcasts and connect requests; 8003 is the TCP
    ''' port the viewing copy listens on and the serving copy connects to.
    ''' </summary>
    Private Const m_iUDPPort_BroadcastDevice As Integer = 8000
    Private Const m_iUDPPort_Connection As Integer = 8001
    Private Const m_iTCPConnectionPort As Integer = 8003
    Private WithEvents m_oRemoteConnectionEnable As RemoteConnectionEnable

    ''' <summary>
    ''' The name this copy announces and answers to; a connect request is acted on only when its
    ''' first field equals it exactly.
    ''' </summary>
    Private m_sClientConnectionName As String = ""

    ''' <summary>
    ''' Devices heard on the broadcast port, one per connection name; filled by the broadcast
    ''' listener thread and copied out by GetRemoteDevices, both locking on the list itself.
    ''' </summary>
    Private m_lstRemoteModeDevices As New List(Of RemoteDevice)

    ''' <summary>
    ''' Lazily built single instance; the lock object below guards its creation.
    ''' </summary>
    Private Shared m_oRemoteConnectionInstance As RemoteConnection
    Private Shared m_oRemoteConnectionLock As New Object

    ''' <summary>
    ''' Payload of each valid packet the serving copy sends with SendClientData, raised on the TCP
    ''' server thread, so handlers run on that background thread.
    ''' </summary>
    Public Event Client_DataReceived(ByVal oData() As Byte, ByVal iDataLength As Integer)
    ' What the viewing copy sends to the analyser, read by the serving copy from its TCP client.
    Public Event Server_DataReceived(ByVal oData() As Byte, ByVal iDataLength As Integer)


    ''' <summary>
    ''' Double-checked locking: the outer test skips the lock once the instance exists, and the
    ''' inner test stops two threads that both passed the outer test from each building one.
    ''' </summary>
    Public Shared Function Instance() As RemoteConnection

        If m_oRemoteConnectionInstance Is Nothing Then
            SyncLock (m_oRemoteConnectionLock)
                If m_oRemoteConnectionInstance Is Nothing Then
                    m_oRemoteConnectionInstance = New RemoteConnection
                End If
            End SyncLock
        End If

        Return m_oRemoteConnectionInstance
    End Function

    ''' <summary>
    ''' Protected so outside code goes through Instance. The timer starts disabled, and the
    ''' connection name comes from settings, falling back to the host name when none is saved.
    ''' </summary>
    Protected Sub New()
        m_oUDPBraodcastDeviceMessageTimer = New Timers.Timer
        m_oUDPBraodcastDeviceMessageTimer.Interval = 1000
        m_oUDPBraodcastDeviceMessageTimer.Enabled = False

        m_sClientConnectionName = My.Settings.RemoteConnectionName
        If m_sClientConnectionName = "" Then
            m_sClientConnectionName = Dns.GetHostName
        End If
    End Sub

    ''' <summary>
    ''' Shows the enable dialog modally with the current name; the ModeEnabled handler below closes
    ''' it and acts on the choice.
    ''' </summary>
    Public Sub ShowEnableForm()
        m_oRemoteConnectionEnable = New RemoteConnectionEnable(m_sClientConnectionName)
        m_oRemoteConnectionEnable.ShowDialog()
    End Sub

    ''' <summary>
    ''' Enabling saves the chosen name before the timer starts, so the first broadcast already
    ''' carries it, and starts listening for connect requests; disabling stops both. Disabling waits
    ''' in the listener's Join, so this handler returns only after the connection port is free.
    ''' </summary>
    Private Sub m_oRemoteConnectionEnable_ModeEnabled(ByVal sConnectionName As String, ByVal bEnabled As Boolean) Handles m_oRemoteConnectionEnable.ModeEnabled
        If bEnabled = True Then
            m_sClientConnectionName = sConnectionName
            My.Settings.RemoteConnectionName = m_sClientConnectionName
            My.Settings.Save()

            m_oUDPBraodcastDeviceMessageTimer.Enabled = True
        Else
            m_oUDPBraodcastDeviceMessageTimer.Enabled = False
        End If

        EnableConnectionRequestListening(bEnabled)

        m_oRemoteConnectionEnable.Close()
        m_oRemoteConnectionEnable = Nothing
    End Sub

    ''' <summary>
    ''' A repeated enable is ignored while the thread runs; disabling blocks in Join until the
    ''' thread has ended and cleared the device list.
    ''' </summary>
    Public Sub EnableBroadcastDeviceListening(ByVal bEnable As Boolean)

        If bEnable Then
            If Not m_bEnableThread_BroadcastListen Then
                ' Set before Start so the new thread's loop sees True on its first check.
                m_bEnableThread_BroadcastListen = True
                m_oUDPListenThread_BroadcastDevice = New Threading.Thread(AddressOf DoWork_UDPListen_BroadCastDevice)
                ' Background threads, so a listener blocked in Receive doesn't keep the process
                ' running at exit.
                m_oUDPListenThread_BroadcastDevice.IsBackground = True
                m_oUDPListenThread_BroadcastDevice.Start()
            End If

        Else
            'Device Broadcast Thread Listener - Disable: closing its client ends a waiting Receive, so the thread ends and frees the port
            m_bEnableThread_BroadcastListen = False
            If m_oUDPClient_BroadcastListen IsNot Nothing Then m_oUDPClient_BroadcastListen.Close()
            If m_oUDPListenThread_BroadcastDevice IsNot Nothing Then m_oUDPListenThread_BroadcastDevice.Join()
        End If

    End Sub

    Public Sub EnableConnectionRequestListening(ByVal bEnable As Boolean)

        If bEnable Then
            'Device Connection Thread Listener - Enable
            If Not m_bEnableThread_ConnectionListen Then
                ' Set before Start so the new thread's loop sees True on its first check.
                m_bEnableThread_ConnectionListen = True
                m_oUDPListenThread_Connection = New Threading.Thread(AddressOf DoWork_UDPListen_Connection)
                m_oUDPListenThread_Connection.IsBackground = True
                m_oUDPListenThread_Connection.Start()
            End If

        Else
            'Device Connection Thread Listener - Disable: closing its client ends a waiting Receive, so the thread ends and frees the port
            m_bEnableThread_ConnectionListen = False
            If m_oUDPClient_ConnectionListen IsNot Nothing Then m_oUDPClient_ConnectionListen.Close()
            If m_oUDPListenThread_Connection IsNot Nothing Then m_oUDPListenThread_Connection.Join()
        End If


    End Sub

    Private Sub DoWork_UDPListen_BroadCastDevice()
        Try

            ' Binding the port throws if another socket holds it; the outer Catch logs that and
            ' the flag is reset at the end, so enabling can be tried again.
            Dim oUDPClient As New UdpClient(m_iUDPPort_BroadcastDevice)
            m_oUDPClient_BroadcastListen = oUDPClient
            Dim oIPEndPoint As New IPEndPoint(IPAddress.Any, m_iUDPPort_BroadcastDevice)

            While m_bEnableThread_BroadcastListen

                Dim oBuf() As Byte = Nothing

                Try
                    ' Receive fills oIPEndPoint with the sender. When the client is closed to
                    ' disable listening it throws, oBuf stays Nothing and the loop ends on the
                    ' flag, which is already False.
                    oBuf = oUDPClient.Receive(oIPEndPoint)
                Catch ex As Exception

                End Try

                If oBuf Is Nothing = False Then
                    ' A broadcast reads type:name:address, as SendUDPDeviceBroadcastMessage builds
                    ' it. Exactly three fields are needed, so a name containing a colon, such as
                    ' a:b, gives four fields and the message is ignored.
                    Dim sMessage() As String = System.Text.Encoding.ASCII.GetString(oBuf).Split(":")

                    If sMessage.GetUpperBound(0) = 2 Then
                        Dim sConnectionType As String = sMessage(0)
                        Dim sConnectionName As String = sMessage(1)
                        Dim sIPAddress As String = sMessage(2)

                        ' The first broadcast heard for a name fixes its address and type; later
                        ' ones with that name, even from another address, are ignored. The type
                        ' text isn't checked.
                        Dim oExistingDevice As RemoteDevice = m_lstRemoteModeDevices.FirstOrDefault(Function(d) d.ConnectionName = sConnectionName)

                        'We only want to get unique connection names from endpoint
                        If oExistingDevice Is Nothing Then
                            Dim oNewDevice As New RemoteDevice
                            oNewDevice.ConnectionType = sConnectionType
                            oNewDevice.ConnectionName = sConnectionName
                            oNewDevice.IPAddress = sIPAddress

                            SyncLock m_lstRemoteModeDevices
                                m_lstRemoteModeDevices.Add(oNewDevice)
                            End SyncLock
                        End If
                    End If
                End If

            End While

            oUDPClient.Close()

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

        ' Devices are forgotten once listening stops, so GetRemoteDevices returns an empty list
        ' until broadcasts are heard again.
        SyncLock m_lstRemoteModeDevices
            m_lstRemoteModeDevices.Clear()
        End SyncLock

        m_bEnableThread_BroadcastListen = False
    End Sub

    Private Sub DoWork_UDPListen_Connection()
        Try

            Dim oUDPClient As New UdpClient(m_iUDPPort_Connection)
            m_oUDPClient_ConnectionListen = oUDPClient
            Dim oIPEndPoint As New IPEndPoint(IPAddress.Any, m_iUDPPort_Connection)

            While m_bEnableThread_ConnectionListen
                Dim oBuf() As Byte = Nothing

                Try
                    oBuf = oUDPClient.Receive(oIPEndPoint)
                Catch ex As Exception

                End Try

                If oBuf Is Nothing = False Then
                    ' A connect request reads targetName:targetAddress:requesterAddress, as
                    ' SendUDPConnectRequestMessage builds it; the middle field isn't used here.
                    Dim sMessage() As String = System.Text.Encoding.ASCII.GetString(oBuf).Split(":")

                    If sMessage.GetUpperBound(0) = 2 Then
                        Dim sConnectionName As String = sMessage(0)
                        Dim sConnectionIPAddress As String = sMessage(1)
                        Dim sClientIPAddress As String = sMessage(2)
                        Dim oClientIPAddress As IPAddress = Nothing

                        'It is directed at me and came from the address it names, let's setup a TCP connection
                        If sConnectionName = m_sClientConnectionName AndAlso IPAddress.TryParse(sClientIPAddress, oClientIPAddress) AndAlso oClientIPAddress.Equals(oIPEndPoint.Address) Then
                            ' Windows retries a refused connect for about a second; Linux refuses at once, maybe before the requester listens.
                            For iTry As Integer = 1 To 10
                                ' Up to ten tries 100 ms apart. The When filter lets tries one to
                                ' nine sleep and retry, and the tenth failure falls to the next
                                ' Catch, which logs it and goes back to waiting for requests
                                ' without touching the stream.
                                Try
                                    ' Each try builds a new TcpClient and stores it in the field,
                                    ' so m_oTCPClient ends up holding the connected one.
                                    m_oTCPClient = New TcpClient
                                    m_oTCPClient.Connect(sClientIPAddress, m_iTCPConnectionPort)
                                    Exit For
                                Catch ex As SocketException When iTry < 10
                                    Threading.Thread.Sleep(100)
                                Catch ex As SocketException
                                    'The requester took no connection: keep listening for the next request
                                    DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
                                    Continue While
                                End Try
                            Next
                            ' Reached only after a successful connect, since the last failure
                            ' leaves through Continue While.
                            m_oTCPClientNetworkStream = m_oTCPClient.GetStream
                            RemoteiFaceClientMode = True
                            ' The read thread gets this stream through a local, so a later request
                            ' that replaces m_oTCPClientNetworkStream doesn't change which stream
                            ' a running reader reads.
                            Dim oStream As NetworkStream = m_oTCPClientNetworkStream
                            Dim oReadThread As New Threading.Thread(Sub() DoWork_TCPClientRead(oStream))
                            oReadThread.IsBackground = True
                            oReadThread.Start()
                        End If
                    End If
                End If
            End While

            oUDPClient.Close()

        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

        m_bEnableThread_ConnectionListen = False
    End Sub

    ''' <summary>
    ''' Returns copies made under the lock, so callers can iterate while the listener keeps adding.
    ''' Each copy's type is set to this class's own connection type rather than the received text.
    ''' </summary>
    Public Function GetRemoteDevices() As List(Of RemoteDevice)
        Dim oRemoteDevices As New List(Of RemoteDevice)

        SyncLock m_lstRemoteModeDevices
            For Each oLocalDevice As RemoteDevice In m_lstRemoteModeDevices
                Dim oRemoteDevice As New RemoteDevice
                oRemoteDevice.ConnectionType = m_sConnectionType
                oRemoteDevice.ConnectionName = oLocalDevice.ConnectionName
                oRemoteDevice.IPAddress = oLocalDevice.IPAddress
                oRemoteDevices.Add(oRemoteDevice)
            Next
        End SyncLock

        Return oRemoteDevices
    End Function

    Private Sub m_oUDPBraodcastDeviceMessageTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_oUDPBraodcastDeviceMessageTimer.Elapsed
        'Send broadcast
        SendUDPDeviceBroadcastMessage()
    End Sub

    ''' <summary>
    ''' Sends one broadcast per local address whose text has at least three dots: IPv4 addresses do
    ''' and plain IPv6 addresses don't. For example, two IPv4 adapters give two datagrams with the
    ''' same name and different addresses.
    ''' </summary>
    Private Sub SendUDPDeviceBroadcastMessage()

        If m_oUDPClient_BroadcastDeviceSend Is Nothing Then
            ' Built with the broadcast address and port as its default target, so Send needs no
            ' end point; made once and kept until Dispose.
            m_oUDPClient_BroadcastDeviceSend = New UdpClient(m_sUDPBroadcastAddress, m_iUDPPort_BroadcastDevice)
            m_oUDPClient_BroadcastDeviceSend.EnableBroadcast = True
        End If

        Dim sSendString As String

        Dim sHostName As String = Dns.GetHostName
        For i As Integer = 0 To Dns.GetHostEntry(sHostName).AddressList.GetUpperBound(0) Step 1
            Dim sIPAddress As String = Dns.GetHostEntry(sHostName).AddressList(i).ToString
            If sIPAddress Like "*.*.*.*" Then
                sSendString = String.Format("{0}:{1}:{2}", m_sConnectionType, m_sClientConnectionName, sIPAddress)
                Dim oBuf() As Byte = System.Text.Encoding.ASCII.GetBytes(sSendString)

                m_oUDPClient_BroadcastDeviceSend.Send(oBuf, oBuf.Length)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Asks the named device to connect back by broadcasting target name, target address and each
    ''' local IPv4 address in turn. The serving copy acts only on the datagram whose third field
    ''' matches the address it came from. SetupTCPServer is what puts a listener on port 8003 to
    ''' take that connection.
    ''' </summary>
    Public Sub SendUDPConnectRequestMessage(ByVal oRemoteDevice As RemoteDevice)

        If m_oUDPClient_ConnectionSend Is Nothing Then
            m_oUDPClient_ConnectionSend = New UdpClient(m_sUDPBroadcastAddress, m_iUDPPort_Connection)
            m_oUDPClient_ConnectionSend.EnableBroadcast = True
        End If

        Dim sSendString As String

        Dim sHostName As String = Dns.GetHostName
        For i As Integer = 0 To Dns.GetHostEntry(sHostName).AddressList.GetUpperBound(0) Step 1
            Dim sIPAddress As String = Dns.GetHostEntry(sHostName).AddressList(i).ToString
            If sIPAddress Like "*.*.*.*" Then
                sSendString = String.Format("{0}:{1}:{2}", oRemoteDevice.ConnectionName, oRemoteDevice.IPAddress, sIPAddress)
                Dim oBuf() As Byte = System.Text.Encoding.ASCII.GetBytes(sSendString)

                m_oUDPClient_ConnectionSend.Send(oBuf, oBuf.Length)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Starts the viewing copy's TCP listener thread and marks server mode at once, before any
    ''' connection is accepted. Until the first accept, m_oTCPServerNetworkStream is Nothing and
    ''' SendServerData returns False.
    ''' </summary>
    Public Sub SetupTCPServer(ByVal oRemoteDevice As RemoteDevice)
        m_bEnableThread_TCPServer = True

        m_oTCPServerThread = New Threading.Thread(Sub() DoWork_TCPServer(oRemoteDevice))
        m_oTCPServerThread.IsBackground = True
        m_oTCPServerThread.Start()

        RemoteiFaceServerMode = True
    End Sub

    Public Sub DoWork_TCPServer(ByVal oRemoteDevice As RemoteDevice)
        Dim oTCPListener As TcpListener = Nothing
        Dim oTCPClient As TcpClient = Nothing

        Try
            ' Picks the first local IPv4 address whose first three octets equal the device's, e.g.
            ' device a.b.c.20 with local addresses d.e.f.5 and a.b.c.7 gives a.b.c.7. With no
            ' match sIPAddress stays empty, Parse throws, and the Catch and Finally end the
            ' thread.
            Dim sIPParts() As String = oRemoteDevice.IPAddress.Split(".")
            Dim sIPAddress As String = ""
            Dim sHostName As String = Dns.GetHostName
            For i As Integer = 0 To Dns.GetHostEntry(sHostName).AddressList.GetUpperBound(0) Step 1
                Dim sLocalIPAddress As String = Dns.GetHostEntry(sHostName).AddressList(i).ToString
                If sLocalIPAddress Like "*.*.*.*" Then
                    Dim sIPLocalParts() As String = sLocalIPAddress.Split(".")
                    If CByte(sIPLocalParts(0)) = CByte(sIPParts(0)) AndAlso CByte(sIPLocalParts(1)) = CByte(sIPParts(1)) AndAlso CByte(sIPLocalParts(2)) = CByte(sIPParts(2)) Then
                        sIPAddress = sLocalIPAddress
                        Exit For
                    End If
                End If
            Next


            Dim oIPAddress As IPAddress = IPAddress.Parse(sIPAddress)
            oTCPListener = New TcpListener(oIPAddress, m_iTCPConnectionPort)
            oTCPListener.Start()
            ' Blocks until the serving copy connects. Only one connection is accepted per
            ' SetupTCPServer call, and the listener is stopped in Finally.
            oTCPClient = oTCPListener.AcceptTcpClient
            Dim oTCPNetworkStream As NetworkStream = oTCPClient.GetStream
            ' Published for SendServerData, and the receive buffer starts empty for this
            ' connection.
            m_oTCPServerNetworkStream = oTCPNetworkStream
            m_oTCPServerDataStream = New Byte() {}
            While m_bEnableThread_TCPServer
                ' Each read is appended to m_oTCPServerDataStream, because a packet can arrive
                ' split over reads or several can arrive in one.
                Dim oBuf(oTCPClient.ReceiveBufferSize) As Byte
                Dim iLength As Integer = oTCPNetworkStream.Read(oBuf, 0, oTCPClient.ReceiveBufferSize)
                ' Read returns 0 once the serving copy has closed the connection.
                If iLength = 0 Then Exit While
                Dim bProcess As Boolean = True
                If iLength > 0 Then
                    Dim oReadBuf(m_oTCPServerDataStream.Length + iLength - 1) As Byte
                    Buffer.BlockCopy(m_oTCPServerDataStream, 0, oReadBuf, 0, m_oTCPServerDataStream.Length)
                    Buffer.BlockCopy(oBuf, 0, oReadBuf, m_oTCPServerDataStream.Length, iLength)
                    m_oTCPServerDataStream = oReadBuf
                End If

                ' Takes as many whole packets as the buffer holds. It stops when five or fewer
                ' bytes are needed but missing or a packet is incomplete, and leaves the rest for
                ' the next read.
                While bProcess
                    If m_oTCPServerDataStream.Length > 4 Then
                        ' A buffer over 10000 bytes is thrown away whole (the Else below),
                        ' bounding memory if valid packets stop turning up.
                        If m_oTCPServerDataStream.Length <= 10000 Then
                            Dim iStartByte1 As Byte = m_oTCPServerDataStream(0)
                            Dim iStartByte2 As Byte = m_oTCPServerDataStream(1)
                            ' Packet length is the length byte plus four: two start bytes, the
                            ' length byte and the checksum. E.g. length byte 8 gives 12 bytes,
                            ' with the payload at indexes 3 to 10 and the checksum at 11.
                            Dim iPacketLength As Integer = 4 + m_oTCPServerDataStream(2)

                            If iStartByte1 = TCP_PACKET_START_BYTE_1 AndAlso iStartByte2 = TCP_PACKET_START_BYTE_2 Then
                                If m_oTCPServerDataStream.Length >= iPacketLength Then
                                    Dim iActualChecksum As Integer = 0
                                    ' XOR of every byte before the checksum, start bytes and
                                    ' length included, the same range TCPPacket covers.
                                    For x As Integer = 0 To iPacketLength - 2 Step 1
                                        iActualChecksum = iActualChecksum Xor m_oTCPServerDataStream(x)
                                    Next

                                    Dim iPacketChecksum As Integer = m_oTCPServerDataStream(iPacketLength - 1)
                                    If iPacketChecksum = iActualChecksum Then
                                        Dim oPacket(iPacketLength - 1) As Byte
                                        Buffer.BlockCopy(m_oTCPServerDataStream, 0, oPacket, 0, iPacketLength)

                                        ' The packet is removed from the front of the buffer
                                        ' before the event is raised, so the loop continues with
                                        ' whatever follows it.
                                        Dim iNewDataStreamLength As Integer = m_oTCPServerDataStream.Length - iPacketLength
                                        Dim oNewDataStream(iNewDataStreamLength - 1) As Byte
                                        Buffer.BlockCopy(m_oTCPServerDataStream, iPacketLength, oNewDataStream, 0, iNewDataStreamLength)
                                        m_oTCPServerDataStream = oNewDataStream


                                        Dim iCANDataLength As Integer = iPacketLength - 4
                                        Dim iOffset As Integer = 3
                                        Dim oCANDataPacket(iCANDataLength - 1) As Byte
                                        Buffer.BlockCopy(oPacket, iOffset, oCANDataPacket, 0, iCANDataLength)

                                        ' Handlers get an array sized exactly to the payload,
                                        ' without the framing bytes.
                                        RaiseEvent Client_DataReceived(oCANDataPacket, iCANDataLength)
                                    Else
                                        ' On a bad checksum the buffer is cut back to the next
                                        ' start pair after index 0, or emptied if there is none;
                                        ' the loop then tries again.
                                        Dim iFoundIndex As Integer = -1
                                        For i As Integer = 1 To m_oTCPServerDataStream.Length - 2 Step 1
                                            If m_oTCPServerDataStream(i) = TCP_PACKET_START_BYTE_1 AndAlso m_oTCPServerDataStream(i + 1) = TCP_PACKET_START_BYTE_2 Then
                                                If iFoundIndex = -1 Then
                                                    iFoundIndex = i
                                                End If
                                            End If
                                        Next

                                        If iFoundIndex <> -1 Then
                                            Dim iNewDataStreamLength As Integer = m_oTCPServerDataStream.Length - iFoundIndex
                                            Dim oNewDataStream(iNewDataStreamLength - 1) As Byte
                                            Buffer.BlockCopy(m_oTCPServerDataStream, iFoundIndex, oNewDataStream, 0, iNewDataStreamLength)
                                            m_oTCPServerDataStream = oNewDataStream
                                        Else
                                            m_oTCPServerDataStream = New Byte() {}
                                        End If
                                    End If
                                Else
                                    ' An incomplete packet stays in the buffer until more bytes
                                    ' arrive.
                                    bProcess = False
                                End If
                            Else
                                ' Bytes at the front that aren't a start pair are dropped up to
                                ' the next pair, e.g. three stray bytes before a packet are cut
                                ' off and the packet is parsed on the next pass.
                                Dim iFoundIndex As Integer = -1
                                For i As Integer = 1 To m_oTCPServerDataStream.Length - 2 Step 1
                                    If m_oTCPServerDataStream(i) = TCP_PACKET_START_BYTE_1 AndAlso m_oTCPServerDataStream(i + 1) = TCP_PACKET_START_BYTE_2 Then
                                        If iFoundIndex = -1 Then
                                            iFoundIndex = i
                                            Exit For
                                        End If
                                    End If
                                Next

                                If iFoundIndex <> -1 Then
                                    Dim iNewDataStreamLength As Integer = m_oTCPServerDataStream.Length - iFoundIndex
                                    Dim oNewDataStream(iNewDataStreamLength - 1) As Byte
                                    Buffer.BlockCopy(m_oTCPServerDataStream, iFoundIndex, oNewDataStream, 0, iNewDataStreamLength)
                                    m_oTCPServerDataStream = oNewDataStream
                                Else
                                    m_oTCPServerDataStream = New Byte() {}
                                    bProcess = False
                                End If
                            End If
                        Else
                            m_oTCPServerDataStream = New Byte() {}
                            bProcess = False
                        End If
                    Else
                        bProcess = False
                    End If

                End While
            End While
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        Finally
            'A reset link or any other failure frees the connection and the port too
            If oTCPClient IsNot Nothing Then oTCPClient.Close()
            If oTCPListener IsNot Nothing Then oTCPListener.Stop()
        End Try

        ' Cleared after the connection and listener close, whether reading ended by a closed link,
        ' a failure or the flag.
        m_bEnableThread_TCPServer = False
    End Sub
    ''' <summary>
    ''' Bytes received on the viewing side that don't yet form a whole packet; only the TCP server
    ''' thread touches it.
    ''' </summary>
    Private m_oTCPServerDataStream() As Byte
    ''' <summary>
    ''' Stream of the connection the viewing copy accepted, written by SendServerData on whatever
    ''' thread calls it.
    ''' </summary>
    Private m_oTCPServerNetworkStream As NetworkStream

    ''' <summary>
    ''' The serving copy's side of the TCP link: each packet that the viewing copy sends, framed as
    ''' SendClientData frames it, is handed on whole through Server_DataReceived.
    ''' </summary>
    Private Sub DoWork_TCPClientRead(ByVal oStream As NetworkStream)
        Try
            ' Reads the three header bytes, then exactly length-plus-one more: the payload and its
            ' checksum, e.g. length byte 5 reads six bytes. The loop ends when either read meets
            ' the end of the stream.
            Dim oHeader(2) As Byte
            While ReadAll(oStream, oHeader)
                Dim oRest(oHeader(2)) As Byte
                If Not ReadAll(oStream, oRest) Then Exit While
                ' The checksum covers header and payload, as TCPPacket computes it. A packet with
                ' wrong start bytes or checksum is dropped, and the next three bytes read are
                ' taken as the next header.
                Dim iChecksum As Integer = oHeader(0) Xor oHeader(1) Xor oHeader(2)
                For i As Integer = 0 To oRest.Length - 2 Step 1
                    iChecksum = iChecksum Xor oRest(i)
                Next
                If oHeader(0) = TCP_PACKET_START_BYTE_1 AndAlso oHeader(1) = TCP_PACKET_START_BYTE_2 AndAlso iChecksum = oRest(oRest.Length - 1) Then
                    ' Trims the checksum so handlers get only the payload; a length byte of 0
                    ' leaves an empty array.
                    ReDim Preserve oRest(oHeader(2) - 1)
                    RaiseEvent Server_DataReceived(oRest, oHeader(2))
                End If
            End While
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loops because one Read may return fewer bytes than asked. Returns False when the stream
    ''' reports its end by returning 0, leaving the buffer partly filled.
    ''' </summary>
    Private Shared Function ReadAll(ByVal oStream As NetworkStream, ByVal oBuf() As Byte) As Boolean
        Dim iRead As Integer = 0
        While iRead < oBuf.Length
            Dim iLength As Integer = oStream.Read(oBuf, iRead, oBuf.Length - iRead)
            If iLength <= 0 Then Return False
            iRead += iLength
        End While
        Return True
    End Function

    ''' <summary>The viewing copy's packet for the analyser, sent to the serving copy.</summary>
    Public Function SendServerData(ByVal oData() As Byte, ByVal iDataLength As Integer) As Boolean
        ' Writes on the accepted connection. A missing stream or a failed write is logged and
        ' gives False, and the connection is left as it is.
        Try
            Dim oBuf() As Byte = TCPPacket(oData, iDataLength)
            m_oTCPServerNetworkStream.Write(oBuf, 0, oBuf.Length)
            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Frames iDataLength bytes of oData as start pair, length byte, payload and XOR checksum, e.g.
    ''' a 2-byte payload gives a 6-byte packet with the checksum of bytes 0 to 4 at index 5.
    ''' iDataLength has to fit the one length byte, 0 to 255, and oData must hold at least that many
    ''' bytes.
    ''' </summary>
    Private Shared Function TCPPacket(ByVal oData() As Byte, ByVal iDataLength As Integer) As Byte()
        Dim iBufSize As Integer = 3 + iDataLength + 1
        Dim oBuf(iBufSize - 1) As Byte
        oBuf(0) = TCP_PACKET_START_BYTE_1
        oBuf(1) = TCP_PACKET_START_BYTE_2
        oBuf(2) = iDataLength
        Array.Copy(oData, 0, oBuf, 3, iDataLength)

        Dim chk As Integer = 0
        For i As Integer = 0 To oBuf.Length - 2 Step 1
            chk = chk Xor oBuf(i)
        Next
        ' An XOR of bytes stays within 0 to 255, so the conversion fits.
        oBuf(3 + iDataLength) = Convert.ToByte(chk)
        Return oBuf
    End Function

    ''' <summary>
    ''' Sends from the serving copy over the connection it made. Any failure, including no open
    ''' stream, leaves client mode and closes and clears the client and stream. Later calls then
    ''' fail at the Nothing check until a new connect request sets them up again.
    ''' </summary>
    Public Sub SendClientData(ByVal oData() As Byte, ByVal iDataLength As Integer)


        Dim bError As Boolean = False
        Try

            If m_oTCPClientNetworkStream IsNot Nothing AndAlso m_oTCPClientNetworkStream.CanWrite AndAlso m_oTCPClientNetworkStream.CanRead Then
                Dim oBuf() As Byte = TCPPacket(oData, iDataLength)
                m_oTCPClientNetworkStream.Write(oBuf, 0, oBuf.Length)
            Else
                bError = True
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            bError = True
        End Try

        If bError Then
            RemoteiFaceClientMode = False

            If m_oTCPClient IsNot Nothing Then
                m_oTCPClient.Close()
                m_oTCPClient = Nothing
            End If

            If m_oTCPClientNetworkStream IsNot Nothing Then
                m_oTCPClientNetworkStream.Close()
                m_oTCPClientNetworkStream = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Client mode is set True when this copy connects in answer to a request and False when
    ''' SendClientData fails; this class sets server mode only to True, in SetupTCPServer.
    ''' </summary>
    Public Property RemoteiFaceClientMode As Boolean
    Public Property RemoteiFaceServerMode As Boolean

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clearing the flags lets each thread loop end at its next check; the TCP client, stream,
        ' dialog, timer and send clients are then closed and cleared.
        If Not Me.disposedValue Then
            m_bEnableThread_BroadcastListen = False
            m_bEnableThread_ConnectionListen = False
            m_bEnableThread_TCPServer = False

            If m_oTCPClient IsNot Nothing Then
                m_oTCPClient.Close()
                m_oTCPClient = Nothing
            End If


            If m_oTCPClientNetworkStream IsNot Nothing Then
                m_oTCPClientNetworkStream.Close()
                m_oTCPClientNetworkStream = Nothing
            End If

            If m_oRemoteConnectionEnable IsNot Nothing Then
                m_oRemoteConnectionEnable.Close()
                m_oRemoteConnectionEnable = Nothing
            End If

            If m_oUDPBraodcastDeviceMessageTimer IsNot Nothing Then
                m_oUDPBraodcastDeviceMessageTimer.Dispose()
                m_oUDPBraodcastDeviceMessageTimer = Nothing
            End If

            If m_oUDPClient_BroadcastDeviceSend IsNot Nothing Then
                m_oUDPClient_BroadcastDeviceSend.Close()
                m_oUDPClient_BroadcastDeviceSend = Nothing
            End If

            If m_oUDPClient_ConnectionSend IsNot Nothing Then
                m_oUDPClient_ConnectionSend.Close()
                m_oUDPClient_ConnectionSend = Nothing
            End If


        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

    ''' <summary>
    ''' Plain holder for one announced device: its connection type, name and address as text, as
    ''' parsed from a broadcast.
    ''' </summary>
    Public Class RemoteDevice
        Public ConnectionType As String
        Public ConnectionName As String
        Public IPAddress As String

        Public Sub New()

        End Sub
    End Class

End Class
