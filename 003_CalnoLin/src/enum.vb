Public Enum enumDeviceType
    NONE = 0
    UNKNOWN_OTHER_DEVICE = 1
    UNKNOWN_IXBEDOR_DEVICE = 2
    IXBEDOR_ANALYSER = 3
    IXBEDOR_GCU = 4
End Enum

Public Structure iFaceCANMsg
    Public ID As UInt32                 'CAN Id 
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)> Public MsgType As iFaceCANMsgType   'CAN Message Type
    Public DataLength As Byte                                         'Data length in bytes
    ''' <summary>
    ''' Marshalled inline as exactly 8 bytes. A new structure leaves this Nothing, so allocate
    ''' New Byte(7) before use. DataLength gives how many bytes are valid.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public Data As Byte() 'Data buffer
    ''' <summary>
    ''' With no MarshalAs attribute, this Boolean marshals as a 4-byte BOOL.
    ''' </summary>
    Public Recieve As Boolean 'True if message is recieved
End Structure

Public Enum iFaceCANMsgType As Byte
    IFACE_CAN_MSG_STD = &H0 'Standard Data Frame
    IFACE_CAN_MSG_RTR = &H1 'Remote Data Frame
    IFACE_CAN_MSG_EXT = &H2 'Extended Data Frame
    IFACE_CAN_MSG_EXT_RTR = &H4 'Extended Remote Data Frame
    IFACE_CAN_MSG_STA = &H80 'Status Response
End Enum
