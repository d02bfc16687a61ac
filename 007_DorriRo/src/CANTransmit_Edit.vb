''' <summary>
''' Edits the eight data bytes of a CAN transmit message, along with its decimal display settings,
''' in a dialog that shows the same payload several ways at once. The payload is held as one 64-bit
''' value in m_i64BitValue, with Data(0) as its most significant byte. Load packs the message's
''' bytes into that value and fills every box from it. Each box edit goes through
''' txtValue_TextChanged, which rebuilds the 64-bit value from the edited group and then rewrites
''' every other group from it. OK unpacks the value back into the message and raises
''' TransmitMessage_Updated.
''' </summary>
Public Class CANTransmit_Edit

  ' ----------------------------------------------------------------------------------------------------
  ' Class variables
  Private m_oTransmitMessage As CANTransmit.TransmitMessage
  Private m_iLastMessageID As Integer
  Private m_iLastDLC As Integer
  Private m_iLastRate As Integer

  ''' <summary>
  ''' Set while txtValue_TextChanged is rewriting the boxes, so the TextChanged events those writes
  ''' fire return at once instead of parsing the boxes again.
  ''' </summary>
  Private m_bMessageChangeInProgress_Internal As Boolean
  ''' <summary>
  ''' Set while chkSigned_CheckedChanged reinterprets the decimal boxes between signed and unsigned
  ''' text. The bits stay the same, so txtValue_TextChanged must not reparse them.
  ''' </summary>
  Private m_bMessageChangeInProgress_External As Boolean
  ''' <summary>
  ''' Single source of truth for the payload: byte 0 sits in bits 56-63 and byte 7 in bits 0-7.
  ''' Every box is derived from it, and OK writes it back to the message.
  ''' </summary>
  Private m_i64BitValue As Int64

  ''' <summary>
  ''' Raised only from OKCmd_Click, carrying the same message object that was passed to the
  ''' constructor, now updated in place.
  ''' </summary>
  Public Event TransmitMessage_Updated(ByVal oTransmitMessage As CANTransmit.TransmitMessage)

  ' ----------------------------------------------------------------------------------------------------
  ' Constructor
  Public Sub New(ByVal oTransmitMessage As CANTransmit.TransmitMessage)
    InitializeComponent()
    ' The dialog keeps a reference to the caller's message and changes it only when OK is pressed,
    ' so cancelling leaves the message as it was.
    m_oTransmitMessage = oTransmitMessage
  End Sub

  ' ----------------------------------------------------------------------------------------------------
  ' Form Methods

  ' --------------------------------------------------
  ' CANTransmit_Edit_Load
  Private Sub CANTransmit_Edit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    ' Formats the message ID as three uppercase hex digits in the title, so an ID of 5 shows as
    ' 0x005 and an ID of 419 as 0x1A3.
    Me.Text = String.Format("Edit Transmit Message ({0} - 0x{1})", m_oTransmitMessage.Name, m_oTransmitMessage.MessageID.ToString("X3"))
    cmbDecimalDataType.Items.Add("Byte")
    cmbDecimalDataType.Items.Add("16 Bit")
    cmbDecimalDataType.Items.Add("32 Bit")
    cmbDecimalDataType.Items.Add("64 Bit")
    ' Setting Text to a listed item selects that item, which fires
    ' cmbDecimalDataType_SelectedIndexChanged and shows the byte boxes by default.
    cmbDecimalDataType.Text = "Byte"
    chkSigned.Checked = m_oTransmitMessage.DecimalSignedValue

    ' Restores the display type saved on the message. With no Case Else, any unmatched value keeps
    ' the "Byte" default set above.
    Select Case m_oTransmitMessage.DecimalDisplayType
      Case CANTransmit.enumDecimalDisplayType.DecByte : cmbDecimalDataType.Text = "Byte"
      Case CANTransmit.enumDecimalDisplayType.Dec16Bit : cmbDecimalDataType.Text = "16 Bit"
      Case CANTransmit.enumDecimalDisplayType.Dec32Bit : cmbDecimalDataType.Text = "32 Bit"
      Case CANTransmit.enumDecimalDisplayType.Dec64Bit : cmbDecimalDataType.Text = "64 Bit"
    End Select

    ' Reads Data(0) through Data(7), so the message's Data must hold at least eight elements. Each
    ' one is widened to Int64 before shifting, so the shifts below do not lose bits.
    Dim i64Byte0 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(0))
    Dim i64Byte1 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(1))
    Dim i64Byte2 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(2))
    Dim i64Byte3 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(3))
    Dim i64Byte4 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(4))
    Dim i64Byte5 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(5))
    Dim i64Byte6 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(6))
    Dim i64Byte7 As Int64 = Convert.ToInt64(m_oTransmitMessage.Data(7))
    ' Packs the bytes big-endian. For example, Data = 01 02 03 04 05 06 07 08 becomes
    ' &H0102030405060708. If Data(0) is &H80 or more, the result is a negative Int64.
    m_i64BitValue = i64Byte0 << 56 Or i64Byte1 << 48 Or i64Byte2 << 40 Or i64Byte3 << 32 Or i64Byte4 << 24 Or i64Byte5 << 16 Or i64Byte6 << 8 Or i64Byte7 << 0

    m_iLastMessageID = m_oTransmitMessage.MessageID
    m_iLastDLC = m_oTransmitMessage.DLC
    m_iLastRate = m_oTransmitMessage.Rate

    ' Called with no sender, so the parsing region is skipped and every box is simply filled from
    ' m_i64BitValue. This runs before the handlers below are attached, so these initial writes do
    ' not trigger parsing.
    txtValue_TextChanged(Nothing, New System.EventArgs)

    ' All hex and decimal boxes share one handler, which uses the sender's control name to decide
    ' how to read the edited group.
    AddHandler txtHexByteValue1.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue2.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue3.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue4.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue5.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue6.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue7.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtHexByteValue8.TextChanged, AddressOf txtValue_TextChanged

    AddHandler txtDecByteValue1.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue2.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue3.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue4.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue5.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue6.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue7.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecByteValue8.TextChanged, AddressOf txtValue_TextChanged

    ' The four 16-bit boxes hold words 0-3, with word 0 in bits 48-63.
    AddHandler txtDecInt16Value1.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecInt16Value2.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecInt16Value3.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecInt16Value4.TextChanged, AddressOf txtValue_TextChanged

    ' The two 32-bit boxes hold the high half (bits 32-63) and the low half (bits 0-31).
    AddHandler txtDecInt32Value1.TextChanged, AddressOf txtValue_TextChanged
    AddHandler txtDecInt32Value2.TextChanged, AddressOf txtValue_TextChanged

    ' The single 64-bit box shows the whole payload as one signed Int64.
    AddHandler txtDecInt64Value.TextChanged, AddressOf txtValue_TextChanged

  End Sub

  ' ----------------------------------------------------------------------------------------------------
  ' Control Methods

  ' --------------------------------------------------
  ' chkSigned_CheckedChanged
  Private Sub chkSigned_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSigned.CheckedChanged
    ' Only the text is reinterpreted here; m_i64BitValue does not change, so the guard stops these
    ' writes from being parsed back.
    m_bMessageChangeInProgress_External = True

    If chkSigned.Checked Then
      ' Switching to signed turns each byte of 128 or more into its two's-complement negative. For
      ' example, 200 becomes 200 - 256 = -56 and 255 becomes -1, while 127 stays 127.
      If Convert.ToInt64(txtDecByteValue1.Text) >= 128 Then txtDecByteValue1.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue1.Text) - (256))
      If Convert.ToInt64(txtDecByteValue2.Text) >= 128 Then txtDecByteValue2.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue2.Text) - (256))
      If Convert.ToInt64(txtDecByteValue3.Text) >= 128 Then txtDecByteValue3.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue3.Text) - (256))
      If Convert.ToInt64(txtDecByteValue4.Text) >= 128 Then txtDecByteValue4.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue4.Text) - (256))
      If Convert.ToInt64(txtDecByteValue5.Text) >= 128 Then txtDecByteValue5.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue5.Text) - (256))
      If Convert.ToInt64(txtDecByteValue6.Text) >= 128 Then txtDecByteValue6.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue6.Text) - (256))
      If Convert.ToInt64(txtDecByteValue7.Text) >= 128 Then txtDecByteValue7.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue7.Text) - (256))
      If Convert.ToInt64(txtDecByteValue8.Text) >= 128 Then txtDecByteValue8.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue8.Text) - (256))

      ' Applies the same rule to 16-bit words at 32768. For example, 40000 becomes 40000 - 65536 =
      ' -25536.
      If Convert.ToInt64(txtDecInt16Value1.Text) >= 32768 Then txtDecInt16Value1.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value1.Text) - (65536))
      If Convert.ToInt64(txtDecInt16Value2.Text) >= 32768 Then txtDecInt16Value2.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value2.Text) - (65536))
      If Convert.ToInt64(txtDecInt16Value3.Text) >= 32768 Then txtDecInt16Value3.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value3.Text) - (65536))
      If Convert.ToInt64(txtDecInt16Value4.Text) >= 32768 Then txtDecInt16Value4.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value4.Text) - (65536))

      ' Applies the same rule to 32-bit halves at 2147483648. For example, 3000000000 becomes
      ' -1294967296.
      If Convert.ToInt64(txtDecInt32Value1.Text) >= 2147483648 Then txtDecInt32Value1.Text = Convert.ToString(Convert.ToInt64(txtDecInt32Value1.Text) - (4294967296))
      If Convert.ToInt64(txtDecInt32Value2.Text) >= 2147483648 Then txtDecInt32Value2.Text = Convert.ToString(Convert.ToInt64(txtDecInt32Value2.Text) - (4294967296))

    Else
      ' Switching back to unsigned adds the range size to negative values, reversing the step
      ' above. For example, -56 + 256 = 200 and -1 + 256 = 255. The 64-bit box is not touched in
      ' either direction.
      If Convert.ToInt64(txtDecByteValue1.Text) < 0 Then txtDecByteValue1.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue1.Text) + 256)
      If Convert.ToInt64(txtDecByteValue2.Text) < 0 Then txtDecByteValue2.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue2.Text) + 256)
      If Convert.ToInt64(txtDecByteValue3.Text) < 0 Then txtDecByteValue3.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue3.Text) + 256)
      If Convert.ToInt64(txtDecByteValue4.Text) < 0 Then txtDecByteValue4.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue4.Text) + 256)
      If Convert.ToInt64(txtDecByteValue5.Text) < 0 Then txtDecByteValue5.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue5.Text) + 256)
      If Convert.ToInt64(txtDecByteValue6.Text) < 0 Then txtDecByteValue6.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue6.Text) + 256)
      If Convert.ToInt64(txtDecByteValue7.Text) < 0 Then txtDecByteValue7.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue7.Text) + 256)
      If Convert.ToInt64(txtDecByteValue8.Text) < 0 Then txtDecByteValue8.Text = Convert.ToString(Convert.ToInt64(txtDecByteValue8.Text) + 256)

      If Convert.ToInt64(txtDecInt16Value1.Text) < 0 Then txtDecInt16Value1.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value1.Text) + 65536)
      If Convert.ToInt64(txtDecInt16Value2.Text) < 0 Then txtDecInt16Value2.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value2.Text) + 65536)
      If Convert.ToInt64(txtDecInt16Value3.Text) < 0 Then txtDecInt16Value3.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value3.Text) + 65536)
      If Convert.ToInt64(txtDecInt16Value4.Text) < 0 Then txtDecInt16Value4.Text = Convert.ToString(Convert.ToInt64(txtDecInt16Value4.Text) + 65536)

      If Convert.ToInt64(txtDecInt32Value1.Text) < 0 Then txtDecInt32Value1.Text = Convert.ToString(Convert.ToInt64(txtDecInt32Value1.Text) + 4294967296)
      If Convert.ToInt64(txtDecInt32Value2.Text) < 0 Then txtDecInt32Value2.Text = Convert.ToString(Convert.ToInt64(txtDecInt32Value2.Text) + 4294967296)
    End If

    m_bMessageChangeInProgress_External = False
  End Sub

  ' --------------------------------------------------
  ' txtValue_TextChanged
  Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Reentrancy guard: this handler writes into every box, and each write raises TextChanged back
    ' into this same method.
    If m_bMessageChangeInProgress_Internal = True Then Exit Sub
    If m_bMessageChangeInProgress_External = True Then Exit Sub
    m_bMessageChangeInProgress_Internal = True

    ' A null sender comes only from the Load call, and it means refresh the boxes without reading
    ' any of them.
    If (Not sender Is Nothing) Then
      Dim oTextBox As TextBox = CType(sender, TextBox)
#Region "Set internal Int64 value based on sender type"
      ' The name prefixes are distinct, so at most one of the following blocks runs per edit. If
      ' the edited text does not parse, m_i64BitValue keeps its previous value and the refresh
      ' below puts the last valid text back into the box.
      If oTextBox.Name.StartsWith("txtHexByteValue") Then
        ' Set internal Int64 value from Hex text boxes
        Dim sHexString As String = oTextBox.Text.ToLower.Replace("0x", "")
        Dim numStyle As Globalization.NumberStyles = Globalization.NumberStyles.AllowHexSpecifier
        Dim cultureInfo As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        Dim bInteger As Byte = 0
        ' Only the edited box is checked here, against the 0-FF byte range. The other seven hex
        ' boxes are then parsed directly, on the assumption that they still hold text from the
        ' last refresh.
        If Byte.TryParse(sHexString, numStyle, cultureInfo, bInteger) = True Then
          Dim i64Byte0 As Int64 = Byte.Parse(txtHexByteValue1.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte1 As Int64 = Byte.Parse(txtHexByteValue2.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte2 As Int64 = Byte.Parse(txtHexByteValue3.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte3 As Int64 = Byte.Parse(txtHexByteValue4.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte4 As Int64 = Byte.Parse(txtHexByteValue5.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte5 As Int64 = Byte.Parse(txtHexByteValue6.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte6 As Int64 = Byte.Parse(txtHexByteValue7.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          Dim i64Byte7 As Int64 = Byte.Parse(txtHexByteValue8.Text.ToLower.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
          ' Rebuilds the value from all eight hex boxes in the same big-endian order used at load.
          m_i64BitValue = i64Byte0 << 56 Or i64Byte1 << 48 Or i64Byte2 << 40 Or i64Byte3 << 32 Or i64Byte4 << 24 Or i64Byte5 << 16 Or i64Byte6 << 8 Or i64Byte7 << 0
        End If
      End If

      If oTextBox.Name.StartsWith("txtDecByteValue") Then
        ' Singned bytes need to be handled differently to unsigned bytes.
        If chkSigned.Checked = False Then
          ' Set internal Int64 value from unsigned decimal byte text boxes
          Dim sByteString As String = oTextBox.Text
          Dim bInteger As Byte = 0
          ' In unsigned mode, a byte box must parse as 0-255. Text such as "256" or "-1" fails
          ' this check and is replaced on refresh.
          If Byte.TryParse(sByteString, bInteger) = True Then
            Dim i64Byte0 As Int64 = Convert.ToInt64(txtDecByteValue1.Text)
            Dim i64Byte1 As Int64 = Convert.ToInt64(txtDecByteValue2.Text)
            Dim i64Byte2 As Int64 = Convert.ToInt64(txtDecByteValue3.Text)
            Dim i64Byte3 As Int64 = Convert.ToInt64(txtDecByteValue4.Text)
            Dim i64Byte4 As Int64 = Convert.ToInt64(txtDecByteValue5.Text)
            Dim i64Byte5 As Int64 = Convert.ToInt64(txtDecByteValue6.Text)
            Dim i64Byte6 As Int64 = Convert.ToInt64(txtDecByteValue7.Text)
            Dim i64Byte7 As Int64 = Convert.ToInt64(txtDecByteValue8.Text)
            m_i64BitValue = i64Byte0 << 56 Or i64Byte1 << 48 Or i64Byte2 << 40 Or i64Byte3 << 32 Or i64Byte4 << 24 Or i64Byte5 << 16 Or i64Byte6 << 8 Or i64Byte7 << 0
          End If
        Else
          ' Set internal Int64 value from signed decimal byte text boxes
          Dim sByteString As String = oTextBox.Text
          Dim bInteger As SByte = 0
          ' In signed mode, a byte box must parse as -128 to 127. The boxes are read as Int64 and
          ' mapped back to 0-255 before packing.
          If SByte.TryParse(sByteString, bInteger) = True Then
            Dim i64Byte0 As Int64 = Convert.ToInt64(txtDecByteValue1.Text)
            Dim i64Byte1 As Int64 = Convert.ToInt64(txtDecByteValue2.Text)
            Dim i64Byte2 As Int64 = Convert.ToSByte(txtDecByteValue3.Text)
            Dim i64Byte3 As Int64 = Convert.ToInt64(txtDecByteValue4.Text)
            Dim i64Byte4 As Int64 = Convert.ToInt64(txtDecByteValue5.Text)
            Dim i64Byte5 As Int64 = Convert.ToInt64(txtDecByteValue6.Text)
            Dim i64Byte6 As Int64 = Convert.ToInt64(txtDecByteValue7.Text)
            Dim i64Byte7 As Int64 = Convert.ToInt64(txtDecByteValue8.Text)
            ' Negative bytes are turned back into 0-255 before shifting. Otherwise a sign-extended
            ' value would overwrite the higher bytes when ORed: -1 << 8 is &HFFFFFFFFFFFFFF00,
            ' while 255 << 8 is &HFF00.
            If i64Byte0 < 0 Then i64Byte0 = i64Byte0 + 256
            If i64Byte1 < 0 Then i64Byte1 = i64Byte1 + 256
            If i64Byte2 < 0 Then i64Byte2 = i64Byte2 + 256
            If i64Byte3 < 0 Then i64Byte3 = i64Byte3 + 256
            If i64Byte4 < 0 Then i64Byte4 = i64Byte4 + 256
            If i64Byte5 < 0 Then i64Byte5 = i64Byte5 + 256
            If i64Byte6 < 0 Then i64Byte6 = i64Byte6 + 256
            If i64Byte7 < 0 Then i64Byte7 = i64Byte7 + 256
            m_i64BitValue = i64Byte0 << 56 Or i64Byte1 << 48 Or i64Byte2 << 40 Or i64Byte3 << 32 Or i64Byte4 << 24 Or i64Byte5 << 16 Or i64Byte6 << 8 Or i64Byte7 << 0
          End If

        End If

      End If

      If oTextBox.Name.StartsWith("txtDecInt16Value") Then
        ' As for single byte values, singned Int16's need to be handled differently to unsigned values.
        If chkSigned.Checked = False Then
          ' Set internal Int64 value from unsigned decimal 16 bit text boxes
          Dim sInt16String As String = oTextBox.Text
          Dim iInt16 As UShort = 0
          ' In unsigned mode, the edited 16-bit box must parse as 0-65535 before the four words
          ' are recombined.
          If UShort.TryParse(sInt16String, iInt16) = True Then
            Dim i64Int16Value0 As Int64 = Convert.ToInt64(txtDecInt16Value1.Text)
            Dim i64Int16Value1 As Int64 = Convert.ToInt64(txtDecInt16Value2.Text)
            Dim i64Int16Value2 As Int64 = Convert.ToInt64(txtDecInt16Value3.Text)
            Dim i64Int16Value3 As Int64 = Convert.ToInt64(txtDecInt16Value4.Text)
            ' Packs the words with word 0 highest. For example, 1, 2, 3, 4 becomes
            ' &H0001000200030004.
            m_i64BitValue = (i64Int16Value0 << 48) Or (i64Int16Value1 << 32) Or (i64Int16Value2 << 16) Or (i64Int16Value3 << 0)
          End If
        Else
          ' Set internal Int64 value from signed decimal 16 bit text boxes
          Dim sInt16String As String = oTextBox.Text
          Dim iInt16 As Int16 = 0
          If Int16.TryParse(sInt16String, iInt16) = True Then
            Dim i64Int16Value0 As Int64 = Convert.ToInt64(txtDecInt16Value1.Text)
            Dim i64Int16Value1 As Int64 = Convert.ToInt64(txtDecInt16Value2.Text)
            Dim i64Int16Value2 As Int64 = Convert.ToInt64(txtDecInt16Value3.Text)
            Dim i64Int16Value3 As Int64 = Convert.ToInt64(txtDecInt16Value4.Text)
            ' Turns negative signed words back into their 16-bit pattern before shifting. For
            ' example, -1 becomes 65535 (&HFFFF), so the OR does not overwrite the words above it.
            If i64Int16Value0 < 0 Then i64Int16Value0 = i64Int16Value0 + 65536
            If i64Int16Value1 < 0 Then i64Int16Value1 = i64Int16Value1 + 65536
            If i64Int16Value2 < 0 Then i64Int16Value2 = i64Int16Value2 + 65536
            If i64Int16Value3 < 0 Then i64Int16Value3 = i64Int16Value3 + 65536
            m_i64BitValue = (i64Int16Value0 << 48) Or (i64Int16Value1 << 32) Or (i64Int16Value2 << 16) Or (i64Int16Value3 << 0)
          End If
        End If

      End If

      If oTextBox.Name.StartsWith("txtDecInt32Value") Then
        ' As for single byte values, signed Int32's need to be handled differently to unsigned values.
        If chkSigned.Checked = False Then
          ' Set internal Int64 value from unsigned decimal 32 bit text boxes
          Dim sInt32String As String = oTextBox.Text
          Dim iInt32 As UInt32 = 0
          ' In unsigned mode, the edited 32-bit box must parse as 0 to 4294967295.
          If UInt32.TryParse(sInt32String, iInt32) = True Then
            Dim i64Int32Value0 As Int64 = Convert.ToInt64(txtDecInt32Value1.Text)
            Dim i64Int32Value1 As Int64 = Convert.ToInt64(txtDecInt32Value2.Text)
            ' The high half occupies bits 32-63. A high half of 2147483648 or more sets the sign
            ' bit of the result.
            m_i64BitValue = (i64Int32Value0 << 32) Or (i64Int32Value1 << 0)
          End If
        Else
          ' Set internal Int64 value from signed decimal 32 bit text boxes
          Dim sInt32String As String = oTextBox.Text
          Dim iInt32 As Int32 = 0
          If Int32.TryParse(sInt32String, iInt32) = True Then
            Dim i64Int32Value0 As Int64 = Convert.ToInt64(txtDecInt32Value1.Text)
            Dim i64Int32Value1 As Int64 = Convert.ToInt64(txtDecInt32Value2.Text)
            ' Turns negative signed halves back into their 32-bit pattern. For example, -1 becomes
            ' 4294967295 (&HFFFFFFFF).
            If (i64Int32Value0 < 0) Then i64Int32Value0 += 4294967296
            If (i64Int32Value1 < 0) Then i64Int32Value1 += 4294967296
            m_i64BitValue = (i64Int32Value0 << 32) Or (i64Int32Value1 << 0)
          End If
        End If

      End If

      If oTextBox.Name.StartsWith("txtDecInt64Value") Then
        ' Set internal Int64 value from decimal 64 bit text box
        Dim sInt64String As String = oTextBox.Text
        Dim iInt64 As Int64 = 0
        ' The 64-bit box already holds the whole payload as a signed Int64, so no sign mapping is
        ' needed. Text outside the Int64 range fails TryParse and the previous value is kept.
        If Int64.TryParse(sInt64String, iInt64) = True Then
          m_i64BitValue = Convert.ToInt64(txtDecInt64Value.Text)
        End If
      End If

#End Region

    End If

#Region "Set all other values based on internal Int64 value"
    ' Create all other numbers from 64 bit value
    Dim i64OutByte0 As Int64 = (m_i64BitValue >> 56) And &HFFL
    Dim i64OutByte1 As Int64 = (m_i64BitValue >> 48) And &HFFL
    Dim i64OutByte2 As Int64 = (m_i64BitValue >> 40) And &HFFL
    Dim i64OutByte3 As Int64 = (m_i64BitValue >> 32) And &HFFL
    Dim i64OutByte4 As Int64 = (m_i64BitValue >> 24) And &HFFL
    Dim i64OutByte5 As Int64 = (m_i64BitValue >> 16) And &HFFL
    Dim i64OutByte6 As Int64 = (m_i64BitValue >> 8) And &HFFL
    Dim i64OutByte7 As Int64 = (m_i64BitValue >> 0) And &HFFL
    ' The 16-bit and 32-bit fields are cut from the same value, so all groups describe the same
    ' eight bytes.
    Dim i64OutInt16Value0 As Int64 = (m_i64BitValue >> 48) And &HFFFFL
    Dim i64OutInt16Value1 As Int64 = (m_i64BitValue >> 32) And &HFFFFL
    Dim i64OutInt16Value2 As Int64 = (m_i64BitValue >> 16) And &HFFFFL
    Dim i64OutInt16Value3 As Int64 = (m_i64BitValue >> 0) And &HFFFFL
    Dim i64OutInt32Value0 As Int64 = (m_i64BitValue >> 32) And &HFFFFFFFFL
    Dim i64OutInt32Value1 As Int64 = (m_i64BitValue >> 0) And &HFFFFFFFFL

    ' Set Hex values.
    txtHexByteValue1.Text = i64OutByte0.ToString("X2")
    txtHexByteValue2.Text = i64OutByte1.ToString("X2")
    txtHexByteValue3.Text = i64OutByte2.ToString("X2")
    txtHexByteValue4.Text = i64OutByte3.ToString("X2")
    txtHexByteValue5.Text = i64OutByte4.ToString("X2")
    txtHexByteValue6.Text = i64OutByte5.ToString("X2")
    txtHexByteValue7.Text = i64OutByte6.ToString("X2")
    txtHexByteValue8.Text = i64OutByte7.ToString("X2")
    ' For values below &H10, whose text starts with a padding zero, this puts the caret after both
    ' digits, since the Text assignment above moves it.
    If i64OutByte0 < 16 Then txtHexByteValue1.SelectionStart = 2
    If i64OutByte1 < 16 Then txtHexByteValue2.SelectionStart = 2
    If i64OutByte2 < 16 Then txtHexByteValue3.SelectionStart = 2
    If i64OutByte3 < 16 Then txtHexByteValue4.SelectionStart = 2
    If i64OutByte4 < 16 Then txtHexByteValue5.SelectionStart = 2
    If i64OutByte5 < 16 Then txtHexByteValue6.SelectionStart = 2
    If i64OutByte6 < 16 Then txtHexByteValue7.SelectionStart = 2
    If i64OutByte7 < 16 Then txtHexByteValue8.SelectionStart = 2

    ' Set unsigned decimal values.
    If chkSigned.Checked = False Then
      ' Unsigned mode shows each field's raw masked value: bytes as 0-255, words as 0-65535 and
      ' halves as 0 to 4294967295.
      txtDecByteValue1.Text = i64OutByte0.ToString
      txtDecByteValue2.Text = i64OutByte1.ToString
      txtDecByteValue3.Text = i64OutByte2.ToString
      txtDecByteValue4.Text = i64OutByte3.ToString
      txtDecByteValue5.Text = i64OutByte4.ToString
      txtDecByteValue6.Text = i64OutByte5.ToString
      txtDecByteValue7.Text = i64OutByte6.ToString
      txtDecByteValue8.Text = i64OutByte7.ToString

      txtDecInt16Value1.Text = i64OutInt16Value0.ToString
      txtDecInt16Value2.Text = i64OutInt16Value1.ToString
      txtDecInt16Value3.Text = i64OutInt16Value2.ToString
      txtDecInt16Value4.Text = i64OutInt16Value3.ToString

      txtDecInt32Value1.Text = i64OutInt32Value0.ToString
      txtDecInt32Value2.Text = i64OutInt32Value1.ToString

    Else
      ' Set signed decimal values.
      txtDecByteValue1.Text = IIf(i64OutByte0 - 1 < 127, i64OutByte0, i64OutByte0 - 255 - 1).ToString
      txtDecByteValue2.Text = IIf(i64OutByte1 - 1 < 127, i64OutByte1, i64OutByte1 - 255 - 1).ToString
      txtDecByteValue3.Text = IIf(i64OutByte2 - 1 < 127, i64OutByte2, i64OutByte2 - 255 - 1).ToString
      txtDecByteValue4.Text = IIf(i64OutByte3 - 1 < 127, i64OutByte3, i64OutByte3 - 255 - 1).ToString
      txtDecByteValue5.Text = IIf(i64OutByte4 - 1 < 127, i64OutByte4, i64OutByte4 - 255 - 1).ToString
      txtDecByteValue6.Text = IIf(i64OutByte5 - 1 < 127, i64OutByte5, i64OutByte5 - 255 - 1).ToString
      txtDecByteValue7.Text = IIf(i64OutByte6 - 1 < 127, i64OutByte6, i64OutByte6 - 255 - 1).ToString
      txtDecByteValue8.Text = IIf(i64OutByte7 - 1 < 127, i64OutByte7, i64OutByte7 - 255 - 1).ToString

      ' The same rule applies for 16-bit words: values of 32768 or more have 65536 subtracted, so
      ' 40000 is shown as -25536.
      txtDecInt16Value1.Text = IIf(i64OutInt16Value0 - 1 < 32767, i64OutInt16Value0, i64OutInt16Value0 - 65535 - 1).ToString
      txtDecInt16Value2.Text = IIf(i64OutInt16Value1 - 1 < 32767, i64OutInt16Value1, i64OutInt16Value1 - 65535 - 1).ToString
      txtDecInt16Value3.Text = IIf(i64OutInt16Value2 - 1 < 32767, i64OutInt16Value2, i64OutInt16Value2 - 65535 - 1).ToString
      txtDecInt16Value4.Text = IIf(i64OutInt16Value3 - 1 < 32767, i64OutInt16Value3, i64OutInt16Value3 - 65535 - 1).ToString

      ' The same rule applies for 32-bit halves: values of 2147483648 or more have 4294967296
      ' subtracted, so 3000000000 is shown as -1294967296.
      txtDecInt32Value1.Text = IIf(i64OutInt32Value0 - 1 < 2147483647, i64OutInt32Value0, i64OutInt32Value0 - 4294967295 - 1).ToString
      txtDecInt32Value2.Text = IIf(i64OutInt32Value1 - 1 < 2147483647, i64OutInt32Value1, i64OutInt32Value1 - 4294967295 - 1).ToString

    End If
    ' The 64-bit box always shows the signed Int64, whatever the state of chkSigned. For example,
    ' a first byte of &HFF makes this number negative.
    txtDecInt64Value.Text = m_i64BitValue.ToString

#End Region

    ' Cleared only after every box has been written. From then on, user edits are parsed again.
    m_bMessageChangeInProgress_Internal = False
  End Sub

  ' --------------------------------------------------
  ' cmbDecimalDataType_SelectedIndexChanged
  Private Sub cmbDecimalDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDecimalDataType.SelectedIndexChanged
    ' Exactly one decimal group is visible, matching the combo's text. The hidden groups are still
    ' kept in sync by txtValue_TextChanged.
    txtDecByteValue1.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue2.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue3.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue4.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue5.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue6.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue7.Visible = cmbDecimalDataType.Text = "Byte"
    txtDecByteValue8.Visible = cmbDecimalDataType.Text = "Byte"

    txtDecInt16Value1.Visible = cmbDecimalDataType.Text = "16 Bit"
    txtDecInt16Value2.Visible = cmbDecimalDataType.Text = "16 Bit"
    txtDecInt16Value3.Visible = cmbDecimalDataType.Text = "16 Bit"
    txtDecInt16Value4.Visible = cmbDecimalDataType.Text = "16 Bit"

    txtDecInt32Value1.Visible = cmbDecimalDataType.Text = "32 Bit"
    txtDecInt32Value2.Visible = cmbDecimalDataType.Text = "32 Bit"

    txtDecInt64Value.Visible = cmbDecimalDataType.Text = "64 Bit"
  End Sub

  ' ----------------------------------------------------------------------------------------------------
  ' Button Methods

  ' --------------------------------------------------
  ' OKCmd_Click
  Private Sub OKCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click
    ' Saves the display choices back to the message so the next edit opens with the same signed
    ' setting and group.
    m_oTransmitMessage.DecimalSignedValue = chkSigned.Checked
    Select Case cmbDecimalDataType.Text
      Case "Byte" : m_oTransmitMessage.DecimalDisplayType = CANTransmit.enumDecimalDisplayType.DecByte
      Case "16 Bit" : m_oTransmitMessage.DecimalDisplayType = CANTransmit.enumDecimalDisplayType.Dec16Bit
      Case "32 Bit" : m_oTransmitMessage.DecimalDisplayType = CANTransmit.enumDecimalDisplayType.Dec32Bit
      Case "64 Bit" : m_oTransmitMessage.DecimalDisplayType = CANTransmit.enumDecimalDisplayType.Dec64Bit
    End Select

    ' Unpacks m_i64BitValue in the same big-endian order used at load, so Data(0) gets bits 56-63.
    ' The &HFF mask keeps each value in 0-255, which Convert.ToByte accepts.
    m_oTransmitMessage.Data(0) = Convert.ToByte((m_i64BitValue >> 56) And &HFFL)
    m_oTransmitMessage.Data(1) = Convert.ToByte((m_i64BitValue >> 48) And &HFFL)
    m_oTransmitMessage.Data(2) = Convert.ToByte((m_i64BitValue >> 40) And &HFFL)
    m_oTransmitMessage.Data(3) = Convert.ToByte((m_i64BitValue >> 32) And &HFFL)
    m_oTransmitMessage.Data(4) = Convert.ToByte((m_i64BitValue >> 24) And &HFFL)
    m_oTransmitMessage.Data(5) = Convert.ToByte((m_i64BitValue >> 16) And &HFFL)
    m_oTransmitMessage.Data(6) = Convert.ToByte((m_i64BitValue >> 8) And &HFFL)
    m_oTransmitMessage.Data(7) = Convert.ToByte((m_i64BitValue >> 0) And &HFFL)

    ' Listeners receive the same object the dialog was constructed with, now carrying the edited
    ' bytes and display settings.
    RaiseEvent TransmitMessage_Updated(m_oTransmitMessage)
  End Sub

End Class
