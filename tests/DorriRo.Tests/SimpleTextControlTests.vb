Imports System.Threading
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages

<Collection("CAN analyser")>
Public Class SimpleTextControlTests

    ''' <summary>
    ''' A gauge shows its parameter decoded from the standard frames of its ID that the analyser
    ''' passes on, and ignores an extended frame of the same ID.
    ''' </summary>
    <Fact>
    Public Sub GaugeShowsItsParameterFromStandardFramesOnly()
        ' The value is 16 little-endian bits from position 0 with gain 1. The standard frame's
        ' bytes F4 01 read as 0x01F4 = 500, and format F0 shows that as " 500 rpm". The extended
        ' frame's bytes 84 03 would give 900.
        Dim Speed As New CANParameter With {.Name = "STC.Speed", .MsgID = &H321, .Type = EndianType.LITTLE_ENDIAN, .Position = 0, .Len = 16,
                                            .Gain = 1, .Format = "F0", .Unit = "rpm", .Min = 0, .Max = 1000, .Filter = 1}
        CANProcessorMessages.Instance.AddNewCANParameter(Speed)
        Using Analyser As New StandInAnalyser(), Gauge As New Global.SimpleTextControl.SimpleTxtCtrl()
            Gauge.PropName = "STC.Speed"
            Gauge.UpdateControl()
            Analyser.Connect(CANWrapper.enumBaud.BAUD_500k)
            Analyser.Send(StandInAnalyser.Heartbeat(1000), StandInAnalyser.Frame(&H321, False, &HF4, 1),
                          StandInAnalyser.Frame(&H321, True, &H84, 3), StandInAnalyser.Frame(&H7FF, False))
            ' The 0x7FF frame is sent last, so seeing it received means the frames before it have
            ' passed too. The test then waits another 100 ms before the gauge updates.
            Assert.True(StandInAnalyser.WaitFor(Function() Analyser.Received.Any(Function(m) m.ID = &H7FF)))
            Thread.Sleep(100)
            Gauge.UpdateControl()
            Assert.Equal(500.0, Gauge.ValueNumeric)
            Assert.Equal(" 500 rpm", Gauge.ValueText)
            Assert.True(Gauge.InRange)
        End Using
        ' Runs after the gauge is disposed, so later tests do not find a leftover STC.Speed.
        CANProcessorMessages.Instance.RemoveCANParameter(Speed)
    End Sub

End Class
