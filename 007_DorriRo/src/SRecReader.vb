Imports System.IO
Imports System.Text

Namespace Global.FirmwareReader

    ''' <summary>
    ''' Reads a firmware file in Motorola S-record form (.sff, .suf) and finds the calibration in it.
    ''' The calibration is the block that FlashConfig loads: it starts with its 128-byte header, whose
    ''' first field is the company name "Ixbedor Ltd" (12 bytes, NUL padded), and its header field
    ''' ConfigSize (bytes 76-77, little endian as FlashConfig reads it) gives its length.
    ''' </summary>
    Public Class SRecReader

        Private Const HEADER_LEN As Integer = 128
        Private Const CONFIG_SIZE_OFFSET As Integer = 76
        Private Shared ReadOnly CalMarker As Byte() = Encoding.ASCII.GetBytes("Ixbedor Ltd" & ChrW(0))

        ''' <summary>
        ''' Contiguous runs of data by start address, in file order.
        ''' </summary>
        Private m_Blocks As New List(Of KeyValuePair(Of UInt32, List(Of Byte)))
        Private m_FwFlashCfg As Byte()

        ''' <summary>
        ''' The calibration bytes found by ReadAndParseFile, or Nothing when the file holds none.
        ''' </summary>
        Public ReadOnly Property FwFlashCfg() As Byte()
            Get
                Return m_FwFlashCfg
            End Get
        End Property

        ''' <summary>
        ''' Reads every record. Data records (S1, S2, S3: 2, 3 or 4 address bytes) are kept; a
        ''' record whose checksum is wrong, or any other line, is skipped. The reader is closed.
        ''' </summary>
        Public Sub ReadAndParseFile(ByVal Reader As StreamReader)
            m_Blocks.Clear()
            m_FwFlashCfg = Nothing
            Try
                While Not Reader.EndOfStream
                    ParseLine(Reader.ReadLine().Trim())
                End While
            Finally
                Reader.Close()
            End Try
            m_FwFlashCfg = FindCalibration()
        End Sub

        Private Sub ParseLine(ByVal Line As String)
            If Line.Length < 4 OrElse Char.ToUpper(Line(0)) <> "S"c Then Return
            Dim AddrLen As Integer
            Select Case Line(1)
                Case "1"c : AddrLen = 2
                Case "2"c : AddrLen = 3
                Case "3"c : AddrLen = 4
                Case Else : Return
            End Select
            Dim Rec As Byte()
            Try
                Rec = New Byte((Line.Length - 2) \ 2 - 1) {}
                For i As Integer = 0 To Rec.Length - 1
                    Rec(i) = Convert.ToByte(Line.Substring(2 + i * 2, 2), 16)
                Next
            Catch ex As FormatException
                Return
            End Try
            ' Rec(0) counts the address, data and checksum bytes that follow it; the checksum is
            ' the ones' complement of the low byte of the sum of all bytes before it.
            If Rec(0) < AddrLen + 1 OrElse Rec.Length < Rec(0) + 1 Then Return
            Dim Sum As Integer = 0
            For i As Integer = 0 To Rec(0) - 1
                Sum += Rec(i)
            Next
            If CByte((Not Sum) And &HFF) <> Rec(Rec(0)) Then Return
            Dim Address As UInt32 = 0
            For i As Integer = 1 To AddrLen
                Address = (Address << 8) Or Rec(i)
            Next
            AddData(Address, Rec, 1 + AddrLen, Rec(0) - AddrLen - 1)
        End Sub

        Private Sub AddData(ByVal Address As UInt32, ByVal Rec As Byte(), ByVal Start As Integer, ByVal Count As Integer)
            If m_Blocks.Count > 0 Then
                Dim Last As KeyValuePair(Of UInt32, List(Of Byte)) = m_Blocks(m_Blocks.Count - 1)
                If CLng(Last.Key) + Last.Value.Count = Address Then
                    Last.Value.AddRange(Rec.Skip(Start).Take(Count))
                    Return
                End If
            End If
            m_Blocks.Add(New KeyValuePair(Of UInt32, List(Of Byte))(Address, New List(Of Byte)(Rec.Skip(Start).Take(Count))))
        End Sub

        ''' <summary>
        ''' The first place where the marker starts a whole header. Its ConfigSize is used when it
        ''' fits within the block, else the calibration runs to the end of the block.
        ''' </summary>
        Private Function FindCalibration() As Byte()
            For Each Block As KeyValuePair(Of UInt32, List(Of Byte)) In m_Blocks
                Dim Data As Byte() = Block.Value.ToArray()
                For Pos As Integer = 0 To Data.Length - HEADER_LEN
                    If IsMarkerAt(Data, Pos) Then
                        Dim Size As Integer = BitConverter.ToUInt16(Data, Pos + CONFIG_SIZE_OFFSET)
                        If Size < HEADER_LEN OrElse Pos + Size > Data.Length Then Size = Data.Length - Pos
                        Dim Cal(Size - 1) As Byte
                        Array.Copy(Data, Pos, Cal, 0, Size)
                        Return Cal
                    End If
                Next
            Next
            Return Nothing
        End Function

        Private Shared Function IsMarkerAt(ByVal Data As Byte(), ByVal Pos As Integer) As Boolean
            For i As Integer = 0 To CalMarker.Length - 1
                If Data(Pos + i) <> CalMarker(i) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
