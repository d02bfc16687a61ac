Imports System.IO
Imports System.Threading
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages

''' <summary>
''' Plays the CAN analyser through the FTD2XX_NET stand-in: it points FTD2XX_STANDIN at a new
''' folder, appends the analyser's packets to its rx file and reads what the program wrote to tx.
''' Packets are 15 bytes: a marker, 13 bytes and the sum of the 14 before it.
''' </summary>
Friend Class StandInAnalyser
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temp folder, named with a GUID in "N" format (32 hex digits, no
    ''' hyphens), so the rx and tx files of one test never mix with another's.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "ftd2xx-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Filled by OnFrame from the shared CAN wrapper's event and polled by tests through TryPeek,
    ''' so a thread-safe queue is used.
    ''' </summary>
    Public ReadOnly Received As New Concurrent.ConcurrentQueue(Of iFaceCANMsg)

    Public Sub New()
        ' Order matters: the folder must exist and FTD2XX_STANDIN must point at it before Connect
        ' runs, and Dispose undoes these steps in reverse.
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("FTD2XX_STANDIN", Folder)
        ' The handler goes on the process-wide singleton, so it catches every frame from the next
        ' Connect on until Dispose removes it.
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf OnFrame
    End Sub

    Private Sub OnFrame(ByVal Msg As iFaceCANMsg, ByVal Time As UInt32)
        ' The time stamp is dropped; only the messages are kept, in the order the event delivers
        ' them.
        Received.Enqueue(Msg)
    End Sub

    Public Sub Connect(ByVal Baud As CANWrapper.enumBaud)
        Dim Devices As String() = CANWrapper.Instance.EnumerateDevices()
        ' Fails the test unless exactly one device is listed, so Devices(0) is always that device.
        Assert.Single(Devices)
        CANWrapper.Instance.Connect(Devices(0), Baud)
    End Sub

    Public Sub Send(ByVal ParamArray Packets As Byte()())
        ' Append mode adds after whatever earlier calls wrote, so one packet can be split across
        ' two calls. FileShare.ReadWrite lets the file stay open for reading elsewhere meanwhile.
        Using Rx As New FileStream(Path.Combine(Folder, "rx"), FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            For Each P As Byte() In Packets
                ' Packets go back to back with nothing between them, as a byte stream would carry
                ' them.
                Rx.Write(P, 0, P.Length)
            Next
        End Using
    End Sub

    Public Function Sent() As Byte()
        Dim Tx As String = Path.Combine(Folder, "tx")
        ' Returns everything ever written to tx, or an empty array when nothing has been sent yet.
        Return If(File.Exists(Tx), File.ReadAllBytes(Tx), New Byte() {})
    End Function

    ''' <summary>What the program sent: all its packets are 19 bytes long.</summary>
    Public Function Packets() As Byte()()
        Dim Tx As Byte() = Sent()
        ' Slices tx from offset 0 into whole 19-byte packets and drops a short tail: 40 bytes give
        ' two packets and the last 2 bytes are ignored.
        Return Enumerable.Range(0, Tx.Length \ 19).Select(Function(i) Tx.Skip(i * 19).Take(19).ToArray()).ToArray()
    End Function

    Public Function SentHas(ByVal Packet As Byte()) As Boolean
        Dim Tx As Byte() = Sent()
        ' Tries every offset, not only multiples of 19, so the match may fall anywhere in tx. When
        ' tx is shorter than Packet the loop runs zero times and the result is False.
        For i As Integer = 0 To Tx.Length - Packet.Length
            If Tx.Skip(i).Take(Packet.Length).SequenceEqual(Packet) Then Return True
        Next
        Return False
    End Function

    Public Shared Function Sum(ByVal Bytes As IEnumerable(Of Byte)) As Byte
        ' Adds the bytes as Integer and keeps the low 8 bits, so 0xFF + 0x02 = 0x101 gives 0x01.
        Return CByte(Bytes.Sum(Function(b) CInt(b)) And &HFF)
    End Function

    Public Shared Function Packet(ByVal Marker As Byte, ByVal Body As Byte()) As Byte()
        ' 15 bytes: the marker, 13 body bytes and the checksum.
        Dim P(14) As Byte
        P(0) = Marker
        ' Body must fit in bytes 1-13: a longer body throws, and a shorter one leaves the rest
        ' zero.
        Body.CopyTo(P, 1)
        ' The checksum covers bytes 0-13, the marker included.
        P(14) = Sum(P.Take(14))
        Return P
    End Function

    ''' <summary>Heartbeat reply 0xC2: firmware 1.7, no bus errors, device time at bytes 6-9.</summary>
    Public Shared Function Heartbeat(ByVal Ms As UInteger) As Byte()
        Dim Body(12) As Byte
        ' Body bytes 0 and 1 carry the firmware's two numbers, which the tests read back as "1.7".
        Body(0) = 1
        Body(1) = 7
        ' Body offset 5 is packet byte 6. The time is written in the host's byte order, so 1000
        ' (0x3E8) gives E8 03 00 00 on a little-endian machine.
        BitConverter.GetBytes(Ms).CopyTo(Body, 5)
        Return Packet(&HC2, Body)
    End Function

    ''' <summary>Received frame 0xC1: DLC and the receive flag, ID with bit 29 for extended, data.</summary>
    Public Shared Function Frame(ByVal ID As UInteger, ByVal Ext As Boolean, ByVal ParamArray Data As Byte()) As Byte()
        Dim Body(12) As Byte
        ' The data count ORed with the receive flag: 3 data bytes give 0x13.
        Body(0) = CByte(Data.Length Or &H10)
        ' Bit 29 marks an extended ID: 0x18FF0010 becomes 0x38FF0010 in the packet.
        BitConverter.GetBytes(ID Or If(Ext, &H20000000UI, 0UI)).CopyTo(Body, 1)
        ' The data starts at body 5, so at most 8 bytes fit in the 13-byte body.
        Data.CopyTo(Body, 5)
        Return Packet(&HC1, Body)
    End Function

    Public Shared Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Ms As Integer = 5000) As Boolean
        Dim Watch As Global.System.Diagnostics.Stopwatch = Global.System.Diagnostics.Stopwatch.StartNew()
        ' The condition runs at least once and again every 10 ms. A condition with side effects,
        ' such as re-sending a packet, repeats them on each poll.
        Do Until Condition()
            ' Returns False instead of throwing on timeout, so callers wrap the call in
            ' Assert.True.
            If Watch.ElapsedMilliseconds > Ms Then Return False
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The handler is removed first so frames from later tests do not land in this queue.
        RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf OnFrame
        CANWrapper.Instance.Disconnect()
        ' The listener releases the analyser once more as it stops; let it finish.
        Thread.Sleep(300)
        ' The variable is cleared before the folder is deleted, so no later lookup finds a path
        ' that no longer exists.
        Environment.SetEnvironmentVariable("FTD2XX_STANDIN", Nothing)
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' xUnit never runs tests of one collection in parallel. These tests share the CAN wrapper
''' singleton, the parameter store and process environment variables.
''' </summary>
<Collection("CAN analyser")>
Public Class CalnoLinTests

    <Fact>
    Public Sub ParametersDecodeFromFrameBytesAndSurviveXml()
        Dim CANParams As CANProcessorMessages = CANProcessorMessages.Instance
        Dim Params As CANParameter() = {
            New CANParameter With {.Name = "T.Intel", .Type = EndianType.LITTLE_ENDIAN, .Position = 8, .Len = 16, .Gain = 0.5, .Offset = -40, .Format = "F1", .Unit = "V"},
            New CANParameter With {.Name = "T.Motorola", .Type = EndianType.BIG_ENDIAN, .Position = 16, .Len = 16, .Signed = True, .Gain = 1, .Format = "F0", .Unit = ""},
            New CANParameter With {.Name = "T.Mux", .Type = EndianType.LITTLE_ENDIAN, .Position = 16, .Len = 8, .Gain = 1, .Format = "F0", .Unit = "",
                                   .Multiplexed = True, .MUXStartBit = 0, .MUXLength = 8, .MUXIndex = 2}}
        ' Byte 0 (2) is the multiplexer value; bytes 1-2 and 2-3 feed the Intel and Motorola reads
        ' below.
        Dim Data As Byte() = {2, &H34, &H12, &HFE, 0, 0, 0, 0}
        Dim Check = Sub()
                        ' Start bit 8 little-endian reads bytes 1-2 as 0x1234 = 4660, and 4660 ×
                        ' 0.5 − 40 = 2290.
                        Assert.Equal(2290.0, CANParams.GetCANParameterByName("T.Intel").CalculateOutputValue(Data))
                        Dim Motorola As CANParameter = CANParams.GetCANParameterByName("T.Motorola")
                        ' Start bit 16 big-endian reads bytes 2-3 as 0x12FE = 4862.
                        Assert.Equal(&H12FE, CInt(Motorola.CalculateOutputValue(Data)))
                        ' Signed: FF FE is read as −2.
                        Assert.Equal(-2.0, Motorola.CalculateOutputValue(New Byte() {0, 0, &HFF, &HFE, 0, 0, 0, 0}))
                        Dim Mux As CANParameter = CANParams.GetCANParameterByName("T.Mux")
                        ' The multiplexer field (bit 0, 8 bits) reads byte 0 = 2, which equals
                        ' MUXIndex 2, so the parameter is active; its value at bit 16 is 0x12.
                        Assert.True(Mux.CheckMultiplexState(Data))
                        Assert.Equal(&H12, CInt(Mux.CalculateOutputValue(Data)))
                        ' Byte 0 = 3 differs from MUXIndex 2, so the parameter is inactive.
                        Assert.False(Mux.CheckMultiplexState(New Byte() {3, 0, 0, 0, 0, 0, 0, 0}))
                    End Sub
        For Each P As CANParameter In Params
            CANParams.AddNewCANParameter(P)
        Next
        ' Checks the parameters in memory first, so later failures point at a saved form, not at
        ' decoding.
        Check()

        Dim Saved As New Xml.XmlDocument()
        Assert.True(CANParams.WriteCANParameters(Saved, CType(Saved.AppendChild(Saved.CreateElement("CANParameters")), Xml.XmlElement)))
        For Each P As CANParameter In Params
            ' The originals are removed, so the Check below can only pass on what
            ' ReadCANParametersV3 recreates.
            CANParams.RemoveCANParameter(P)
        Next
        Dim Loaded As New Xml.XmlDocument()
        ' Reloading from the XML text means only what was written as text survives.
        Loaded.LoadXml(Saved.OuterXml)
        Assert.True(CANParams.ReadCANParametersV3(Loaded.DocumentElement))
        Check()

        ' The oldest block holds each parameter as its BinaryFormatter bytes in Base64.
        Dim Old As New Xml.XmlDocument()
        Dim OldRoot As Xml.XmlElement = CType(Old.AppendChild(Old.CreateElement("CANParameters")), Xml.XmlElement)
        For Each P As CANParameter In Params
            ' Removes the copy made by the previous read, found by name, before the original
            ' object is serialised.
            CANParams.RemoveCANParameter(CANParams.GetCANParameterByName(P.Name))
            Using S As New MemoryStream()
                Dim F As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                F.Serialize(S, P)
                OldRoot.AppendChild(Old.CreateElement("CANParam")).AppendChild(Old.CreateElement("Data")).InnerText = Convert.ToBase64String(S.ToArray())
            End Using
        Next
        ' Each CANParam/Data element under the root is read back into a parameter.
        Assert.True(CANParams.ReadCANParameters(OldRoot))
        Check()

        ' The version 2 block names each property in an element, in bytes, with its own offset and extended flag.
        CANParams.RemoveCANParameter(CANParams.GetCANParameterByName("T.Intel"))
        Dim V2 As New Xml.XmlDocument()
        ' MsgID 291 is 0x123. Position 1 and Len 2 are in bytes, matching the bit values 8 and 16
        ' used above.
        V2.LoadXml("<CANParameters><CANParam><Name>T.Intel</Name><MsgID>291</MsgID><Type>LITTLE_ENDIAN</Type><Position>1</Position><Len>2</Len>" &
                   "<Gain>0.5</Gain><Offset>-40</Offset><Format>F1</Format><Unit>V</Unit><ExtenedID>true</ExtenedID></CANParam></CANParameters>")
        Assert.True(CANParams.ReadCANParametersV2(V2.DocumentElement))
        Check()
        ' The ExtenedID element sets the flag on the read parameter.
        Assert.True(CANParams.GetCANParameterByName("T.Intel").ExtenedID)
    End Sub

    <Fact>
    Public Sub VersionTwoParameterClones()
        Dim P As New CANParameterV2 With {.Name = "T.V2", .MsgID = &H123UI, .Gain = 0.5}
        ' Clone must give a separate object that keeps the name and message ID.
        Dim C = P.Clone()
        Assert.NotSame(P, C)
        Assert.Equal("T.V2", C.Name)
        Assert.Equal(&H123UI, C.MsgID)
    End Sub

    <Fact>
    Public Sub AnalyserConnectsPassesFramesOnAndSends()
        Using Analyser As New StandInAnalyser()
            Dim Connected As Boolean
            ' The handler is attached only around Connect, so Connected reflects this connection
            ' alone.
            Dim OnConnected As CANWrapper.CANConnectedEventHandler = Sub() Connected = True
            AddHandler CANWrapper.Instance.CANConnected, OnConnected
            Analyser.Connect(CANWrapper.enumBaud.BAUD_500k)
            RemoveHandler CANWrapper.Instance.CANConnected, OnConnected
            Assert.True(Connected)
            Assert.Equal(enumDeviceType.IXBEDOR_ANALYSER, CANWrapper.Instance.DeviceType)
            ' A second analyser instance, made and released, leaves this one's received data alone.
            Call New IxbedorCAN().Release()

            ' The heartbeat goes first; it supplies the firmware numbers checked below.
            Analyser.Send(StandInAnalyser.Heartbeat(1000), StandInAnalyser.Frame(&H18FF0010UI, True, 1, 2, 3))
            Dim Msg As iFaceCANMsg
            ' TryPeek leaves the message in the queue and sets Msg once one has arrived, within
            ' WaitFor's 5 seconds.
            Assert.True(StandInAnalyser.WaitFor(Function() Analyser.Received.TryPeek(Msg)))
            ' The ID comes back without bit 29; the extended flag shows up as the message type
            ' instead.
            Assert.Equal(&H18FF0010UI, Msg.ID)
            Assert.Equal(iFaceCANMsgType.IFACE_CAN_MSG_EXT, Msg.MsgType)
            Assert.Equal(3, CInt(Msg.DataLength))
            ' The 3 data bytes are padded with zeros to 8.
            Assert.Equal(New Byte() {1, 2, 3, 0, 0, 0, 0, 0}, Msg.Data)
            Assert.True(Msg.Recieve)
            Assert.Equal("1.7", CANWrapper.Instance.Firmware)

            ' 0xCF: DLC, interval (4, little-endian), ID (4, bit 29 extended), data (8), sum.
            Assert.True(CANWrapper.Instance.SendCANMsg(&H123, New Byte() {&HAA, &HBB}, 2, 100, False))
            ' 0xCF, DLC 2, interval 100 as 64 00 00 00, ID 0x123 as 23 01 00 00 (bit 29 clear for
            ' a standard ID), data AA BB padded to 8 bytes; the sum goes in byte 18.
            Dim Expected As Byte() = {&HCF, 2, 100, 0, 0, 0, &H23, 1, 0, 0, &HAA, &HBB, 0, 0, 0, 0, 0, 0, 0}
            Expected(18) = StandInAnalyser.Sum(Expected.Take(18))
            ' SentHas finds the packet wherever it sits in tx, after any heartbeats the program
            ' has written.
            Assert.True(Analyser.SentHas(Expected))

            ' A firmware file that fails the loader's check is refused before the analyser is
            ' soft-reset into its boot loader (heartbeat byte 8, bit 1).
            Dim Loader As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "ds30LoaderConsole"))
            Dim OldPath As String = Environment.GetEnvironmentVariable("PATH")
            Dim BadHex As String = Path.Combine(Analyser.Folder, "bad.hex")
            File.WriteAllText(BadHex, "not a hex file" & vbLf)
            ' PATH is process-wide, so the Finally restores it even when the assert throws.
            Environment.SetEnvironmentVariable("PATH", OldPath & Path.PathSeparator & Loader)
            Try
                Assert.False(CANWrapper.Instance.UpgradeFirmware(CANWrapper.Instance.DeviceName, BadHex))
            Finally
                Environment.SetEnvironmentVariable("PATH", OldPath)
            End Try
            ' Checks every 19-byte packet in tx, so a 0xCE packet with byte 8 bit 1 set, sent at
            ' any time, fails the test.
            Assert.DoesNotContain(Analyser.Packets(), Function(P) P(0) = &HCE AndAlso (P(8) And 2) <> 0)
        End Using
    End Sub

    ''' <summary>
    ''' The bus rate given to Connect goes out in the heartbeat (byte 1) and sets the bus load
    ''' scale: 100 standard 8-byte frames (111 bits each) in one second at 125k is 8%.
    ''' </summary>
    <Fact>
    Public Sub BusRateReachesHeartbeatAndBusLoad()
        Using Analyser As New StandInAnalyser()
            Analyser.Connect(CANWrapper.enumBaud.BAUD_125k)
            ' Heartbeats at 5000 and 6001 ms bracket 100 frames, so the frames span about one
            ' second of device time.
            Analyser.Send(Enumerable.Repeat(StandInAnalyser.Frame(&H100, False, 1, 2, 3, 4, 5, 6, 7, 8), 100).
                          Prepend(StandInAnalyser.Heartbeat(5000)).Append(StandInAnalyser.Heartbeat(6001)).ToArray())
            ' BusLoad turns non-zero once the second heartbeat has been handled.
            Assert.True(StandInAnalyser.WaitFor(Function() CANWrapper.Instance.BusLoad <> 0))
            ' 100 × 111 bits = 11100 bits against 125000 bit/s is 8.88%, reported as the whole
            ' number 8.
            Assert.Equal(8, CANWrapper.Instance.BusLoad)

            Dim Hbt(18) As Byte
            Hbt(0) = &HCE
            ' Byte 1 = 31 is the value this program sends for 125k; every other byte is zero, so
            ' the sum is 0xCE + 31 = 0xED.
            Hbt(1) = 31
            Hbt(18) = StandInAnalyser.Sum(Hbt.Take(18))
            ' The program sends heartbeats only while the analyser answers them.
            Assert.True(StandInAnalyser.WaitFor(Function()
                                                    ' Each poll answers with a fresh heartbeat, so the
                                                    ' program keeps sending until Hbt shows up in tx.
                                                    Analyser.Send(StandInAnalyser.Heartbeat(6001))
                                                    Return Analyser.SentHas(Hbt)
                                                End Function))
        End Using
    End Sub

    <Fact>
    Public Sub FramingSkipsNoiseDropsBadChecksumsAndJoinsSplitPackets()
        Using Analyser As New StandInAnalyser()
            Analyser.Connect(CANWrapper.enumBaud.BAUD_500k)
            Dim Bad As Byte() = StandInAnalyser.Frame(&H200, False, 9)
            ' The checksum is made wrong by one; And &HFF keeps the value a byte when the sum was
            ' 0xFF.
            Bad(14) = CByte((Bad(14) + 1) And &HFF)
            Dim Good As Byte() = StandInAnalyser.Frame(&H201, False, 7)
            ' Noise bytes come first, then the bad packet, then only the first 6 bytes of the good
            ' one.
            Analyser.Send(New Byte() {0, &H13, &HFF}, Bad, Good.Take(6).ToArray())
            ' The pause lets the partial packet be read on its own, so the framing must join it to
            ' the rest.
            Thread.Sleep(200)
            Analyser.Send(Good.Skip(6).ToArray())
            Dim Msg As iFaceCANMsg
            Assert.True(StandInAnalyser.WaitFor(Function() Analyser.Received.TryPeek(Msg)))
            Assert.Equal(&H201UI, Msg.ID)
            Assert.Equal(7, CInt(Msg.Data(0)))
            ' Only the good frame arrives; the noise and the bad packet produce no message.
            Assert.Single(Analyser.Received)
            ' The bad-checksum packet is counted once as lost.
            Assert.Equal(1UI, CANWrapper.Instance.RxLost)
        End Using
    End Sub

End Class
