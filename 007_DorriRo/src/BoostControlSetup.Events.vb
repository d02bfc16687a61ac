' Lets the user edit a device configuration on a docked form: it loads a saved text configuration
' file, tracks unsent edits and sends fixed 8-byte command frames over CAN. LoadBcc reads the file
' in a fixed order into m_ConfigData and the form's text boxes, then calls UpdateConfig and marks
' the data as changed. The form-wide IsDirty flag and the EditLbl edit icon are set by the edit
' handlers, checked before the CAN ID changes, and cleared by revert or a declined prompt. Command
' frames go through the CANWrapper singleton to m_ConfigData.CANConfigRx. The nested Config class
' sends every property read and write to one of three layout-specific stores, chosen by m_ConfVer.
Imports WeifenLuo.WinFormsUI.Docking
Imports System.IO
Imports System.IO.Ports
Imports System.Reflection

Imports ZalviRio
Imports CalnoLin
Imports CalnoLin.CANProcessorMessages


Partial Public Class BoostControlSetup
    Inherits DockContent

#Region "Variables"

#End Region

#Region "CAN Configurator"

    ''' <summary>
    ''' Each value in the file follows a header line that is read and thrown away, so the order of
    ''' ReadLine calls is the file format. Returns True once every present section is applied.
    ''' Returns False when any read or conversion throws. Parsing stops at the first bad value.
    ''' Anything stored before that point stays in m_ConfigData and the text boxes, and UpdateConfig
    ''' is not called.
    ''' </summary>
    Private Function LoadBcc(ByVal Filename As String) As Boolean
        Try
            Using Reader As New System.IO.StreamReader(Filename)
            Dim NextLine, LineData() As String
            ' IsLoaded becomes True as soon as the file is open; CfgRevertCmdClick is the handler
            ' here that sets it back to False.
            IsLoaded = True

            ' The first two lines are skipped. Lines three and five are headers, and lines four
            ' and six are copied verbatim into the two filter text boxes.
            NextLine = Reader.ReadLine
            Reader.ReadLine()
            NextLine = Reader.ReadLine           'Filter info
            DemFiltTxt.Text = Reader.ReadLine()
            NextLine = Reader.ReadLine
            SysFiltTxt.Text = Reader.ReadLine()

            NextLine = Reader.ReadLine           'Valve Duties

            NextLine = Reader.ReadLine()
            ' A row is comma-separated. The first row fills indices from 0 and the second row
            ' fills from 11, so the first row must hold at most 11 values or it overlaps the
            ' second. For example, "100,200" sets (0)=100 and (1)=200, and a second row "5" sets
            ' (11)=5. A blank or non-numeric item fails CShort and ends the load.
            LineData = Split(NextLine, ",")
            For i As Integer = 0 To LineData.Length - 1
                m_ConfigData.ValveDutyIn(i) = CShort(LineData(i))
            Next
            NextLine = Reader.ReadLine()
            LineData = Split(NextLine, ",")
            ' An item beyond the end of the array throws IndexOutOfRangeException, which the Catch
            ' below turns into a False result.
            For i As Integer = 0 To LineData.Length - 1
                m_ConfigData.ValveDutyIn(i + 11) = CShort(LineData(i))
            Next

            ' The output duty and input PWM blocks use the same header-then-two-rows layout, with
            ' the same 0 and 11 offsets as the valve duty rows above.
            NextLine = Reader.ReadLine           'Actuation Output Duties
            NextLine = Reader.ReadLine()
            LineData = Split(NextLine, ",")
            For i = 0 To LineData.Length - 1
                m_ConfigData.ValveDutyOut(i) = CShort(LineData(i))
            Next
            NextLine = Reader.ReadLine()
            LineData = Split(NextLine, ",")
            For i = 0 To LineData.Length - 1
                m_ConfigData.ValveDutyOut(i + 11) = CShort(LineData(i))
            Next


            NextLine = Reader.ReadLine           'Input PWM
            NextLine = Reader.ReadLine()
            LineData = Split(NextLine, ",")
            For i = 0 To LineData.Length - 1
                m_ConfigData.InputPWM(i) = CShort(LineData(i))
            Next
            NextLine = Reader.ReadLine()
            LineData = Split(NextLine, ",")
            For i = 0 To LineData.Length - 1
                m_ConfigData.InputPWM(i + 11) = CShort(LineData(i))
            Next


            NextLine = Reader.ReadLine           'Notes

            ' Every line up to one containing "[" is appended with no line breaks between them.
            ' The "[" line is consumed here and serves as the header of the ADC1 scaling line. If
            ' the file ends first, all later sections are skipped and the load still returns True.
            NotesTxt.Text = ""
            Do Until Reader.EndOfStream
                NextLine = Reader.ReadLine
                If NextLine.Contains("[") = True Then Exit Do
                NotesTxt.Text += NextLine
            Loop

            ' All sections after the notes are optional. They are only read when lines remain
            ' after the "[" line.
            If Not Reader.EndOfStream Then

                NextLine = Reader.ReadLine           'ADC1 Scaling
                ' Each ADC line holds five fields: raw min, raw max, scaled min, scaled max, and
                ' an allow-negative flag. A line with fewer fields throws
                ' IndexOutOfRangeException. Short.Parse rejects values outside -32768..32767.
                LineData = Split(NextLine, ",")

                m_ConfigData.ADC1RawMin = Short.Parse(LineData(0))              'Raw Min
                m_ConfigData.ADC1RawMax = Short.Parse(LineData(1))              'Raw Max
                m_ConfigData.ADC1ScaledMin = Short.Parse(LineData(2))           'Scaled Min
                m_ConfigData.ADC1ScaledMax = Short.Parse(LineData(3))           'Scaled Max
                ' Boolean.Parse accepts "True" or "False" in any case and with surrounding spaces.
                ' The result is stored as 1 or 0 because the field is UInt16. Any other text
                ' throws.
                m_ConfigData.ADC1AllowNeg = CType(IIf(Boolean.Parse(LineData(4)) = True, 1, 0), UInt16)            'Allow Neg

                NextLine = Reader.ReadLine           'ADC2 Scaling
                LineData = Split(NextLine, ",")

                m_ConfigData.ADC2RawMin = Short.Parse(LineData(0))              'Raw Min
                m_ConfigData.ADC2RawMax = Short.Parse(LineData(1))              'Raw Max
                m_ConfigData.ADC2ScaledMin = Short.Parse(LineData(2))           'Scaled Min
                m_ConfigData.ADC2ScaledMax = Short.Parse(LineData(3))           'Scaled Max
                m_ConfigData.ADC2AllowNeg = CType(IIf(Boolean.Parse(LineData(4)) = True, 1, 0), UInt16)            'Allow Neg

                ' Of the two reads, the first skips the section header and the second holds the
                ' input duty filter gain and the system filter gain, in that order. A negative
                ' value or one above 65535 fails the UInt16 conversion.
                NextLine = Reader.ReadLine           'Filters
                NextLine = Reader.ReadLine           'Filters
                LineData = Split(NextLine, ",")

                m_ConfigData.InputDutyFilterGain = CType(LineData(0), UInt16)
                m_ConfigData.PSystemFilterGain = CType(LineData(1), UInt16)

                ' The version tested is the ConfigVersion already held in m_ConfigData, not
                ' anything read from the file. The layout expected past this point therefore
                ' depends on the configuration currently loaded, not on the file.
                If m_ConfigData.ConfigVersion >= 139 Then
                    NextLine = Reader.ReadLine           'Auto map valves
                    NextLine = Reader.ReadLine()
                    ' ReadLine returns Nothing at end of file, and VB compares Nothing as equal to
                    ' vbNullString. So either a blank line or the end of the file leaves
                    ' ValveAutoMap unchanged and skips the fail-limit section too.
                    If NextLine <> vbNullString Then        'Must be enabled in the bcc - otherwise leave as they are
                        LineData = Split(NextLine, ",")
                        For i As Integer = 0 To LineData.Length - 1
                            m_ConfigData.ValveAutoMap(i) = CShort(LineData(i))
                        Next
                        NextLine = Reader.ReadLine()
                        LineData = Split(NextLine, ",")
                        For i As Integer = 0 To LineData.Length - 1
                            m_ConfigData.ValveAutoMap(i + 11) = CShort(LineData(i))
                        Next

                        ' The fail-limit section is nine header/value pairs, each value on its own
                        ' line after its header. It is only read when auto-map rows were present
                        ' and ConfigVersion is at least 155.
                        If m_ConfigData.ConfigVersion >= 155 Then


                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            ' The text is converted to Double implicitly and multiplied by 10
                            ' before CByte rounds it. For example, "12.5" is stored as 125, while
                            ' "25.6" gives 256, which overflows Byte and makes the load return
                            ' False.
                            m_ConfigData.MinVoltsToRun = CByte(Reader.ReadLine() * 10)
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            m_ConfigData.MaxVoltsToRun = CByte(Reader.ReadLine() * 10)
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            ' MaxTempToRun and the three time/count limits below take whole
                            ' numbers from 0 to 65535. CUShort rounds a fractional value rather
                            ' than rejecting it.
                            m_ConfigData.MaxTempToRun = CUShort(Reader.ReadLine())
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            ' The PWM limits are stored without scaling, as bytes from 0 to 255.
                            ' For example, "95" is stored as 95.
                            m_ConfigData.MinPWMToRun = CByte(Reader.ReadLine())
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            m_ConfigData.MaxPWMToRun = CByte(Reader.ReadLine())
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            m_ConfigData.MaxRunToPTime = CUShort(Reader.ReadLine())
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            m_ConfigData.PAchieveWindow = CUShort(Reader.ReadLine())
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            m_ConfigData.InstabilityCount = CUShort(Reader.ReadLine())
                            NextLine = Reader.ReadLine        'Auto Fail Limits
                            m_ConfigData.InstabilityWindow = CUShort(Reader.ReadLine())

                        End If
                    End If

                End If
            End If
            Reader.Close()        'Close the file once read
            ' Setting IsDirty makes the loaded values count as unsent changes. They stay that way
            ' until they are sent or discarded through the prompt in CANConIDcmbTextChanged or the
            ' revert handler.
            UpdateConfig(True)
            IsDirty = True
            EditLbl.Image = My.Resources.Edit
            Return True
            End Using

        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' The list is rebuilt on every click from the current CANMsgList, so IDs seen since the last
    ''' click appear. Each entry is cast to CANMessageStatus, and an entry of any other type throws
    ''' here.
    ''' </summary>
    Public Sub CANConIDcmbClick(ByVal sender As Object, ByVal e As System.EventArgs)
        CANConIDcmb.Items.Clear()

        Dim CanArray() As Object = CANProcessorMessages.CANMsgList.ToArray

        ' If CANMsgList is empty, the length is 0 and the upper bound is -1. That declares an
        ' empty array, so AddRange adds nothing.
        Dim ValidCanMsgList(CanArray.Length - 1) As Object
        For i As Integer = 0 To CanArray.Length - 1
            ' Every lowercase "h" is removed so the text left can be parsed as hex in
            ' CANConIDcmbTextChanged. For example, an ID string "1A0h" becomes "1A0".
            ValidCanMsgList(i) = CType(CanArray(i), CANMessageStatus).IdString.Replace("h", "")
        Next
        CANConIDcmb.Items.AddRange(ValidCanMsgList)

    End Sub

    ''' <summary>
    ''' Runs on every text change, whether from a list selection or from typing each character.
    ''' </summary>
    Public Sub CANConIDcmbTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The prompt comes before m_RxID is replaced, so UpdateAndSend runs while m_RxID still
        ' holds the previous ID. Choosing No only clears the pending flag and icon; the edited
        ' values are not reverted here.
        If IsDirty Then
            If MessageBox.Show("Click Yes to send changes before continuing, No to continue without sending", "Send Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                UpdateAndSend()
            Else
                IsDirty = False
                EditLbl.Image = Nothing
            End If
        End If

        ' The text is parsed as bare hex with no prefix. For example, "7E0" gives 2016. Text that
        ' is empty, not hex, or above FFFF leaves m_RxID at 0.
        If UInt16.TryParse(CANConIDcmb.Text, Globalization.NumberStyles.HexNumber, Nothing, m_RxID) = False Then
            m_RxID = 0
        End If

        ' These three buttons are disabled on every ID change, whether or not the new text parsed.
        tsBootLoadBoost.Enabled = False
        AutoCalibCmd.Enabled = False
        SaveCalibCmd.Enabled = False

    End Sub

    ''' <summary>
    ''' Only marks the configuration as changed and shows the edit icon; nothing is sent from this
    ''' handler.
    ''' </summary>
    Public Sub FloatingCANCmbSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
        EditLbl.Image = My.Resources.Edit
    End Sub

    ''' <summary>
    ''' Sends straight away if anything is pending, whether the change came from this combo or from
    ''' an earlier edit. With nothing pending, the selection change does nothing here.
    ''' </summary>
    Public Sub CANW1OptCmbSelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsDirty Then
            UpdateAndSend()
        End If
    End Sub

    ''' <summary>
    ''' The Delete key counts as an edit; no other key sets the flag in this handler.
    ''' </summary>
    Public Sub ControlKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Delete Then
            IsDirty = True
            EditLbl.Image = My.Resources.Edit
        End If

    End Sub

    ''' <summary>
    ''' Acts only when changes are pending, and only after the user confirms. Only the flags and the
    ''' icon change; this method neither reloads nor sends any values.
    ''' </summary>
    Public Sub CfgRevertCmdClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsDirty Then
            If MessageBox.Show("Revert to live configuration", "Revert", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                IsLoaded = False
                IsDirty = False
                EditLbl.Image = Nothing
            End If
        End If
    End Sub

    Public Sub AutoCalibCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If MessageBox.Show("Are you sure you want to auto calibrate", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            ' BlockCopy writes the two given bytes into offsets 4 and 5, giving
            ' {0,0,0,0,&HFE,90,0,&H10}. The 90 is a decimal literal. The command sits in byte 7,
            ' and the frame is addressed to CANConfigRx, not to m_RxID.
            Dim CANMsg() As Byte = {0, 0, 0, 0, 0, 0, 0, &H10} '10 is start autocal in serial context
            Buffer.BlockCopy(New Byte() {&HFE, 90}, 0, CANMsg, 4, 2)

            CANWrapper.Instance.SendCANMsg(m_ConfigData.CANConfigRx, CANMsg, 8, 0, False, False)
        End If

    End Sub

    Public Sub SaveCalibCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If MessageBox.Show("Are you sure you want to save the calibrate", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            ' This is the same frame layout as auto calibration; only byte 7 differs, giving
            ' {0,0,0,0,&HFE,90,0,&H20}.
            Dim CANMsg() As Byte = {0, 0, 0, 0, 0, 0, 0, &H20} '20 is write autocal in serial context
            Buffer.BlockCopy(New Byte() {&HFE, 90}, 0, CANMsg, 4, 2)

            CANWrapper.Instance.SendCANMsg(m_ConfigData.CANConfigRx, CANMsg, 8, 0, False, False)
        End If

    End Sub

    ''' <summary>
    ''' CANWrapper.Instance is shared and outlives this form. Removing the handler stops it calling
    ''' NewCANData on a closed form and drops its reference to the form. The comms timer is disposed
    ''' at the same time.
    ''' </summary>
    Public Sub BoostControlSetupFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        RemoveHandler CANWrapper.Instance().CANMessageRcvd, AddressOf NewCANData
        HasCommsTmr.Dispose()
    End Sub

    ''' <summary>
    ''' The boot loader dialog is pointed at the device's configuration IDs. The receive ID is
    ''' CANConfigRx and the transmit ID is one less; for example, a CANConfigRx of &amp;H601 gives a
    ''' CANTxID of &amp;H600.
    ''' </summary>
    Public Sub TsBootLoadBoostClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim Loader As New CANBootLoader("IGNORE")
        Loader.Text = "WGC boot loader"

        Loader.CANRxID = m_ConfigData.CANConfigRx
        Loader.CANTxID = m_ConfigData.CANConfigRx - 1UI
        Loader.IsAnalyser = False
        Loader.IsFlashCfg = False
        Loader.USBDirect = False

        ' The test is for exact equality, so only Ctrl held on its own shows all files. Ctrl with
        ' Shift or Alt does not.
        If Control.ModifierKeys = System.Windows.Forms.Keys.Control Then
            Loader.AllFiles = True              'Show all files
        End If

        ' ShowDialog is modal, so this handler returns only after the loader window closes.
        Loader.ShowDialog()

    End Sub

    Public Sub TsResetOBDScmdClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If DialogResult.Yes = MessageBox.Show("Are you sure you want to reset the OBDS values?", "Confirm Reset", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then

            ' Uses the same frame layout as the calibration commands, with &H2 in byte 7:
            ' {0,0,0,0,&HFE,90,0,&H2}.
            Dim CANMsg() As Byte = {0, 0, 0, 0, 0, 0, 0, &H2} 'Reset all the other setup values
            Buffer.BlockCopy(New Byte() {&HFE, 90}, 0, CANMsg, 4, 2)

            CANWrapper.Instance.SendCANMsg(m_ConfigData.CANConfigRx, CANMsg, 8, 0, False, False)
        End If
    End Sub

    Public Sub SerialLblDoubleClick(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim NewSerial As New SerialNumber
            ' "D5" pads the number to five digits; for example, 42 becomes "00042".
            NewSerial.SerialNumber = m_ConfigData.SerialNum.ToString("D5")
            If NewSerial.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' CUShort throws on non-numeric, negative or over-65535 input before the
                ' assignment, so SerialNum keeps its old value and the Catch shows an error. A
                ' cancelled dialog changes and sends nothing.
                m_ConfigData.SerialNum = CUShort(NewSerial.SerialNumber)
                UpdateAndSend()
            End If

        Catch ex As Exception
            DebugLog.Instance.LogException(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            ThreadModalDialog.SetupMultiModalDialog(Me, "Unable to set Serial number", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Partial Private Class Config

        Private m_Version As Byte

        Public ConfigWords() As Int16       'The returned generic data buffer

        Private LiveConfigWords() As Int16       'Original store of the config data to be able to detect any changes

        'so allow us to compare with anything changed since then


        Private m_ConfVer As ConfigStyle_t
        ''' <summary>
        ''' Every property below follows the same switch. VER7 reads and writes ConfigDataV7, VER8
        ''' uses ConfigDataV8, and any other m_ConfVer value falls through to ConfigDataV9.
        ''' m_ConfVer must be set before access, because it decides which store a value lands in. A
        ''' value written under one style is not visible after m_ConfVer changes to another.
        ''' </summary>
        Public Property ValveDutyIn As Int16()
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ValveDutyIn
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ValveDutyIn
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ValveDutyIn
                End Select
            End Get
            Set(ByVal value As Int16())
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ValveDutyIn = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ValveDutyIn = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ValveDutyIn = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Output duties are set by LoadBcc from two rows at offsets 0 and 11, the same as
        ''' ValveDutyIn and InputPWM.
        ''' </summary>
        Public Property ValveDutyOut As Short()
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ValveDutyOut
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ValveDutyOut
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ValveDutyOut
                End Select
            End Get
            Set(ByVal value As Short())
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ValveDutyOut = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ValveDutyOut = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ValveDutyOut = value
                End Select
            End Set
        End Property

        Public Property InputPWM As Int16()
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.InputPWM
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.InputPWM
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.InputPWM
                End Select
            End Get
            Set(ByVal value As Int16())
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.InputPWM = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.InputPWM = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.InputPWM = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Battery voltage adjustment follows the same three-way switch, though LoadBcc does not
        ''' fill it.
        ''' </summary>
        Public Property VBattAdjustment As Int16()         'Battery voltage adjustment
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.VBattAdjustment
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.VBattAdjustment
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.VBattAdjustment
                End Select
            End Get
            Set(ByVal value As Int16())
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.VBattAdjustment = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.VBattAdjustment = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.VBattAdjustment = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Under VER7 the getter throws and the setter ignores the value, so reads must be guarded
        ''' by the style. An element assignment such as ValveAutoMap(i) = v goes through the getter,
        ''' so it throws under VER7.
        ''' </summary>
        Public Property ValveAutoMap As Short()
            Get
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Throw New System.Exception("Not in this version")
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ValveAutoMap
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ValveAutoMap
                End Select
            End Get
            Set(ByVal value As Short())
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7

                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ValveAutoMap = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ValveAutoMap = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The four ADC1 scaling values are filled by LoadBcc from one comma-separated line, in the
        ''' order raw min, raw max, scaled min, scaled max.
        ''' </summary>
        Public Property ADC1RawMin As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC1RawMin
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC1RawMin
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC1RawMin
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC1RawMin = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC1RawMin = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC1RawMin = value
                End Select
            End Set
        End Property

        Public Property ADC1RawMax As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC1RawMax
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC1RawMax
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC1RawMax
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC1RawMax = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC1RawMax = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC1RawMax = value
                End Select
            End Set
        End Property

        Public Property ADC1ScaledMin As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC1ScaledMin
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC1ScaledMin
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC1ScaledMin
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC1ScaledMin = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC1ScaledMin = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC1ScaledMin = value
                End Select
            End Set
        End Property

        Public Property ADC1ScaledMax As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC1ScaledMax
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC1ScaledMax
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC1ScaledMax
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC1ScaledMax = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC1ScaledMax = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC1ScaledMax = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' LoadBcc stores 1 for True and 0 for False here; no other values are written by the shown
        ''' code.
        ''' </summary>
        Public Property ADC1AllowNeg As UShort
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC1AllowNeg
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC1AllowNeg
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC1AllowNeg
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC1AllowNeg = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC1AllowNeg = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC1AllowNeg = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The ADC2 scaling values mirror ADC1 and come from the second scaling line of the file.
        ''' </summary>
        Public Property ADC2RawMin As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC2RawMin
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC2RawMin
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC2RawMin
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC2RawMin = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC2RawMin = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC2RawMin = value
                End Select
            End Set
        End Property

        Public Property ADC2RawMax As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC2RawMax
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC2RawMax
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC2RawMax
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC2RawMax = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC2RawMax = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC2RawMax = value
                End Select
            End Set
        End Property

        Public Property ADC2ScaledMin As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC2ScaledMin
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC2ScaledMin
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC2ScaledMin
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC2ScaledMin = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC2ScaledMin = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC2ScaledMin = value
                End Select
            End Set
        End Property

        Public Property ADC2ScaledMax As Short
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC2ScaledMax
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC2ScaledMax
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC2ScaledMax
                End Select
            End Get
            Set(ByVal value As Short)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC2ScaledMax = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC2ScaledMax = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC2ScaledMax = value
                End Select
            End Set
        End Property

        Public Property ADC2AllowNeg As UShort
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.ADC2AllowNeg
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.ADC2AllowNeg
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.ADC2AllowNeg
                End Select
            End Get
            Set(ByVal value As UShort)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.ADC2AllowNeg = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.ADC2AllowNeg = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.ADC2AllowNeg = value
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The two CAN transmit values use the same switch, giving unsigned 16-bit values from 0 to
        ''' 65535.
        ''' </summary>
        Public Property CANTx1 As UInt16
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.CANTx1
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.CANTx1
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.CANTx1
                End Select
            End Get
            Set(ByVal value As UInt16)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.CANTx1 = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.CANTx1 = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.CANTx1 = value
                End Select
            End Set
        End Property

        Public Property CANTx2 As UInt16
            Get                               'Work out which one to read based on which firmware is running on the serial or CAN interface
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        Return ConfigDataV7.CANTx2
                    Case ConfigStyle_t.VER8
                        Return ConfigDataV8.CANTx2
                    Case Else       ' 1.7 Update
                        Return ConfigDataV9.CANTx2
                End Select
            End Get
            Set(ByVal value As UInt16)
                Select Case m_ConfVer
                    Case ConfigStyle_t.VER7
                        ConfigDataV7.CANTx2 = value
                    Case ConfigStyle_t.VER8
                        ConfigDataV8.CANTx2 = value
                    Case Else       ' 1.7 Update
                        ConfigDataV9.CANTx2 = value
                End Select
            End Set
        End Property
    End Class

#End Region


End Class
