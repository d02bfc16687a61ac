' Builds one CAN frame from the text boxes and sends it through SendCANMsg, either once per
' send-button click or repeatedly on each run-timer tick. Both paths go through CreateSendMessage,
' so bad input shows the warning label instead of throwing. GetPersistString saves the field
' values for the docking layout, and the string constructor reads them back in the same order.
Imports CalnoLin.CANWrapper
Imports ZalviRio

Partial Public Class Simple_CAN_Send
	Inherits WeifenLuo.WinFormsUI.Docking.DockContent
	
	''' <summary>
	''' True while the run timer is sending; TsGoStopClick flips it together with the timer and the
	''' button image.
	''' </summary>
	Dim AutoRun As Boolean = False

    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()
	End Sub
	
    ''' <summary>
    ''' Restores a saved layout and expects exactly the 12 comma-separated parts that
    ''' GetPersistString writes, so a field containing a comma changes the split count and throws.
    ''' </summary>
    Public Sub New(ByVal PersistentString As String)
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

        Dim tmpArr As String() = PersistentString.Split(Char.Parse(","))
        If (tmpArr.Length <> 12) Then Throw New Exception("Splits wrong")
        ' Index 0 holds the "cansimpsend" tag, so field values start at index 1.
        CANIDTxt.Text = tmpArr(1)
        CANDLCTxt.Text = tmpArr(2)
        Data1Txt.Text = tmpArr(3)
        Data2Txt.Text = tmpArr(4)
        Data3Txt.Text = tmpArr(5)
        Data4Txt.Text = tmpArr(6)
        Data5Txt.Text = tmpArr(7)
        Data6Txt.Text = tmpArr(8)
        Data7Txt.Text = tmpArr(9)
        Data8Txt.Text = tmpArr(10)
        ExtIDChk.Checked = Boolean.Parse(tmpArr(11))

    End Sub
    
    Protected Overrides Function GetPersistString() As String
        Return "cansimpsend," & CANIDTxt.Text & "," & CANDLCTxt.Text & "," & Data1Txt.Text & "," & Data2Txt.Text & "," & Data3Txt.Text & "," & Data4Txt.Text & "," & Data5Txt.Text & "," & Data6Txt.Text & "," & Data7Txt.Text & "," & Data8Txt.Text & "," & ExtIDChk.Checked.ToString()
    End Function
	
    Sub TsGoStopClick(ByVal sender As Object, ByVal e As EventArgs)
        If (AutoRun = False) Then
            TsGoStop.Image = My.Resources._Stop
            RunTmr.Enabled = True
            AutoRun = True
        Else
            TsGoStop.Image = My.Resources.Play
            RunTmr.Enabled = False
            AutoRun = False
        End If
    End Sub
    
    Sub RunTmrTick(ByVal sender As Object, ByVal e As EventArgs)
        CreateSendMessage()
    End Sub
    
    Private Sub CreateSendMessage()
        Try
            ' AllowHexSpecifier rejects a "0x" prefix, so it is removed first: "0x1A" becomes "1A"
            ' and parses to 26.
            Dim CANID = UInteger.Parse(CANIDTxt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            ' DLC is parsed as decimal, unlike the ID and data bytes.
            Dim CANDLC = UInteger.Parse(CANDLCTxt.Text)
            ' All eight data bytes are parsed whatever the DLC, so an invalid unused field still
            ' fails the send.
            Dim CANData(7) As Byte
            CANData(0) = Byte.Parse(Data1Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(1) = Byte.Parse(Data2Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(2) = Byte.Parse(Data3Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(3) = Byte.Parse(Data4Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(4) = Byte.Parse(Data5Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(5) = Byte.Parse(Data6Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(6) = Byte.Parse(Data7Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
            CANData(7) = Byte.Parse(Data8Txt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)

            Instance.SendCANMsg(CANID, CANData, CANDLC, 0, ExtIDChk.Checked, False)
            ' The warning is cleared only on success, so the label reflects the latest attempt.
            WarnTsLabel.Visible = False
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            WarnTsLabel.Visible = True
        End Try
    End Sub
    
    Sub TsSendMsgClick(ByVal sender As Object, ByVal e As EventArgs)
        CreateSendMessage()
    End Sub
End Class
