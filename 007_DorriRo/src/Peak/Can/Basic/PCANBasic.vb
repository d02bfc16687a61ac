#Region "Using directives"
Imports System.Runtime.InteropServices
#End Region

Namespace Peak.Can.Basic
    ''' <summary>
    '''     Represents a PCAN message
    ''' </summary>
    Public Structure TPCANMsg

        ''' <summary>
        ''' Wide enough for standard and extended identifiers; MSGTYPE says which applies.
        ''' </summary>
        Public ID As UInteger
        <MarshalAs(UnmanagedType.U1)> _
        Public MSGTYPE As TPCANMessageType
        ''' <summary>
        ''' Keep at most 8, the size of DATA.
        ''' </summary>
        Public LEN As Byte
        ''' <summary>
        ''' Marshalled as a fixed inline block of 8 bytes; LEN tells how many hold payload.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Public DATA() As Byte

    End Structure

    ''' <summary>
    '''     Repesents a timestamp of a received PCAN message
    ''' </summary>
    Public Structure TPCANTimestamp

        Public millis As UInteger
        Public millis_overflow As UShort
        Public micros As UShort

    End Structure

    ''' <summary>
    '''     Represents the type of the PCAN message
    ''' </summary>
    <Flags()> Public Enum TPCANMessageType As Byte

        ''' <summary>
        ''' Flag values combine, e.g. EXTENDED Or RTR = &amp;H3 for an extended remote frame;
        ''' STANDARD is zero, so test bits with And rather than HasFlag.
        ''' </summary>
        PCAN_MESSAGE_STANDARD = &H0
        PCAN_MESSAGE_RTR = &H1
        PCAN_MESSAGE_EXTENDED = &H2
        PCAN_MESSAGE_STATUS = &H80

    End Enum

    ''' <summary>
    '''     Defines common PCAN hardware types
    ''' </summary>
    Public Enum TPCANType As Byte

        PCAN_TYPE_ISA = &H1
        PCAN_TYPE_ISA_SJA = &H9
        PCAN_TYPE_ISA_PHYTEC = &H4
        PCAN_TYPE_DNG = &H2
        PCAN_TYPE_DNG_EPP = &H3
        PCAN_TYPE_DNG_SJA = &H5
        PCAN_TYPE_DNG_SJA_EPP = &H6

    End Enum

    ''' <summary>
    '''     Represents PCAN filter modes
    ''' </summary>
    Public Enum TPCANMode As Byte

        ''' <summary>
        ''' Same values as PCAN_MESSAGE_STANDARD and PCAN_MESSAGE_EXTENDED.
        ''' </summary>
        PCAN_MODE_STANDARD = &H0
        PCAN_MODE_EXTENDED = &H2

    End Enum

    ''' <summary>
    '''     PCAN Bitrate codes
    ''' </summary>
    ''' <remarks>For custom bitrates see page 3 of the MANUAL</remarks>
    Public Enum TPCANBaudrate As UShort

        ' 1 MBit/sec
        PCAN_BAUD_1M = &H14

        ' 800 kBit/sec
        PCAN_BAUD_800K = &H16

        ' 500 kBit/sec
        PCAN_BAUD_500K = &H1C

        ' 250 kBit/sec
        PCAN_BAUD_250K = &H11C

        ' 125 kBit/sec
        PCAN_BAUD_125K = &H31C

        ' 100 kBit/sec
        PCAN_BAUD_100K = &H432F

        ' 95,238 kBit/sec
        PCAN_BAUD_95K = &HC34E

        ' 83,333 kBit/sec
        PCAN_BAUD_83K = &H4B14

        ' 50 kBit/sec
        PCAN_BAUD_50K = &H472F

        ' 47,619 kBit/sec
        PCAN_BAUD_47K = &H1414

        ' 33,333 kBit/sec
        PCAN_BAUD_33K = &H1D14

        ' 20 kBit/sec
        PCAN_BAUD_20K = &H532F

        ' 10 kBit/sec
        PCAN_BAUD_10K = &H672F

        ' 5 kBit/sec
        PCAN_BAUD_5K = &H7F7F

    End Enum

End Namespace
