' Drives the boost controller setup window: it builds the grid-style input tables when the form is
' constructed, fills every field from the loaded configuration data, and tracks whether the device
' is still responding. A one-second thread-pool timer marshals NoComms onto the UI thread, which
' greys out the tabs and toolbar. Each CommsOK call pushes that timer back a full second and
' re-enables the controls, so the window stays live only while CommsOK calls arrive more often
' than once a second. DoLayout must run before UpdateConfig, because UpdateConfig writes into the
' text box arrays that DoLayout creates. The IsDirty flag set by key presses stops UpdateConfig
' from overwriting an edit in progress.
Imports System.Threading

Partial Public Class BoostControlSetup
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Each grid array has 2 rows and 11 columns, because VB array bounds are inclusive.
    ''' UpdateConfig maps a flat 0..21 config index onto a grid as row i \ 11, column i Mod 11. The
    ''' in, out, VBatt and auto-calibration grids are only created when m_SuperUser is set, so
    ''' otherwise their elements stay Nothing.
    ''' </summary>
    Dim inValveDuty(1, 10) As System.Windows.Forms.TextBox
    Dim outValveDuty(1, 10) As System.Windows.Forms.TextBox
    Dim InputPWM(1, 10) As System.Windows.Forms.TextBox
    Dim VbattAdjust(1, 10) As System.Windows.Forms.TextBox
    Dim ValveAutoMap(1, 10) As System.Windows.Forms.TextBox
    Dim m_OBDS As New OBDS
    ''' <summary>
    ''' Any ordinary key press in a grid box sets this and Escape clears it. While it is True,
    ''' UpdateConfig returns at once, so a refresh cannot overwrite an edit that has not been sent.
    ''' </summary>
    Dim IsDirty As Boolean = False
    Dim IsLoaded As Boolean = False
    ''' <summary>
    ''' First fires one second after the form is built and then every second after that. The
    ''' callback runs on a thread-pool thread, not on the UI thread.
    ''' </summary>
    Private WithEvents HasCommsTmr As New Threading.Timer(AddressOf TimerCallback, Nothing, 1000, 1000)
    ''' <summary>
    ''' Starts True, so the first tick that arrives without a preceding CommsOK takes the disabling
    ''' path in NoComms.
    ''' </summary>
    Private HasComms As Boolean = True
    ''' <summary>
    ''' Only read by NoComms, which shows "Cfg Fail" when this is set and comms are already marked
    ''' as down.
    ''' </summary>
    Dim HasCfgFail As Boolean = False
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData

        ' Forced on before DoLayout, because DoLayout uses it to decide whether to build the
        ' superuser-only grids.
        m_SuperUser = True
        DoLayout()
        Me.Controls.Add(New DorriRo.DirtyTextBox)

    End Sub
    Private Sub TimerCallback(ByVal StateInfo As Object)
        Try
            ' Invoke moves NoComms onto the UI thread, since the timer thread may not touch
            ' controls. Exceptions are swallowed, for example one raised before the window handle
            ' exists or after the form is disposed.
            Me.Invoke(New NoCommsDeleg(AddressOf NoComms))
        Catch
        End Try
    End Sub

    Private Delegate Sub NoCommsDeleg()
    Private Sub NoComms()
        Try
            ' Only the first tick after comms are lost does the disabling. Later ticks fall to the
            ' else branch, which only refreshes the config-failure label.
            If HasComms Then
                For Each ctrl As Control In BoostTabs.Controls
                    ' ToolStrip controls inside the tabs stay enabled here, although CommsOK later
                    ' enables every control whatever its type.
                    If Not TypeOf (ctrl) Is ToolStrip Then
                        ctrl.Enabled = False
                    End If
                    HasComms = False
                Next
                For Each ctrl As ToolStripItem In toolStrip1.Items
                    ' Combo boxes on the toolbar remain usable while comms are down.
                    If Not TypeOf ctrl Is ToolStripComboBox Then
                        ctrl.Enabled = False
                    End If
                Next
                tsCommslbl.Text = "No Comms"
                tsCommslbl.BackColor = System.Drawing.Color.Red

            Else
                If HasCfgFail Then
                    ' Comparing the text first avoids rewriting the label on every one-second
                    ' tick.
                    If tsCommslbl.Text <> "Cfg Fail" Then
                        tsCommslbl.Text = "Cfg Fail"
                        tsCommslbl.BackColor = System.Drawing.Color.Red
                    End If
                End If

            End If
            ' Re-enabled on every tick, whether comms went down on this tick or earlier.
            OpenCfgCmd.Enabled = True
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Touches controls directly, so callers must already be on the UI thread.
    ''' </summary>
    Private Sub CommsOK()
        ' Change restarts the countdown at a full second, so a steady stream of calls here keeps
        ' NoComms from ever running.
        HasCommsTmr.Change(1000, 1000)
        ' Controls are re-enabled only on the transition back from no comms, so repeated calls
        ' cost just the timer reset.
        If HasComms = False Then
            For Each ctrl As Control In BoostTabs.Controls
                ctrl.Enabled = True
            Next
            For Each ctrl As ToolStripItem In toolStrip1.Items
                If Not TypeOf ctrl Is ToolStripComboBox Then
                    ctrl.Enabled = True
                End If
            Next

            HasComms = True
            tsCommslbl.Text = "Comms OK"

            tsCommslbl.BackColor = System.Drawing.Color.Green
        End If
    End Sub
    ''' <summary>
    ''' Stacks 510 by 70 group boxes on the second tab with 20-pixel gaps. With every group present,
    ''' Valve In Duty sits at y 6 (bottom 76), Valve Out Duty at 96, Input PWM at 186, VBatt
    ''' Adjustment at 276 and Auto Calibration at 366.
    ''' </summary>
    Private Sub DoLayout()
        Dim LastBottom As Integer = AnScalGrp.Bottom
        Dim BoxGroup As New GroupBox
        BoxGroup.Text = "Valve In Duty"
        BoxGroup.Location = New Point(6, 6)

        If m_SuperUser Then

            BCUTab2.Controls.Add(BoxGroup)

            For k = 0 To 1
                For i = 0 To 10
                    inValveDuty(k, i) = New System.Windows.Forms.TextBox
                    inValveDuty(k, i).Size = New Size(40, 15)
                    ' Boxes are spaced 40 pixels apart across and 16 down. For example, column 3
                    ' of row 1 lands at (140, 36).
                    inValveDuty(k, i).Location = New Point(i * 40 + 20, k * 16 + 20)
                    AddHandler inValveDuty(k, i).KeyPress, AddressOf ControlKeyPress
                    AddHandler inValveDuty(k, i).KeyDown, AddressOf ControlKeyDown
                    BoxGroup.Controls.Add(inValveDuty(k, i))
                    ' After the last column, a unit label goes into a twelfth slot at x 460. Row 0
                    ' gets an empty label and row 1 gets "%", matching UpdateConfig, which shows
                    ' row 1 of the valve grids as scaled percentages.
                    If i = 10 Then
                        If k = 0 Then
                            Dim lbl2 As New Label
                            lbl2.Text = ""
                            lbl2.Size = New Size(25, 20)
                            lbl2.Location = New Point((i + 1) * 40 + 20, k * 16 + 20)
                            BoxGroup.Controls.Add(lbl2)
                        Else
                            Dim lbl2 As New Label
                            lbl2.Text = "%"
                            lbl2.Size = New Size(25, 20)
                            ' The label's vertical offset uses a step of 20 rather than 16, so the
                            ' label sits at y 40 beside the box at y 36.
                            lbl2.Location = New Point((i + 1) * 40 + 20, k * 20 + 20)
                            BoxGroup.Controls.Add(lbl2)
                        End If

                    End If
                Next
            Next
            BoxGroup.Size = New Size(510, 70)
            LastBottom = BoxGroup.Bottom
            BoxGroup = New GroupBox
            BoxGroup.Text = "Valve Out Duty"
            BoxGroup.Location = New Point(6, LastBottom + 20)
            BCUTab2.Controls.Add(BoxGroup)
            For k = 0 To 1
                For i = 0 To 10
                    outValveDuty(k, i) = New System.Windows.Forms.TextBox
                    outValveDuty(k, i).Size = New Size(40, 15)
                    outValveDuty(k, i).Location = New Point(i * 40 + 20, k * 16 + 20)
                    AddHandler outValveDuty(k, i).KeyPress, AddressOf ControlKeyPress
                    AddHandler outValveDuty(k, i).KeyDown, AddressOf ControlKeyDown
                    BoxGroup.Controls.Add(outValveDuty(k, i))
                    If i = 10 Then
                        If k = 0 Then
                            Dim lbl2 As New Label
                            lbl2.Text = ""
                            lbl2.Size = New Size(25, 20)
                            lbl2.Location = New Point((i + 1) * 40 + 20, k * 16 + 20)
                            BoxGroup.Controls.Add(lbl2)
                        Else
                            Dim lbl2 As New Label
                            lbl2.Text = "%"
                            lbl2.Size = New Size(25, 20)
                            lbl2.Location = New Point((i + 1) * 40 + 20, k * 20 + 20)
                            BoxGroup.Controls.Add(lbl2)
                        End If
                    End If
                Next
            Next
            BoxGroup.Size = New Size(510, 70)
            LastBottom = BoxGroup.Bottom
        Else
            ' Without superuser rights neither valve duty group is built, and a LastBottom of 0
            ' places Input PWM at y 20.
            BoxGroup.Size = New Size(510, 70)
            LastBottom = 0
        End If
        BoxGroup = New GroupBox
        BoxGroup.Text = "Input PWM"
        BoxGroup.Location = New Point(6, LastBottom + 20)
        BCUTab2.Controls.Add(BoxGroup)

        Dim K1 As Integer = 0
        Dim I1 As Integer = 0

        For K1 = 0 To 1
            For I1 = 0 To 10
                InputPWM(K1, I1) = New System.Windows.Forms.TextBox
                InputPWM(K1, I1).Size = New Size(40, 15)
                InputPWM(K1, I1).Location = New Point(I1 * 40 + 20, K1 * 16 + 20)
                AddHandler InputPWM(K1, I1).KeyPress, AddressOf ControlKeyPress
                AddHandler InputPWM(K1, I1).KeyDown, AddressOf ControlKeyDown
                BoxGroup.Controls.Add(InputPWM(K1, I1))
                ' Here row 0 is labelled "%" and row 1 "mB", the reverse of the valve grids. This
                ' matches UpdateConfig, which scales row 0 of this grid by 100.
                If I1 = 10 Then
                    If K1 = 0 Then
                        Dim lbl2 As New Label
                        lbl2.Text = "%"
                        lbl2.Size = New Size(25, 20)
                        lbl2.Location = New Point((I1 + 1) * 40 + 20, K1 * 16 + 20)
                        BoxGroup.Controls.Add(lbl2)
                    Else
                        Dim lbl2 As New Label
                        lbl2.Text = "mB"
                        lbl2.Size = New Size(25, 20)
                        lbl2.Location = New Point((I1 + 1) * 40 + 20, K1 * 20 + 20)
                        BoxGroup.Controls.Add(lbl2)
                    End If
                End If
            Next
        Next

        BoxGroup.Size = New Size(510, 70)
        LastBottom = BoxGroup.Bottom


        If m_SuperUser Then


            BoxGroup = New GroupBox
            BoxGroup.Text = "VBatt Adjustment"
            BoxGroup.Location = New Point(6, LastBottom + 20)
            BCUTab2.Controls.Add(BoxGroup)

            For k = 0 To 1
                For i = 0 To 10
                    VbattAdjust(k, i) = New System.Windows.Forms.TextBox
                    VbattAdjust(k, i).Size = New Size(40, 15)
                    VbattAdjust(k, i).Location = New Point(i * 40 + 20, k * 16 + 20)
                    AddHandler VbattAdjust(k, i).KeyPress, AddressOf ControlKeyPress
                    AddHandler VbattAdjust(k, i).KeyDown, AddressOf ControlKeyDown
                    BoxGroup.Controls.Add(VbattAdjust(k, i))
                    ' Row 0 holds volts and row 1 microseconds. UpdateConfig divides row 0 by 100
                    ' for display.
                    If i = 10 Then
                        If k = 0 Then
                            Dim lbl2 As New Label
                            lbl2.Text = "V"
                            lbl2.Size = New Size(25, 20)
                            lbl2.Location = New Point((i + 1) * 40 + 20, k * 16 + 20)
                            BoxGroup.Controls.Add(lbl2)
                        Else
                            Dim lbl2 As New Label
                            lbl2.Text = "uS"
                            lbl2.Size = New Size(25, 20)
                            lbl2.Location = New Point((i + 1) * 40 + 20, k * 20 + 20)
                            BoxGroup.Controls.Add(lbl2)
                        End If
                    End If
                Next
            Next
            BoxGroup.Size = New Size(510, 70)
            ' Gives the designer-made groups the same 510-pixel minimum width as the generated
            ' grids. This happens only in the superuser layout.
            PWMGroup.MinimumSize = New Size(510, PWMGroup.Size.Height)
            AnScalGrp.MinimumSize = New Size(510, AnScalGrp.Size.Height)
            CANOptsGrp.MinimumSize = New Size(510, CANOptsGrp.Size.Height)
            LimtsGrp.MinimumSize = New Size(510, LimtsGrp.Size.Height)
            OBDSGrp.MinimumSize = New Size(510, OBDSGrp.Size.Height)
            CANDutyGrp.MinimumSize = New Size(510, CANDutyGrp.Size.Height)
            FailSafeGrp.MinimumSize = New Size(510, FailSafeGrp.Size.Height)
            LastBottom = BoxGroup.Bottom
            BoxGroup = New GroupBox
            BoxGroup.Text = "Auto Calibration Adjustment"
            BoxGroup.Location = New Point(6, LastBottom + 20)
            BCUTab2.Controls.Add(BoxGroup)

            For k = 0 To 1
                For i = 0 To 10
                    ValveAutoMap(k, i) = New System.Windows.Forms.TextBox
                    ValveAutoMap(k, i).Size = New Size(40, 15)
                    ValveAutoMap(k, i).Location = New Point(i * 40 + 20, k * 16 + 20)
                    AddHandler ValveAutoMap(k, i).KeyPress, AddressOf ControlKeyPress
                    AddHandler ValveAutoMap(k, i).KeyDown, AddressOf ControlKeyDown
                    BoxGroup.Controls.Add(ValveAutoMap(k, i))
                    ' Auto-calibration labels sit at fixed y positions of 20 and 40 rather than
                    ' being computed from the row index.
                    If k = 0 Then
                        If i = 10 Then
                            Dim lbl2 As New Label
                            lbl2.Text = "In %"
                            lbl2.Size = New Size(40, 15)
                            lbl2.Location = New Point((i + 1) * 40 + 20, 20)
                            BoxGroup.Controls.Add(lbl2)
                        End If
                    Else
                        If i = 10 Then
                            Dim lbl2 As New Label
                            lbl2.Text = "Out %"
                            lbl2.Size = New Size(40, 15)
                            lbl2.Location = New Point((i + 1) * 40 + 20, 40)
                            BoxGroup.Controls.Add(lbl2)
                        End If
                    End If
                Next
            Next
            BoxGroup.Size = New Size(510, 70)
        End If

        BoxGroup = New GroupBox
        BoxGroup.Text = "Notes"
        BoxGroup.Location = New Point(6, 6)
        BCUTab3.Controls.Add(BoxGroup)
        ' Each run of DoLayout creates a new multiline box, assigns it to NotesTxt and places it
        ' in the Notes group on the third tab.
        NotesTxt = New TextBox
        NotesTxt.Multiline = True
        NotesTxt.Location = New Point(20, 20)
        NotesTxt.Size = New Size(440, 90)
        BoxGroup.Size = New Size(480, 130)
        BoxGroup.Controls.Add(NotesTxt)
        If Not m_SuperUser Then
            AnScalGrp.Visible = False
        End If
        ' Fills the newly built boxes at once, which is why the arrays must be created above
        ' first.
        UpdateConfig()
    End Sub
    ''' <summary>
    ''' Copies m_ConfigData into the fields, and enables or hides groups according to ConfigVersion.
    ''' </summary>
    Public Sub UpdateConfig(Optional NotRaw As Boolean = False)
        Try
            ' Returns without touching any field or command button while an edit is pending.
            If IsDirty Then Exit Sub

            DemFiltTxt.Text = m_ConfigData.InputDutyFilterGain.ToString()
            SysFiltTxt.Text = m_ConfigData.PWasteGateFilterGain.ToString()
            If m_SuperUser Then
                An1RawMinTxt.Text = m_ConfigData.ADC1RawMin.ToString()
                An1RawMaxTxt.Text = m_ConfigData.ADC1RawMax.ToString()
                An1ScalMinTxt.Text = m_ConfigData.ADC1ScaledMin.ToString()
                An1ScalMaxTxt.Text = m_ConfigData.ADC1ScaledMax.ToString()
                An1AllowNegChk.Checked = m_ConfigData.ADC1AllowNeg
                An2RawMinTxt.Text = m_ConfigData.ADC2RawMin.ToString()
                An2RawMaxTxt.Text = m_ConfigData.ADC2RawMax.ToString()
                An2ScalMinTxt.Text = m_ConfigData.ADC2ScaledMin.ToString()
                An2ScalMaxTxt.Text = m_ConfigData.ADC2ScaledMax.ToString()
                An2AllowNegChk.Checked = m_ConfigData.ADC2AllowNeg
            End If
            ' X3 pads the identifier to at least three hex digits; for example, 291 becomes
            ' "0x123".
            CANTx1Txt.Text = "0x" & m_ConfigData.CANTx1.ToString("X3")
            CANTx2Txt.Text = "0x" & m_ConfigData.CANTx2.ToString("X3")
            CANCfgTxTxt.Text = "0x" & m_ConfigData.CANConfigTx.ToString("X3")
            CANCfgRxTxt.Text = "0x" & m_ConfigData.CANConfigRx.ToString("X3")
            If m_SuperUser Then
                For i = 0 To 21
                    ' Index i = 14 is row 1, column 3. Row 1 values are stored in hundredths and
                    ' shown with two decimals, so 2550 shows as "25.50"; row 0 is shown as stored.
                    ' IIf evaluates both branches before it picks one.
                    inValveDuty(i \ 11, i Mod 11).Text = IIf((i \ 11) = 1, (m_ConfigData.ValveDutyIn(i) / 100#).ToString("F2"), m_ConfigData.ValveDutyIn(i).ToString())
                Next
                For i = 0 To 21
                    outValveDuty(i \ 11, i Mod 11).Text = IIf((i \ 11) = 1, (m_ConfigData.ValveDutyOut(i) / 100#).ToString("F2"), m_ConfigData.ValveDutyOut(i).ToString())
                Next
            End If
            For i = 0 To 21
                ' For Input PWM, the scaled row is row 0 (the percentage row), while row 1, in
                ' millibar, is shown as stored.
                InputPWM(i \ 11, i Mod 11).Text = IIf((i \ 11) = 0, (m_ConfigData.InputPWM(i) / 100#).ToString("F2"), m_ConfigData.InputPWM(i).ToString())
            Next


            If m_SuperUser Then
                For i = 0 To 21
                    ' Row 0 volts are stored in hundredths, so 1350 shows as "13.50". Row 1 is
                    ' shown as stored.
                    VbattAdjust(i \ 11, i Mod 11).Text = IIf((i \ 11) = 0, (m_ConfigData.VBattAdjustment(i) / 100#).ToString("F2"), m_ConfigData.VBattAdjustment(i).ToString())
                Next
            End If


            ' The auto-calibration grid is filled and enabled only for config versions above 123.
            ' And evaluates both of its operands here.
            If (m_ConfigData.ConfigVersion > 123) And m_SuperUser Then

                For i = 0 To 21
                    ValveAutoMap(i \ 11, i Mod 11).Text = (m_ConfigData.ValveAutoMap(i) / 100#).ToString("F2")
                    ValveAutoMap(i \ 11, i Mod 11).Enabled = True

                Next

            End If

            If m_ConfigData.SerialNum = 0 Then
                SerialLbl.ForeColor = Color.Red
            Else
                SerialLbl.ForeColor = Control.DefaultForeColor
            End If
            ' D5 zero-pads the serial, so 42 shows as "Serial: 00042". A serial of 0 is
            ' highlighted in red above.
            SerialLbl.Text = "Serial: " & m_ConfigData.SerialNum.ToString("D5")
            ' The version gates overlap. For version 150, this branch disables the CAN duty group
            ' and enables FloatingCANCmb. The above-139 branch below then disables FloatingCANCmb
            ' again, and because 150 is not above 156 the CAN duty group stays disabled.
            ' FloatingCANCmb therefore ends up enabled only for versions 139 and below.
            If m_ConfigData.ConfigVersion < 155 Then
                For Each ctrl As Control In CANDutyGrp.Controls
                    ctrl.Enabled = False
                Next
                FloatingCANCmb.SelectedIndex = m_ConfigData.CANWord
                FloatingCANCmb.Enabled = True
            Else
                FloatingCANCmb.Enabled = False
            End If

            If m_ConfigData.ConfigVersion > 139 Then
                CANTx3Txt.Text = "0x" & m_ConfigData.CANTx3ID.ToString("X3")

                CANTx1RateTxt.Text = m_ConfigData.CAN1TxInterval.ToString()
                CANTx2RateTxt.Text = m_ConfigData.CAN2TxInterval.ToString()
                CANTx3RateTxt.Text = m_ConfigData.CAN3TxInterval.ToString()

                CANW1OptCmb.Items.Clear()
                ' Each option combo is cleared before AddRange, so repeated refreshes do not
                ' duplicate its entries.
                CANW1OptCmb.Items.AddRange(m_ConfigData.CANOptions)
                CANW1OptCmb.SelectedIndex = m_ConfigData.CANSelect1

                CANW2OptCmb.Items.Clear()
                CANW2OptCmb.Items.AddRange(m_ConfigData.CANOptions)
                CANW2OptCmb.SelectedIndex = m_ConfigData.CANSelect2

                CANW3OptCmb.Items.Clear()
                CANW3OptCmb.Items.AddRange(m_ConfigData.CANOptions)
                CANW3OptCmb.SelectedIndex = m_ConfigData.CANSelect3

                CANW4OptCmb.Items.Clear()
                CANW4OptCmb.Items.AddRange(m_ConfigData.CANOptions)
                CANW4OptCmb.SelectedIndex = m_ConfigData.CANSelect4

                MaxTempTxt.Text = m_ConfigData.MaxTempToRun.ToString()
                ' Voltage limits are stored in tenths of a volt, so 142 shows as "14.2".
                MaxVoltsTxt.Text = (m_ConfigData.MaxVoltsToRun / 10.0).ToString("F1")
                MinVoltsTxt.Text = (m_ConfigData.MinVoltsToRun / 10.0).ToString("F1")
                MaxRunToPTxt.Text = m_ConfigData.MaxRunToPTime.ToString()
                WindowDemPTxt.Text = m_ConfigData.PAchieveWindow.ToString()

                InstabMaxCountTxt.Text = m_ConfigData.InstabilityCount.ToString
                InstabWindTxt.Text = m_ConfigData.InstabilityWindow.ToString
                MinPWMDutyTxt.Text = m_ConfigData.MinPWMToRun.ToString
                MaxPWmDutyTxt.Text = m_ConfigData.MaxPWMToRun.ToString
                For Each ctrl As Control In CANOptsGrp.Controls
                    ctrl.Enabled = True
                Next
                For Each ctrl As Control In LimtsGrp.Controls
                    ctrl.Enabled = True
                Next


                FloatingCANCmb.Enabled = False
                ' These values come from the m_OBDS instance created with the form, not from
                ' m_ConfigData.
                OBDSMinVTxt.Text = m_OBDS.MinVoltage
                OBDSMaxVTxt.Text = m_OBDS.MaxVoltage
                OBDSMaxTTxt.Text = m_OBDS.MaxTemperature
                OBDSMaxPTxt.Text = m_OBDS.MaxPressure
                OBDSOnTimeTxt.Text = m_OBDS.OnTime
                OBDSFailPTxt.Text = m_OBDS.FailPressureCount

                If m_ConfigData.ConfigVersion > 156 Then

                    CANDutyUseCmb.SelectedIndex = m_ConfigData.UseCANDuty
                    ' A stored word of 0 is rewritten to 1 in m_ConfigData itself, so the
                    ' zero-based index word - 1 never becomes -1. Word 3 selects index 2.
                    If m_ConfigData.CANDutyWord = 0 Then m_ConfigData.CANDutyWord = 1
                    CANDutyWordCmb.SelectedIndex = m_ConfigData.CANDutyWord - 1
                    CANDutyDefTxt.Text = m_ConfigData.CANDutyDefault.ToString
                    CANRxSidTxt.Text = "0x" & m_ConfigData.CANDutySID.ToString("X3")
                    For Each ctrl As Control In CANDutyGrp.Controls
                        ctrl.Enabled = True
                    Next
                Else
                    For Each ctrl As Control In CANDutyGrp.Controls
                        ctrl.Enabled = False
                    Next

                End If
            Else
                For Each ctrl As Control In CANOptsGrp.Controls
                    ctrl.Enabled = False
                Next
                For Each ctrl As Control In LimtsGrp.Controls
                    ctrl.Enabled = False
                Next

                OBDSMinVTxt.Text = "NA"
                OBDSMaxVTxt.Text = "NA"
                OBDSMaxTTxt.Text = "NA"
                OBDSMaxPTxt.Text = "NA"
                OBDSOnTimeTxt.Text = "NA"
                OBDSFailPTxt.Text = "NA"
            End If
            ' Versions up to 123 have no auto-calibration table, so those boxes are disabled
            ' instead of filled.
            If m_ConfigData.ConfigVersion <= 123 Then
                For Each ctrl As TextBox In ValveAutoMap
                    ctrl.Enabled = False
                Next
            End If
            ' The fail-safe selection exists only from version 161 onward; below that its group is
            ' hidden.
            If m_ConfigData.ConfigVersion >= 161 Then
                FailSafeCmb.SelectedIndex = m_ConfigData.FailSafeMode
                FailSafeGrp.Visible = True
            Else
                FailSafeGrp.Visible = False
            End If

            ' The software version is shown in hexadecimal.
            SWVerLbl.Text = "SW Ver: " & SW_VER.ToString("X")
            ' These commands are enabled only when the refresh reaches this point without an
            ' exception.
            tsBootLoadBoost.Enabled = True
            AutoCalibCmd.Enabled = True
            SaveCalibCmd.Enabled = True

        Catch Ex As Exception
            ' A failure is logged under the executing module's name and swallowed. Fields already
            ' filled before the error keep their new values.
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by every grid box: Enter sends, Escape reverts, and any other character marks the
    ''' form dirty. KeyPress fires only for character keys, so arrow and other navigation keys do
    ''' not set IsDirty.
    ''' </summary>
    Public Sub ControlKeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = ChrW(Keys.Return) Then
            UpdateAndSend()
            ' Marking the key handled stops the TextBox from also processing Enter itself.
            e.Handled = True
        ElseIf e.KeyChar = ChrW(Keys.Escape) Then
            ' Undo reverts only this box's most recent edit. IsDirty and the edit icon are still
            ' cleared for the whole form, so UpdateConfig resumes refreshing even if another box
            ' was edited earlier.
            DirectCast(sender, TextBox).Undo()
            IsDirty = False
            EditLbl.Image = Nothing
            e.Handled = True
        Else
            IsDirty = True
            ' The edit icon stays up until Escape clears it, and IsDirty keeps blocking
            ' UpdateConfig for the same period.
            EditLbl.Image = My.Resources.Edit
        End If
    End Sub
End Class
