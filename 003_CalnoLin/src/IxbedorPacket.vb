''' <summary>
''' Codes carried in the analyser's packets.
''' </summary>
Public Class IxbedorPacket
    ''' <summary>
    ''' The CAN bus rate code sent in byte 1 of the heartbeat: CANWrapper.Connect passes these
    ''' to IxbedorCAN.Connect for 2M, 1M, 500k, 250k and 125k bits/s.
    ''' </summary>
    Public Enum BAUD_RATE_1000
        Baud2000K = 1
        Baud1000K = 3
        Baud500K = 7
        Baud250K = 15
        Baud125K = 31
    End Enum
End Class
