Imports System.Configuration
Imports System.Net
Imports CalnoLin

<Collection("CAN analyser")>
Public Class RemoteConnectionTests

    ''' <summary>
    ''' One copy of the program's RemoteConnection. The program's own (Instance) is made once per
    ''' process, when the broadcast address may still be the default, so each side here is made
    ''' through the class's protected constructor.
    ''' </summary>
    Private NotInheritable Class Copy
        Inherits RemoteConnection
    End Class

    ''' <summary>
    ''' The serving copy refuses an empty connection name, then announces itself by name; the
    ''' viewing copy finds it, asks it to connect, and receives the analyser packet it relays; what the viewer sends goes back the other way.
    ''' The broadcast address is pointed at this machine through the settings object's own
    ''' indexer (ApplicationSettingsBase), as the test host reads no config of ours.
    ''' </summary>
    <Fact>
    Public Sub ServingCopyAnnouncesConnectsAndRelaysToViewingCopy()
        Dim Settings As ApplicationSettingsBase = CType(GetType(RemoteConnection).Assembly.GetType("CalnoLin.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        Dim Address As Object = Settings("UDPBroadcastAddress")
        Settings("UDPBroadcastAddress") = Dns.GetHostEntry(Dns.GetHostName).AddressList.First(Function(a) a.AddressFamily = Sockets.AddressFamily.InterNetwork).ToString
        Dim Refusals As Integer = 0
        Dim Clicks As Integer = 0
        Dim Ticks As Integer = 0
        ' Answers the Remote Mode dialog: OK with no name, the refusal, then OK with a name; gives
        ' up after 10 s.
        Dim Tmr As New Timer With {.Interval = 100}
        AddHandler Tmr.Tick, Sub()
                                 Ticks += 1
                                 For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If Ticks > 100 Then
                                         F.Close()
                                     ElseIf F.Text = "Remote Mode" AndAlso F.DialogResult = DialogResult.None Then
                                         Refusals += 1
                                         F.DialogResult = DialogResult.OK
                                     ElseIf TypeOf F Is RemoteConnectionEnable AndAlso Clicks = Refusals * 2 Then
                                         F.Controls.Find("txtConnectionName", True)(0).Text = If(Clicks = 0, "", "bench")
                                         Clicks += 2
                                         F.BeginInvoke(New Action(AddressOf CType(F.Controls.Find("OKCmd", True)(0), Button).PerformClick))
                                     End If
                                 Next
                             End Sub
        Try
            Using Serving As New Copy, Viewer As New Copy
                Tmr.Start()
                Serving.ShowEnableForm()
                Tmr.Stop()
                Assert.Equal(1, Refusals)

                Viewer.EnableBroadcastDeviceListening(True)
                Dim Device As RemoteConnection.RemoteDevice = Nothing
                Assert.True(PumpUntil(Function()
                                          Device = Viewer.GetRemoteDevices().FirstOrDefault(Function(d) d.ConnectionName = "bench")
                                          Return Device IsNot Nothing
                                      End Function, 5000))

                ' Hiding the device window frees the port at once, and showing it again finds the serving copy again.
                Viewer.EnableBroadcastDeviceListening(False)
                Using Port As New Sockets.UdpClient With {.ExclusiveAddressUse = True}
                    Port.Client.Bind(New IPEndPoint(IPAddress.Any, 8000))
                End Using
                Viewer.EnableBroadcastDeviceListening(True)
                Assert.True(PumpUntil(Function() Viewer.GetRemoteDevices().Any(Function(d) d.ConnectionName = "bench"), 5000))

                ' Turning remote mode off frees the serving copy's port at once too; turned on again, it listens again.
                Serving.EnableConnectionRequestListening(False)
                Using Port As New Sockets.UdpClient With {.ExclusiveAddressUse = True}
                    Port.Client.Bind(New IPEndPoint(IPAddress.Any, 8001))
                End Using
                Serving.EnableConnectionRequestListening(True)

                ' A request whose connection is refused leaves the serving copy listening for the next one.
                Viewer.SendUDPConnectRequestMessage(Device)
                Threading.Thread.Sleep(2000)

                Viewer.SetupTCPServer(Device)
                Viewer.SendUDPConnectRequestMessage(Device)
                Assert.True(PumpUntil(Function() Serving.RemoteiFaceClientMode, 5000))

                Dim Got As Byte() = Nothing
                AddHandler Viewer.Client_DataReceived, Sub(Data, Length) Got = Data
                Dim Packet As Byte() = StandInAnalyser.Frame(&H123, False, 1, 2, 3)
                Serving.SendClientData(Packet, Packet.Length)
                Assert.True(PumpUntil(Function() Got IsNot Nothing, 5000))
                Assert.Equal(Packet, Got)

                ' What the viewing copy sends reaches the serving copy whole.
                Got = Nothing
                AddHandler Serving.Server_DataReceived, Sub(Data, Length) Got = Data
                Assert.True(Viewer.SendServerData(Packet, Packet.Length))
                Assert.True(PumpUntil(Function() Got IsNot Nothing, 5000))
                Assert.Equal(Packet, Got)

                ' When the serving copy closes the link, the viewer's TCP loop ends.
                Serving.Dispose()
                Dim ServerThread As Threading.Thread = CType(GetType(RemoteConnection).GetField("m_oTCPServerThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Viewer), Threading.Thread)
                Assert.True(ServerThread.Join(5000))

                ' A link the other end resets ends the loop too, and the port is free again.
                Viewer.SetupTCPServer(Device)
                Dim Peer As New Sockets.TcpClient
                Assert.True(PumpUntil(Function()
                                          Try
                                              Peer.Connect(Device.IPAddress, 8003)
                                              Return True
                                          Catch ex As Sockets.SocketException
                                              Return False
                                          End Try
                                      End Function, 5000))
                ' Its socket closed at once with no linger sends a reset (TcpClient.Close would first end the link in order).
                Peer.LingerState = New Sockets.LingerOption(True, 0)
                Peer.Client.Close()
                ServerThread = CType(GetType(RemoteConnection).GetField("m_oTCPServerThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Viewer), Threading.Thread)
                Assert.True(ServerThread.Join(5000))
                Dim Listener As New Sockets.TcpListener(IPAddress.Parse(Device.IPAddress), 8003)
                Listener.Start()
                Listener.Stop()
            End Using
        Finally
            Tmr.Dispose()
            Settings("UDPBroadcastAddress") = Address
        End Try
    End Sub
End Class
