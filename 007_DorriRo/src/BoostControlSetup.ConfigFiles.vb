' Edits a controller configuration held in m_ConfigData, exchanges it with the controller over
' CAN, and saves or loads it as an XML file. NewCANData parses incoming frames. Words from the
' selected receive ID fill the OBDS or config word arrays until the last index arrives, and marker
' frames from other IDs offer auto-connect. UpdateAndSend copies the form fields back into
' m_ConfigData, serializes it, and transmits only the words that differ from the last received
' set. It then clears IsLoaded so the next config stream is accepted. SaveCfgCmdClick and LoadWcc
' use reflection to map the public properties of the config object to XML elements of the same
' name.
Imports Microsoft.Win32
Imports System.Windows.Forms.DataVisualization.Charting
Imports WeifenLuo.WinFormsUI.Docking
Imports ZalviRio
Imports CalnoLin
Imports System.Globalization
Imports System.Security.Cryptography

Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Xml

Partial Public Class BoostControlSetup
	Inherits DockContent


#Region "Auto connect"
#End Region

#Region "Form Routines"
	''' <summary>
	''' Fields are read bank by bank into flat arrays at index*11+jndex, so bank 0 fills slots 0–10
	''' and bank 1 fills slots 11–21. Any failed conversion jumps to the Catch before a single frame
	''' is sent.
	''' </summary>
	Private Sub UpdateAndSend()
		Try
			' Captured before CANConfigRx is overwritten below, so frames go to the ID the
			' controller currently listens on, even if the user has just edited it.
			Dim txID As UInt16 = m_ConfigData.CANConfigRx
			For index = 0 To 1 'for each bank
				For jndex = 0 To 10
					If index = 0 Then
						If m_SuperUser Then
							m_ConfigData.ValveDutyIn(index * 11 + jndex) = inValveDuty(index, jndex).Text
							m_ConfigData.ValveDutyOut(index * 11 + jndex) = outValveDuty(index, jndex).Text
							' Scaled by 100 before storing, e.g. 1.25 entered becomes 125.
							m_ConfigData.VBattAdjustment(index * 11 + jndex) = CDbl(VbattAdjust(index, jndex).Text) * 100
						End If
						m_ConfigData.InputPWM(index * 11 + jndex) = CDbl(InputPWM(index, jndex).Text) * 100
					Else
						If m_SuperUser Then
							m_ConfigData.ValveDutyIn(index * 11 + jndex) = CDbl(inValveDuty(index, jndex).Text) * 100
							m_ConfigData.ValveDutyOut(index * 11 + jndex) = CDbl(outValveDuty(index, jndex).Text) * 100
							m_ConfigData.VBattAdjustment(index * 11 + jndex) = VbattAdjust(index, jndex).Text
						End If
						m_ConfigData.InputPWM(index * 11 + jndex) = InputPWM(index, jndex).Text
					End If
					' Auto-map values are written only for config versions above 123, and only for
					' a super user.
					If m_ConfigData.ConfigVersion > 123 And m_SuperUser Then
						m_ConfigData.ValveAutoMap(index * 11 + jndex) = CDbl(ValveAutoMap(index, jndex).Text) * 100
					End If
				Next
			Next
			m_ConfigData.InputDutyFilterGain = DemFiltTxt.Text
			m_ConfigData.PWasteGateFilterGain = SysFiltTxt.Text
			If m_SuperUser Then
				m_ConfigData.ADC1RawMin = An1RawMinTxt.Text
				m_ConfigData.ADC1RawMax = An1RawMaxTxt.Text
				m_ConfigData.ADC1ScaledMin = An1ScalMinTxt.Text
				m_ConfigData.ADC1ScaledMax = An1ScalMaxTxt.Text
				m_ConfigData.ADC1AllowNeg = CByte(An1AllowNegChk.Checked)


				m_ConfigData.ADC2RawMin = An2RawMinTxt.Text
				m_ConfigData.ADC2RawMax = An2RawMaxTxt.Text
				m_ConfigData.ADC2ScaledMin = An2ScalMinTxt.Text
				m_ConfigData.ADC2ScaledMax = An2ScalMaxTxt.Text
				m_ConfigData.ADC2AllowNeg = CByte(An2AllowNegChk.Checked)

			End If

			' A leading "0x" is stripped before hex parsing, e.g. "0x7E8" becomes "7E8", which is
			' 2024.
			m_ConfigData.CANTx1 = UInt16.Parse(CANTx1Txt.Text.Replace("0x", ""), NumberStyles.HexNumber)
			m_ConfigData.CANTx2 = UInt16.Parse(CANTx2Txt.Text.Replace("0x", ""), NumberStyles.HexNumber)
			m_ConfigData.CANConfigTx = UInt16.Parse(CANCfgTxTxt.Text.Replace("0x", ""), NumberStyles.HexNumber)
			m_ConfigData.CANConfigRx = UInt16.Parse(CANCfgRxTxt.Text.Replace("0x", ""), NumberStyles.HexNumber)


			If m_ConfigData.ConfigVersion < 155 Then
				m_ConfigData.CANWord = CByte(FloatingCANCmb.SelectedIndex)
			End If

			If m_ConfigData.ConfigVersion > 139 Then
				m_ConfigData.CANTx3ID = UInt16.Parse(CANTx3Txt.Text.Replace("0x", ""), NumberStyles.HexNumber)
				m_ConfigData.CAN1TxInterval = CANTx1RateTxt.Text
				m_ConfigData.CAN2TxInterval = CANTx2RateTxt.Text
				m_ConfigData.CAN3TxInterval = CANTx3RateTxt.Text
				m_ConfigData.CANSelect1 = CByte(CANW1OptCmb.SelectedIndex)
				m_ConfigData.CANSelect2 = CByte(CANW2OptCmb.SelectedIndex)
				m_ConfigData.CANSelect3 = CByte(CANW3OptCmb.SelectedIndex)
				m_ConfigData.CANSelect4 = CByte(CANW4OptCmb.SelectedIndex)

				m_ConfigData.MaxTempToRun = MaxTempTxt.Text
				' Voltages are stored in tenths, e.g. 13.8 becomes 138.
				m_ConfigData.MaxVoltsToRun = CDbl(MaxVoltsTxt.Text) * 10
				m_ConfigData.MinVoltsToRun = CDbl(MinVoltsTxt.Text) * 10
				m_ConfigData.MaxRunToPTime = MaxRunToPTxt.Text
				m_ConfigData.PAchieveWindow = WindowDemPTxt.Text
				m_ConfigData.InstabilityCount = InstabMaxCountTxt.Text
				m_ConfigData.InstabilityWindow = InstabWindTxt.Text
				m_ConfigData.MinPWMToRun = MinPWMDutyTxt.Text
				m_ConfigData.MaxPWMToRun = MaxPWmDutyTxt.Text


			End If
			If m_ConfigData.ConfigVersion > 156 Then
				m_ConfigData.CANDutySID = UInt16.Parse(CANRxSidTxt.Text.Replace("0x", ""), NumberStyles.HexNumber)
				m_ConfigData.CANDutyDefault = CByte(CANDutyDefTxt.Text)
				m_ConfigData.UseCANDuty = CByte(CANDutyUseCmb.SelectedIndex)
				' The combo index is zero-based and the stored word is one-based. With nothing
				' selected the index is -1, giving 0, which the check below raises to 1.
				m_ConfigData.CANDutyWord = CByte(CANDutyWordCmb.SelectedIndex + 1)
				If m_ConfigData.CANDutyWord < 1 Then
					m_ConfigData.CANDutyWord = 1
				End If
				If m_ConfigData.CANDutyWord > 4 Then
					m_ConfigData.CANDutyWord = 4
				End If
			End If
			If m_ConfigData.ConfigVersion >= 161 Then
				m_ConfigData.FailSafeMode = CByte(FailSafeCmb.SelectedIndex)
			End If
			' The serialized struct is copied into a word array as long as ConfigWords. The last
			' word is then overwritten with the sum of all earlier words.
			Dim b = m_ConfigData.StructToByteArray()
			ReDim DirtyWords(m_ConfigData.ConfigWords.Length - 1)
			Buffer.BlockCopy(b, 0, DirtyWords, 0, b.Length)
			Dim trailer As UInt16 = 0
			For index = 0 To DirtyWords.Length - 2
				trailer += DirtyWords(index)
			Next
			DirtyWords(m_ConfigData.ConfigWords.Length - 1) = trailer


			Dim sendBA(7) As Byte
			For index = 0 To DirtyWords.Length - 1
				' Only words that differ from the set last received from the controller are
				' transmitted.
				If m_ConfigData.ConfigWords(index) = DirtyWords(index) Then Continue For
				'ok compare, we need to send
				Buffer.BlockCopy(BitConverter.GetBytes(index), 0, sendBA, 0, 2)
				Buffer.BlockCopy(DirtyWords, index * 2, sendBA, 2, 2)
				Buffer.BlockCopy(New Byte() {&HFE, &H5A}, 0, sendBA, 4, 2)
				CANWrapper.Instance().SendCANMsg(txID, sendBA, 8, 0, False, False)
				Threading.Thread.Sleep(5)
			Next
			' After the changed words, a closing frame is sent with zero index and value, the same
			' marker, and byte 7 set to 1.
			Array.Clear(sendBA, 0, sendBA.Length)
			Buffer.BlockCopy(New Byte() {&HFE, &H5A}, 0, sendBA, 4, 2)
			sendBA(7) = &H1
			CANWrapper.Instance().SendCANMsg(txID, sendBA, 8, 0, False, False)
			IsDirty = False
			EditLbl.Image = Nothing
			' Clearing IsLoaded lets NewCANData store the next incoming config words instead of
			' dropping them.
			IsLoaded = False
		Catch
			MsgBox("An Error occured, please check input values", MsgBoxStyle.OkOnly, "Error")
		End Try
	End Sub

	''' <summary>
	''' Frames from m_RxID are dispatched on bytes 4–5 read as a little-endian word. Any other ID is
	''' only checked for the controller marker.
	''' </summary>
	Public Sub NewCANData(CANMsg As iFaceCANMsg, CANTime As UInt32)
		Try
			If (CANMsg.ID = m_RxID) Then
				Select Case BitConverter.ToUInt16(CANMsg.Data, 4)
					Case &HBD5 'OBDS response header
						' Bytes 0–1 give the word index and bytes 2–3 its value. The set is
						' processed only when the last index arrives, so the words are expected to
						' end with that index.
						m_OBDS.OBDSWords(BitConverter.ToUInt16(CANMsg.Data, 0)) = BitConverter.ToUInt16(CANMsg.Data, 2)
						If BitConverter.ToUInt16(CANMsg.Data, 0) = m_OBDS.OBDSWords.Length - 1 Then
							m_OBDS.UpdateOBDS()
						End If
					' Bytes FE 5A read little-endian give &H5AFE, the same marker UpdateAndSend
					' writes.
					Case &H5AFE
						SW_VER = CANMsg.Data(6)
						' Byte 6 carries the version. A Config is created on first contact and
						' rebuilt when the reported version differs from the current one.
						If m_ConfigData Is Nothing Then
							m_ConfigData = New Config(SW_VER)
						ElseIf m_ConfigData.ConfigVersion <> SW_VER Then
							m_ConfigData = Nothing
							m_ConfigData = New Config(SW_VER)
						End If
						' A zero byte 7 calls CommsOK. Otherwise NoComms and HasCfgFail follow
						' only when byte 6 exceeds &H9F. Invoke runs these form updates on the
						' form's thread.
						If CANMsg.Data(7) = 0 Then
							Invoke(Sub() CommsOK())
							HasCfgFail = False
						Else
							If CANMsg.Data(6) > &H9F Then
								HasCfgFail = True
								Invoke(Sub() NoComms())
							Else
								Invoke(Sub() CommsOK())
								HasCfgFail = False
							End If
						End If

						' While IsLoaded is set, config words are dropped and UpdateConfig is not
						' re-run. UpdateAndSend clears the flag.
						If IsLoaded Then Return
						m_ConfigData.ConfigWords(BitConverter.ToUInt16(CANMsg.Data, 0)) = BitConverter.ToInt16(CANMsg.Data, 2)
						If BitConverter.ToUInt16(CANMsg.Data, 0) = m_ConfigData.ConfigWords.Length - 1 Then
							m_ConfigData.UpdateConfig()
							Invoke(Sub() UpdateConfig(False))
						End If
				End Select
			Else
				' Any other ID sending the marker on a received frame is recorded. m_FoundDone is
				' set on the first such frame, so the prompt is raised once.
				If (CANMsg.Data(4) = &HFE) And (CANMsg.Data(5) = &H5A) And CANMsg.Recieve Then
					m_FoundID = CUShort(CANMsg.ID)
					m_Found = True

					If m_Found And (m_FoundDone = False) Then
						m_FoundDone = True
						' The prompt runs on its own thread so the modal message box does not
						' block CAN handling.
						Dim nt As New Threading.Thread(AddressOf DoAutoConnect)
						nt.Start()
					End If
				End If
			End If


		Catch ex As Exception
			DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
		End Try
	End Sub

	Private Sub DoAutoConnect()
		' The ID is shown as three hex digits, e.g. 26 becomes "01A". On Yes, m_RxID switches so
		' later frames from that controller are parsed, and the combo is updated through Invoke
		' because this method runs off the form's thread.
		If Windows.Forms.DialogResult.Yes = MessageBox.Show("Ixbedor controller found on CAN ID 0x" & m_FoundID.ToString("X3") & " do you want to connect?", "Connect to Ixbedor controller", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
			m_RxID = m_FoundID
			Invoke(Sub()
				   CANConIDcmb.Text = m_FoundID.ToString("X3")
			   End Sub)
		End If
	End Sub

#End Region



#Region "Save/Open Config"
	''' <summary>
	''' Writes one element per public property of m_ConfigData under a WGC_CONFIG root, and
	''' remembers the chosen folder via SaveSetting.
	''' </summary>
	Public Sub SaveCfgCmdClick(sender As Object, e As EventArgs)
		Dim sfd As New SaveFileDialog
		sfd.InitialDirectory = GetSetting("ZalvaTia", "Directories", "WGCDir", "C:\")
		sfd.Filter = "Wastegate Controller Configuration (*.wcc)|*.wcc|All Files (*.*)|*.*"
		sfd.OverwritePrompt = True
		Dim writer As New XmlDocument()
		Try
			If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
				SaveSetting("ZalvaTia", "Directories", "WGCDir", Path.GetDirectoryName(sfd.FileName))
				Dim xmlDeclaration As XmlNode = writer.CreateXmlDeclaration("1.0", "UTF-16", Nothing)
				writer.AppendChild(xmlDeclaration)
				Dim root As XmlElement = writer.CreateElement("WGC_CONFIG")
				writer.AppendChild(root)
				Dim xe As XmlElement
				For Each pi As PropertyInfo In m_ConfigData.GetType.GetProperties()
					Try
						xe = writer.CreateElement(pi.Name)
						' An array's ToString returns its type name, which is how Int16 arrays are
						' detected and then written comma-separated. String arrays are appended as
						' empty elements.
						If (pi.GetValue(m_ConfigData, Nothing).ToString = "System.Int16[]") Then
							Dim t() As Short = pi.GetValue(m_ConfigData, Nothing)
							xe.InnerText = String.Join(Of Short)(",", t)
						ElseIf (pi.GetValue(m_ConfigData, Nothing).ToString = "System.String[]") Then

						Else
							xe.InnerText = pi.GetValue(m_ConfigData, Nothing).ToString
						End If
						root.AppendChild(xe)
					Catch ex As Exception
						' A failure whose inner message contains "not in this" skips only that
						' property. Any other failure is logged and rethrown to the outer handler,
						' which aborts the save.
						If Not ex.InnerException.Message.ToLower.Contains("not in this") Then
							DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
							Throw ex
						End If
					End Try
				Next
				writer.Save(sfd.FileName)
			End If
		Catch ex As Exception
			DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
			MsgBox("Unable to save configuration", MsgBoxStyle.OkOnly, "Error")
		End Try
	End Sub

	Public Sub OpenCfgCmdClick(sender As Object, e As EventArgs)
		Dim ofd As New OpenFileDialog
		ofd.InitialDirectory = GetSetting("ZalvaTia", "Directories", "WGCDir", "C:\")
		ofd.Filter = "Wastegate Controller Configuration (*.wcc)|*.wcc|Boost Control Configuration (*.bcc)|*.bcc|All files (*.*)|*.*"

		Try
			' Unsent edits are either sent first or discarded before a file replaces the form
			' contents.
			If IsDirty Then
				If MessageBox.Show("Click Yes to send changes before continuing, No to continue without sending", "Send Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
					UpdateAndSend()
				Else
					IsDirty = False
					EditLbl.Image = Nothing
				End If
			End If
			If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
				SaveSetting("ZalvaTia", "Directories", "WGCDir", Path.GetDirectoryName(ofd.FileName))
				' The choice rests on ".wcc" appearing anywhere in the name, so "a.wcc.bak" also
				' goes to LoadWcc and every other file goes to LoadBcc.
				If ofd.FileName.Contains(".wcc") Then
					LoadWcc(ofd.FileName)
				Else
					LoadBcc(ofd.FileName)
				End If
			End If
		Catch ex As Exception
			DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
			MsgBox("Unable to load configuration", MsgBoxStyle.OkOnly, "Error")
		End Try
	End Sub



	Private Function LoadWcc(ByVal filename As String) As Boolean
		Try
			Dim reader As New XmlDocument()
			' With no resolver, external resources referenced by the file are not fetched.
			reader.XmlResolver = Nothing
			reader.Load(filename)
			Dim element As XmlNode = reader.SelectSingleNode("/WGC_CONFIG")
			If m_ConfigData Is Nothing Then
				' Without a prior connection, a version-157 Config receives the loaded values.
				m_ConfigData = New Config(157)
			End If
			' Each child element is matched to the property of the same name and parsed according
			' to that property's type. Unmatched elements and unlisted types are ignored.
			For Each cn As XmlNode In element.ChildNodes
				For Each pi As PropertyInfo In m_ConfigData.GetType.GetProperties()
					If pi.Name = cn.Name Then
						' Serial and config version are never taken from the file, so they keep
						' the values already in m_ConfigData.
						If cn.Name.ToLower.Contains("serial") Then Exit For
						If cn.Name.ToLower.Contains("configversion") Then Exit For
						If pi.PropertyType Is GetType(String) Then
							pi.SetValue(m_ConfigData, cn.InnerText, Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(UInt32) Then
							pi.SetValue(m_ConfigData, UInteger.Parse(cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(Byte) Then
							pi.SetValue(m_ConfigData, Byte.Parse(cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(Boolean) Then
							pi.SetValue(m_ConfigData, Boolean.Parse(cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(Double) Then
							pi.SetValue(m_ConfigData, Double.Parse(cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(CANProcessorMessages.EndianType) Then
							pi.SetValue(m_ConfigData, System.Enum.Parse(GetType(CANProcessorMessages.EndianType), cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(Int16) Then
							pi.SetValue(m_ConfigData, Int16.Parse(cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType Is GetType(UInt16) Then
							pi.SetValue(m_ConfigData, UInt16.Parse(cn.InnerText), Nothing)
							Exit For
						End If
						If pi.PropertyType.ToString = "System.Int16[]" Then
							Dim temp(21) As Int16
							Dim values() As String = cn.InnerText.Split(",")
							' An array is applied only if it has exactly 22 values, the 2 banks ×
							' 11 slots that UpdateAndSend fills. Otherwise the property keeps its
							' value.
							If Not values.Length = 22 Then Exit For
							For i = 0 To 21
								temp(i) = Int16.Parse(values(i))
							Next
							pi.SetValue(m_ConfigData, temp, Nothing)
							Exit For
						End If
						Exit For
					End If
				Next
			Next

			' After the form is refreshed, the load is marked dirty, so it reaches the controller
			' only through UpdateAndSend.
			UpdateConfig(True)

			IsDirty = True
			EditLbl.Image = My.Resources.Edit
			Return True
		Catch ex As Exception
			DebugLog.Instance.LogException([Assembly].GetExecutingAssembly.ManifestModule.ScopeName, ex)
			MessageBox.Show("Unable to load Calibration, please check this is a valid calibration file", "Error Loading Calibration", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False
		End Try
	End Function
#End Region

End Class
