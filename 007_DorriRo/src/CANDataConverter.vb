' Pulls one CAN signal out of an 8-byte payload and returns raw * Gain + offset. The payload is
' read as a 64-bit little-endian word. Big-endian signals are taken after reversing the bytes and
' counting the start bit from the top, while little-endian signals are masked in place. The field
' is then interpreted by width band: up to 8, 16 or 32 bits.
Imports DBC_ReadWriter

Public Module CANDataConverter

	Public Function ConvertRawToUser(ByVal Data() As Byte, ByVal Signed As Boolean, ByVal BigEndian As Boolean, ByVal Start As Integer, ByVal Len As Integer, ByVal Gain As Double, ByVal offset As Double) As Double
		' Data must hold at least 8 bytes from index 0.
		Dim conv As ULong = BitConverter.ToUInt64(Data, 0)
		Dim mask As ULong
		If BigEndian Then
			' After the reversal byte 0 is the most significant byte, so Start=0, Len=8 gives
			' shift 56 and returns byte 0 whole.
			Dim shift As Integer = 64 - (Start + Len)
			Dim tmp() As Byte = BitConverter.GetBytes(conv)
			Array.Reverse(tmp)
			conv = BitConverter.ToUInt64(tmp, 0)
			conv = conv >> shift
			mask = CLng(2 ^ Len) - 1
			conv = conv And mask
		Else
			' Example: Start=8, Len=4 gives mask &HF00, so the result is the low nibble of byte 1.
			mask = (CLng(2 ^ Len) - 1) << Start
			conv = (conv And mask) >> Start
		End If
		If Len <= 8 Then
			If Signed Then
				' A set top bit means negative: with Len=4, raw 14 becomes 14 - 16 = -2 before
				' scaling.
				Return ((CDbl(conv) - If((CULng(2 ^ (Len - 1)) And conv) <> 0, 2 ^ Len, 0.0)) * Gain) + offset
			Else
				Return (conv * Gain) + offset
			End If
		ElseIf Len <= 16 Then
			If BigEndian Then
				If Signed AndAlso (CULng(2 ^ (Len - 1)) And conv) <> 0 Then
					conv = conv Or ((Not CULng(2 ^ Len - 1)) And &HFFFFUL)
				End If
				Dim tmp() As Byte = BitConverter.GetBytes(CType(conv, UShort))
				If Signed Then
					Return (BitConverter.ToInt16(tmp, 0) * Gain) + offset
				Else
					Return (BitConverter.ToUInt16(tmp, 0) * Gain) + offset
				End If
			Else
				If Signed Then
					If (CULng(2 ^ (Len - 1)) And conv) <> 0 Then
						mask = Not CULng(2 ^ Len - 1)
						conv = conv Or mask
					End If
					Return (BitConverter.ToInt16(BitConverter.GetBytes(CType(conv, UShort)), 0) * Gain) + offset
				Else
					Return (BitConverter.ToUInt16(BitConverter.GetBytes(CType(conv, UShort)), 0) * Gain) + offset
				End If
			End If
		ElseIf Len <= 32 Then
			If BigEndian Then
				Dim tmp() As Byte = BitConverter.GetBytes(CType(conv, UInteger))
				If Signed Then
					Return (BitConverter.ToInt32(tmp, 0) * Gain) + offset
				Else
					Return (BitConverter.ToUInt32(tmp, 0) * Gain) + offset
				End If
			Else
				Dim tmp() As Byte = BitConverter.GetBytes(CType(conv, UInteger))
				If Signed Then
					Return (BitConverter.ToInt32(tmp, 0) * Gain) + offset
				Else
					Return (BitConverter.ToUInt32(tmp, 0) * Gain) + offset
				End If
			End If
		End If
	End Function
End Module
