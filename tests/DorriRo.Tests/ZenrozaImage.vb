Imports System.Text

''' <summary>
''' Builds a calibration image as a controller holds it, header version 14, for FlashConfig to load.
''' Little-endian, packed. A 128-byte header (company, product, serial, config name, build date and
''' time as 12-byte strings at 0 to 60; version major and minor at 72 and 73; header version at 74;
''' the record counts at 78 to 118; flags, max outputs and the checksum at 124 to 126), 512 bytes of
''' notes, then the records of each Kind in the order below, each with its size and name offset from
''' Layout (sizes for header versions 9 and up). The checksum is the 16-bit sum of every word but the
''' one at byte 126.
''' </summary>
Friend Class ZenrozaImage
    Public NotInheritable Class Kind
        Public Const Tab = 0, Group = 1, Source = 2, Input = 3, Var8 = 4, Var16 = 5, Var32 = 6, Conf8 = 7,
            Conf16 = 8, Conf32 = 9, ConfFloat = 10, GearTable = 11, Interp = 12, CANIn = 13, CANOut = 14,
            StrTable = 15, BitField = 16, Logger = 17, FuncTest = 18, GearMap = 19, Map3D = 20
    End Class
    ' Per kind: the header offset of its count, the record size, the name offset, and the offset of
    ' a Single gain that Add sets to 1 so that the record loads (-1 for none). Add also gives an
    ' interpolation table a length of 1 and its Y gain 1, and an input the divider 1.
    Private Shared ReadOnly Layout(,) As Integer = {{80, 20, 0, -1}, {82, 20, 0, -1}, {84, 44, 0, 20},
        {86, 192, 0, -1}, {88, 48, 8, 36}, {90, 48, 8, 36}, {92, 48, 8, 36}, {94, 56, 4, 32}, {96, 44, 4, 32},
        {98, 44, 4, 32}, {100, 56, 4, 32}, {102, 60, 0, 28}, {104, 200, 0, 56}, {78, 40, 0, -1},
        {106, 316, 4, -1}, {108, 48, 0, -1}, {110, 24, 0, -1}, {112, 32, 0, -1}, {114, 36, 0, -1},
        {116, 300, 0, -1}, {118, 346, 0, -1}}
    Private ReadOnly Records As New List(Of KeyValuePair(Of Integer, Byte()))
    Public ReadOnly Offsets As New Dictionary(Of String, Integer)
    Public Serial As String = "SN1"

    ''' <summary>Adds a zeroed record of kind K named Name, and hands it back to be filled.</summary>
    Public Function Add(ByVal K As Integer, ByVal Name As String) As Byte()
        Dim Rec(Layout(K, 1) - 1) As Byte
        Str(Rec, Layout(K, 2), Name)
        If Layout(K, 3) >= 0 Then BitConverter.GetBytes(1.0F).CopyTo(Rec, Layout(K, 3))
        If K = Kind.Interp Then W(Rec, 32, 1) : BitConverter.GetBytes(1.0F).CopyTo(Rec, 60)
        If K = Kind.Input Then W(Rec, 152, 1)
        Records.Add(New KeyValuePair(Of Integer, Byte())(K, Rec))
        Return Rec
    End Function

    ''' <summary>Writes 16-bit words from Offset on.</summary>
    Public Shared Sub W(ByVal Rec As Byte(), ByVal Offset As Integer, ParamArray Words() As Integer)
        For i As Integer = 0 To Words.Length - 1
            BitConverter.GetBytes(CShort(Words(i) << 16 >> 16)).CopyTo(Rec, Offset + i * 2)
        Next
    End Sub

    Public Shared Sub Str(ByVal Rec As Byte(), ByVal Offset As Integer, ByVal Text As String)
        Encoding.ASCII.GetBytes(Text).CopyTo(Rec, Offset)
    End Sub

    ''' <summary>
    ''' One or two records of every kind: a boost setting "Boost" (16-bit, type 31, gain 0.1, raw
    ''' 125), input "In1" (divider 10, units "bar") on source "Src1", and a 3 by 3 map "Map3" whose
    ''' x axis is linked to In1 (10, 20), y axis raw (1000, 2000) and cells in tenths (1.5 to 4.5).
    ''' </summary>
    Public Shared Function Sample() As ZenrozaImage
        Dim I As New ZenrozaImage
        W(I.Add(Kind.Tab, "Main"), 16, 1)
        W(I.Add(Kind.Group, "General"), 16, 1)
        Dim Src As Byte() = I.Add(Kind.Source, "Src1")
        W(Src, 16, &H100) : W(Src, 36, &H101)
        Dim Inp As Byte() = I.Add(Kind.Input, "In1")
        W(Inp, 16, &H100) : W(Inp, 152, 10) : Str(Inp, 130, "bar")
        W(I.Add(Kind.Var8, "V8"), 0, &H200)
        W(I.Add(Kind.Var16, "V16"), 0, &H202)
        W(I.Add(Kind.Var32, "V32"), 0, &H204)
        W(I.Add(Kind.Conf8, "C8"), 0, 1)
        Dim Boost As Byte() = I.Add(Kind.Conf16, "Boost")
        W(Boost, 0, 125) : W(Boost, 26, 31) : BitConverter.GetBytes(0.1F).CopyTo(Boost, 32) : W(Boost, 36, &H101)
        W(I.Add(Kind.Conf32, "C32"), 0, 7)
        I.Add(Kind.ConfFloat, "CF")
        W(I.Add(Kind.GearTable, "GT"), 16, 2)
        I.Add(Kind.Interp, "IT")
        W(I.Add(Kind.CANIn, "CANIn1"), 16, 0, &H80, &H100)
        W(I.Add(Kind.CANOut, "CANOut1"), 0, &H200)
        Dim S As Byte() = I.Add(Kind.StrTable, "Str")
        Str(S, 16, "hello") : W(S, 32, 15)
        W(I.Add(Kind.BitField, "Bits"), 16, &H200, 0, 3)
        I.Add(Kind.Logger, "Log1")
        W(I.Add(Kind.FuncTest, "Test1"), 16, 1)
        W(I.Add(Kind.GearMap, "GM"), 16, 2, 1)
        Dim Map As Byte() = I.Add(Kind.Map3D, "Map3")
        W(Map, 16, 3, 3) : W(Map, 44, 1, 0, 0, 0, 30, 31, &H101)
        W(Map, 58, 0, 100, 200) : W(Map, 58 + 24, 1000, 15, 25) : W(Map, 58 + 48, 2000, 35, 45)
        Return I
    End Function

    Public Function Build() As Byte()
        Dim Img As New List(Of Byte)(New Byte(640 - 1) {})
        Dim Hdr(127) As Byte
        Str(Hdr, 0, "Ixbedor Ltd") : Str(Hdr, 12, "TestBox") : Str(Hdr, 24, Serial) : Str(Hdr, 36, "Cal")
        Hdr(72) = 1 : W(Hdr, 74, 14)
        For Each R As KeyValuePair(Of Integer, Byte()) In Records.OrderBy(Function(x) x.Key)
            Hdr(Layout(R.Key, 0)) += CByte(1)
            Offsets(Encoding.ASCII.GetString(R.Value, Layout(R.Key, 2), 16).TrimEnd(Chr(0))) = Img.Count
            Img.AddRange(R.Value)
        Next
        Dim Bytes As Byte() = Img.ToArray()
        Hdr.CopyTo(Bytes, 0)
        Dim Sum As Integer = 0
        For i As Integer = 0 To Bytes.Length \ 2 - 1
            If i <> 63 Then Sum = (Sum + BitConverter.ToUInt16(Bytes, i * 2)) And &HFFFF
        Next
        W(Bytes, 126, Sum)
        Return Bytes
    End Function
End Class
