' Runs a sequence of up to ten production tests on a CAN-connected unit from a dockable form.
' Incoming CAN frames are decoded on the UI thread into pressure, voltage, temperature, on-time,
' status, error and current fields, and each new CAN timestamp appends a row to a temporary CSV
' log. A timer on the UI thread sends the current control byte on every tick and refreshes the
' labels and per-test icons on every tenth tick. The Run button writes the log header and starts a
' worker thread that steps each test's state machine until it reports pass or fail. The tests act
' on the unit only through the shared control byte and the transmit flag, and when the loop ends
' the log is zipped into the log directory.
Imports WeifenLuo.WinFormsUI.Docking
Imports ICSharpCode.SharpZipLib.Zip
Imports CalnoLin
Imports ZalviRio

''' <summary>
''' Holds all test state for the form. NewCANData and MmTimerTick run on the UI thread, while
''' RunTests and the test functions run on the worker thread. Both sides share the decoded readings,
''' m_Tests and m_CANTxCode, and only access to LogWriter is guarded, by LogWriterMutex.
''' </summary>
Public Class APSProdTest : Inherits DockContent

    ''' <summary>
    ''' Scale factors for raw CAN bytes. A pressure byte of 150 × 0.05 gives 7.5 bar, a voltage byte
    ''' of 135 × 0.1 gives 13.5, and a temperature byte of 65 − 40 gives 25. The on-time count is
    ''' multiplied by 36, and the timer displays the result as seconds.
    ''' </summary>
    Private Const _P_GAIN As Double = 0.05
    Private Const _T_OFFSET As Integer = -40
    Private Const _V_GAIN As Double = 0.1
    Private Const _C_GAIN As Double = 0.01
    Private Const _TIME_GAIN As Integer = 36
    ''' <summary>
    ''' Labels and icons are refreshed on every tenth timer tick. The same value also sizes m_Tests
    ''' to ten entries, so changing it resizes that array too.
    ''' </summary>
    Private Const _UPD_TICK_REFRESH As Integer = 10
    ''' <summary>
    ''' Values for the transmitted control byte. By these values and names, bit 0 switches control
    ''' on and bit 7 shuts the vent: 0x00 vents with control off, and 0x81 runs with the vent shut.
    ''' _CONTROL_OFF is 0x80, the same as control off with the vent shut.
    ''' </summary>
    Private Const _APS_CONTROL_ON_VENT_ON As Integer = &H1
    Private Const _APS_CONTROL_OFF_VENT_ON As Integer = &H0
    Private Const _APS_CONTROL_ON_VENT_OFF As Integer = &H81
    Private Const _APS_CONTROL_OFF_VENT_OFF As Integer = &H80
    Private Const _CONTROL_OFF As Integer = &H80
    ''' <summary>
    ''' The averaged current from the ramp tests must stay below 13 for OffLoadTest to pass.
    ''' RunTests also compares the supply voltage against this same value before starting.
    ''' </summary>
    Private Const _OFFLOAD_MEASURE_TIME As Integer = 10000
    Private Const _OFFLOAD_MAX_CURRENT As Double = 13
    ''' <summary>
    ''' Leak test timing: a 10 s settle after filling, then a measurement lasting up to 300 s.
    ''' </summary>
    Private Const _STABILISE_TIME_MS As Integer = 10000
    Private Const _LEAK_TEST_TIME_MS As Integer = 300000
    ''' <summary>
    ''' Per-test watchdog. FillTest, LeakTest, CANFailTest, MaxPressureTest and AlgorithmTest force
    ''' their FAIL state once 40 s have passed since RunTests selected the test.
    ''' </summary>
    Private Const _MAX_TEST_TIME As Integer = 40000
    ''' <summary>
    ''' Bit masks for the error byte, which is frame byte 6. PMAX and PRIS are the bits the tests
    ''' wait for.
    ''' </summary>
    Private Const _APS_ERROR_POOR As Integer = 1
    Private Const _APS_ERROR_TOOR As Integer = 2
    Private Const _APS_ERROR_VOOR As Integer = 4
    Private Const _APS_ERROR_PRIS As Integer = 8
    Private Const _APS_ERROR_PMAX As Integer = 16
    Private Const _APS_ERROR_TMAX As Integer = 32
    Private Const _APS_ERROR_OVRR As Integer = 64
    Private Const _APS_ERROR_CANR As Integer = 128
    ''' <summary>
    ''' Bit masks for the status byte, which is frame byte 7. SCTLON, CANCTLON and CANCTL mark the
    ''' unit as running, and CANFAIL together with CANCTLOFF confirms the reaction to lost CAN.
    ''' </summary>
    Private Const _APS_OPFLAG_SYSERR As Integer = 1
    Private Const _APS_OPFLAG_SCTLON As Integer = 2
    Private Const _APS_OPFLAG_CANCTLON As Integer = 4
    Private Const _APS_OPFLAG_CANFAIL As Integer = 8
    Private Const _APS_OPFLAG_SCTLOFF As Integer = 16
    Private Const _APS_OPFLAG_CANCTLOFF As Integer = 32
    Private Const _APS_OPFLAG_CANCTL As Integer = 64
    Private Const _APS_OPFLAG_CANHVY As Integer = 128

    ''' <summary>
    ''' CAN identifiers. Frames with RxSID1 carry live readings, RxSID2 carries version and serial
    ''' number, and RxSID3 carries current. TxSID is used for the outgoing control frame. All four
    ''' are loaded from settings in New and can be edited in the options dialog.
    ''' </summary>
    Private m_CANRxSID1 As UInt32
    Private m_CANRxSID2 As UInt32
    Private m_CANTxSID As UInt32
    Private m_CANRxSID3 As UInt32
    ''' <summary>
    ''' Control byte sent by MmTimerTick on every tick. The worker thread writes it, so whatever
    ''' value was written last before a tick is what goes out.
    ''' </summary>
    Private m_CANTxCode As Byte

    ''' <summary>
    ''' Test parameters loaded from settings: the fill time limit in seconds, the duty percentage,
    ''' the duty length in minutes, and the on and off pressures that bound each duty cycle.
    ''' </summary>
    Private m_MaxFillTime As Integer
    Private m_DutyPercentage As Integer
    Private m_DutyLengthMins As Integer
    Private m_DutyOnPressure As Double
    Private m_DutyOffPressure As Double

    ''' <summary>
    ''' Allowed unit temperature window, checked by RunTests before any test starts.
    ''' </summary>
    Private m_TemperatureMin As Double
    Private m_TemperatureMax As Double

    ''' <summary>
    ''' m_LogTempFile is the CSV being written during a run, and m_LogFileName is the base name,
    ''' without extension, used for the final zip. m_LogLastCANTick prevents a second row being
    ''' written for the same CAN timestamp.
    ''' </summary>
    Private m_LogFileDirectory As String
    Private m_LogFileName As String
    Private m_LogTempFile As String
    Private m_LogLastCANTick As UInt32

    ''' <summary>
    ''' Latest decoded readings. NewCANData overwrites them on each matching frame, and the timer,
    ''' the test state machines and the log writer read them.
    ''' </summary>
    Private m_SysP As Double
    Private m_Volts As Double
    Private m_DiagCodes As Byte
    Private m_Temp As Integer
    Private m_OnTime As Integer
    Private m_SWVer As Byte
    Private m_SerNum As Integer
    Private m_StatusField As Byte
    Private m_ErrorField As Byte

    ''' <summary>
    ''' m_Curr is the latest current sample. m_FiltCurr is the average over the short sampling
    ''' windows taken during fill tests. m_FiltCurrTotal averages every sample taken while the unit
    ''' reports running.
    ''' </summary>
    Private m_Curr As Double
    Private m_FiltCurr As Double
    Private m_FiltCurrTotal As Double

    ''' <summary>
    ''' Controls the off-load sampling window. The toggle marks that a window has opened, and the
    ''' timestamp is the CAN time at which it closes.
    ''' </summary>
    Private m_MeasuringToggle As Boolean
    Private m_MeasuringTimeStamp As UInt32

    ''' <summary>
    ''' True while the status byte shows any of the control-on bits; it gates all current averaging.
    ''' </summary>
    Private m_Running As Boolean

    ''' <summary>
    ''' m_UpdateTickCnt counts timer ticks toward the next refresh, and m_ImgUpd selects one of four
    ''' running-animation frames.
    ''' </summary>
    Private m_UpdateTickCnt As Integer
    Private m_ImgUpd As Integer

    ''' <summary>
    ''' m_TestStopWatch times the steps inside each state machine and is reset or replaced by each
    ''' of them. m_MaxTestStopWatch restarts whenever a test is first selected and serves as the 40
    ''' s watchdog; DutySimTest uses it instead to measure its overall duration.
    ''' </summary>
    Private m_TestStopWatch As System.Diagnostics.Stopwatch
    Private m_MaxTestStopWatch As System.Diagnostics.Stopwatch
    ''' <summary>
    ''' One entry per test. Indices 0 to 9 match Test01Chk to Test10Chk, and Array.Clear sets every
    ''' entry to IDLE, which is value 0.
    ''' </summary>
    Private m_Tests(_UPD_TICK_REFRESH - 1) As Testing_t

    ''' <summary>
    ''' Current state of each test's state machine. Each machine returns to IDLE when it finishes,
    ''' except the duty test, which stays COMPLETE until RunTests resets all of them.
    ''' </summary>
    Private m_OffLoadCurrentState As OffLoadCurrent_t
    Private m_FillTestState As FillTest_t
    Private m_LeakTestState As LeakTest_t
    Private m_CANFailState As CANFail_t
    Private m_MaxPressState As MaxPres_t
    Private m_AlgorithmState As Algorith_t
    Private m_DutyState As DutyCycle_t

    Private m_OffLoadMaxCurrent As Double
    ''' <summary>
    ''' Set by FillTest when filling starts and cleared by NewCANData when the sampling window
    ''' closes.
    ''' </summary>
    Private m_OffLoadMeasuring As Boolean
    ''' <summary>
    ''' Running sums and sample counts behind m_FiltCurr and m_FiltCurrTotal. They are cleared only
    ''' in RunCmdClick, so the off-load average spans all four fill tests of a run.
    ''' </summary>
    Private m_CurrentAvgSum As Double
    Private m_CurrentAvgSamps As Double
    Private m_CurrentAvgSumTotal As Double
    Private m_CurrentAvgSampsTotal As Double

    ''' <summary>
    ''' Leak pressures. The start value is the raw pressure after stabilising, and the end value is
    ''' the filtered pressure when the test stops.
    ''' </summary>
    Private m_LeakTestStartPress As Double
    Private m_LeakTestEndPress As Double

    Private m_FillTestTimemS As Integer

    ''' <summary>
    ''' When True, the timer stops transmitting control frames. CANFailTest sets it to simulate lost
    ''' CAN, and both that test and RunTests' Finally block clear it.
    ''' </summary>
    Private m_CANNoTX As Boolean
    ''' <summary>
    ''' Set by the Stop button or by form closing. RunTests checks it once per loop pass, so the
    ''' current test finishes its present step before the loop ends.
    ''' </summary>
    Private StopFlag As Boolean
    Private TestThread As Threading.Thread

    Private LogWriter As IO.StreamWriter
    ''' <summary>
    ''' Lock object guarding every use of LogWriter on both the UI thread and the worker thread.
    ''' </summary>
    Private LogWriterMutex As New Object
    ''' <summary>
    ''' Set by FillTest. OffLoadTest fails unless at least one fill test ran during this run.
    ''' </summary>
    Private m_DidRamp As Boolean = False

    ''' <summary>
    ''' Lets NewCANData re-post itself to the UI thread with the same arguments.
    ''' </summary>
    Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)
    Private Enum OffLoadCurrent_t
        IDLE = 0
        EMPTY
        FILLING
        MEASURE
        WAIT
        COMPLETE
        FAIL
    End Enum

    Private Enum FillTest_t
        IDLE = 0
        EMPTY
        FILLING
        WAIT
        COMPLETE
        FAIL
    End Enum

    Private Enum LeakTest_t
        IDLE = 0
        FILLING
        STABILISE
        TEST
        COMPLETE
        FAIL
    End Enum

    Private Enum CANFail_t
        IDLE = 0
        EMPTY
        HOLD
        CAN_FAIL
        COMPLETE
        FAIL
    End Enum

    Private Enum MaxPres_t
        IDLE = 0
        EMPTY
        RUN
        RELEASE
        COMPLETE
        FAIL
    End Enum

    Private Enum Algorith_t
        IDLE = 0
        EMPTY
        FILL
        HOLD
        VENTFILL
        COMPLETE
        FAIL
    End Enum

    Private Enum DutyCycle_t
        IDLE = 0
        EMPTY
        PRE_FILL
        FILL_TIME
        VENT_HOLD
        FINAL_EMPTY
        COMPLETE
    End Enum

    ''' <summary>
    ''' Result each test function returns per call. RUNNING means RunTests should call the same
    ''' function again on its next loop pass.
    ''' </summary>
    Private Enum TestRep_t
        RUNNING = 0
        COMPLETE
        FAIL
    End Enum

    ''' <summary>
    ''' Per-test outcome shown as an icon. IDLE shows the stop image, RUNNING animates, PASS shows
    ''' OK, SKIPPED shows the skip image, and FAIL shows the warning image.
    ''' </summary>
    Private Enum Testing_t
        IDLE = 0
        RUNNING
        PASS
        FAIL
        SKIPPED
    End Enum

    Public Sub New()
        ' Identifiers are stored as text such as "0x798". The prefix is stripped before hex
        ' parsing, and a malformed stored value throws from the constructor.
        m_CANRxSID1 = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANRxSID1", "0x798").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_CANRxSID2 = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANRxSID2", "0x7A0").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_CANTxSID = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANTxSID", "0x799").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_CANRxSID3 = UInt32.Parse(GetSetting("ZalvaTia", "APS_CAN", "CANRxSID3", "0x797").Replace("0x", ""), Globalization.NumberStyles.HexNumber)
        m_CANTxCode = _CONTROL_OFF

        ' Numeric settings are parsed as plain text. The defaults are an 11 s fill limit, 40
        ' percent duty, 5 minutes, and 6.5 to 7.5 bar.
        m_MaxFillTime = Integer.Parse(GetSetting("ZalvaTia", "APS_FILL", "MaxTime", "11"))
        m_DutyPercentage = Integer.Parse(GetSetting("ZalvaTia", "APS_DUTY", "Percentage", "40"))
        m_DutyLengthMins = Integer.Parse(GetSetting("ZalvaTia", "APS_DUTY", "Length", "5"))
        m_DutyOnPressure = Double.Parse(GetSetting("ZalvaTia", "APS_DUTY", "OnPress", "6.5"))
        m_DutyOffPressure = Double.Parse(GetSetting("ZalvaTia", "APS_DUTY", "OffPress", "7.5"))

        m_TemperatureMin = Double.Parse(GetSetting("ZalvaTia", "APS_TEMP", "Min", "10"))
        m_TemperatureMax = Double.Parse(GetSetting("ZalvaTia", "APS_TEMP", "Max", "110"))

        ' The default log directory is a Logs folder beside the executable.
        m_LogFileDirectory = GetSetting("ZalvaTia", "APS_LOG", "LOG_DIR", System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\Logs")

        m_SysP = 0
        m_Volts = 0
        m_Temp = 0
        m_OnTime = 0
        m_SWVer = 0
        m_SerNum = 0

        m_MeasuringToggle = False

        m_UpdateTickCnt = 0
        m_ImgUpd = 0

        m_TestStopWatch = New Stopwatch()
        m_MaxTestStopWatch = New Stopwatch()

        m_OffLoadCurrentState = OffLoadCurrent_t.IDLE
        m_FillTestState = FillTest_t.IDLE
        m_LeakTestState = LeakTest_t.IDLE
        m_CANFailState = CANFail_t.IDLE
        m_MaxPressState = MaxPres_t.IDLE
        m_AlgorithmState = Algorith_t.IDLE
        m_DutyState = DutyCycle_t.IDLE

        m_CANNoTX = False
        StopFlag = False

        ' This call is required by the designer.
        InitializeComponent()

        ' From this point every CAN frame from the shared wrapper reaches NewCANData, until the
        ' Closing handler removes the subscription.
        AddHandler CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData

    End Sub

#Region "CAN Stuff"

    ''' <summary>
    ''' Decodes one CAN frame according to its identifier into the shared reading fields, updates
    ''' the current averages, and writes one CSV row per new CAN timestamp while a log is open.
    ''' </summary>
    Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32)

        ' Frames arrive on the CAN wrapper's thread. BeginInvoke re-posts the call without
        ' waiting, so all field updates and log writes happen on the UI thread.
        If (Me.InvokeRequired) Then
            Dim MsgDelegate As New NewCANDataDeleg(AddressOf NewCANData)
            Dim pa(1) As Object
            pa(0) = CANMsg
            pa(1) = CANTime
            Me.BeginInvoke(MsgDelegate, pa)
        Else
            If CANMsg.ID = m_CANRxSID1 Then
                ' For example, a raw pressure byte of 150 gives 7.5 bar, the fill target used by
                ' several tests.
                m_SysP = CANMsg.Data(0) * _P_GAIN ' Bar
                m_Volts = CANMsg.Data(1) * _V_GAIN ' Volts
                m_DiagCodes = CANMsg.Data(2) ' Bit field undefined at the moment
                m_Temp = CANMsg.Data(3) + _T_OFFSET
                ' Bytes 4 and 5 form a big-endian count. For example, bytes 0x01 and 0x00 give 256
                ' × 36 = 9216 seconds, which the timer shows as 02:33:36.
                m_OnTime = (CANMsg.Data(5) + (CANMsg.Data(4) * 256)) * _TIME_GAIN
                m_ErrorField = CANMsg.Data(6)
                m_StatusField = CANMsg.Data(7)

                ' The masked byte is converted to Boolean, so the unit counts as running if any of
                ' status bits 2, 4 or 64 is set.
                If (m_StatusField And (_APS_OPFLAG_SCTLON Or _APS_OPFLAG_CANCTLON Or _APS_OPFLAG_CANCTL)) Then
                    m_Running = True
                Else
                    m_Running = False
                End If

            ElseIf CANMsg.ID = m_CANRxSID2 Then
                m_SWVer = CANMsg.Data(0)
                m_SerNum = CANMsg.Data(7) + (CANMsg.Data(6) * 256)
            ElseIf CANMsg.ID = m_CANRxSID3 Then
                ' The first two data bytes are a big-endian 16-bit count. Reversing them lets
                ' BitConverter read them on a little-endian host; for example, 0x04 0xB0 is 1200,
                ' which gives 12.00 A.
                Dim TmpBytes As Byte() = New Byte(1) {}
                Buffer.BlockCopy(CANMsg.Data, 0, TmpBytes, 0, 2)
                Array.Reverse(TmpBytes)
                m_Curr = BitConverter.ToUInt16(TmpBytes, 0) * _C_GAIN

                ' Off-load window. After FillTest sets m_OffLoadMeasuring, the first sample taken
                ' while running opens a window that ends 400 CAN time units later. Samples up to
                ' that time join the average, and the first sample past it closes the window
                ' without being counted. Samples taken while the unit is not running are ignored.
                If (m_OffLoadMeasuring) Then
                    If (Not m_MeasuringToggle And m_Running) Then
                        m_MeasuringToggle = True
                        m_MeasuringTimeStamp = CANTime + 400
                        m_CurrentAvgSum += m_Curr
                        m_CurrentAvgSamps += 1
                        m_FiltCurr = m_CurrentAvgSum / m_CurrentAvgSamps
                    ElseIf (m_Running) Then
                        If (CANTime > m_MeasuringTimeStamp) Then
                            m_MeasuringToggle = False
                            m_OffLoadMeasuring = False
                        Else
                            m_CurrentAvgSum += m_Curr
                            m_CurrentAvgSamps += 1
                            m_FiltCurr = m_CurrentAvgSum / m_CurrentAvgSamps
                        End If

                    End If

                End If

                ' The whole-run average includes every sample taken while running, whichever test
                ' is active.
                If (m_Running) Then
                    m_CurrentAvgSumTotal += m_Curr
                    m_CurrentAvgSampsTotal += 1
                    m_FiltCurrTotal = m_CurrentAvgSumTotal / m_CurrentAvgSampsTotal
                End If
            Else
                ' Frames with any other identifier are ignored entirely and produce no log row.
                Exit Sub
            End If
            ' One row is written per distinct CAN timestamp, and frames sharing the previous row's
            ' time add no row. Each row holds the latest value of every field, whichever frame
            ' triggered it.
            If (m_LogLastCANTick <> CANTime) Then
                SyncLock (LogWriterMutex)
                    If (LogWriter IsNot Nothing) Then

                        ' The test number column holds 1 to 10 for the running test, or 0 between
                        ' tests and before the run starts.
                        Dim TestNum As Integer = 0
                        For Idx = 0 To m_Tests.Length - 1
                            If (m_Tests(Idx) = Testing_t.RUNNING) Then
                                TestNum = Idx + 1
                            End If
                        Next
                        ' The time column is CANTime divided by 1000.
                        Dim msg As String = (CANTime / 1000).ToString + ","
                        msg += m_SysP.ToString + ","
                        msg += m_Volts.ToString + ","
                        msg += m_DiagCodes.ToString + ","
                        msg += m_Temp.ToString + ","
                        msg += m_OnTime.ToString + ","
                        msg += m_ErrorField.ToString + ","
                        msg += m_StatusField.ToString + ","
                        msg += m_Curr.ToString + ","
                        msg += TestNum.ToString
                        LogWriter.WriteLine(msg)

                    End If
                End SyncLock

                m_LogLastCANTick = CANTime
            End If

        End If
    End Sub
   
#End Region

#Region "Timer Things"

    ''' <summary>
    ''' Sends the control frame on every tick and, on every tenth tick, refreshes the reading labels
    ''' and the ten test icons from the shared fields.
    ''' </summary>
    Public Sub MmTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles mmTimer.Tick
        Try
            ' Ticks raised off the UI thread are dropped rather than marshalled.
            If (Me.InvokeRequired) Then
                Exit Sub
            End If

            If (Not mmTimer.IsRunning) Then
                Exit Sub
            End If

            ' The 8-byte frame carries the control byte first and zeros after it. Because it goes
            ' out on every tick, a change to m_CANTxCode reaches the unit on the next tick, except
            ' while CANFailTest suppresses transmission.
            If (Not m_CANNoTX) Then
                CANWrapper.Instance.SendCANMsg(CInt(m_CANTxSID), New Byte() {m_CANTxCode, 0, 0, 0, 0, 0, 0, 0}, 8, 0, False, False)
            End If

            m_UpdateTickCnt += 1

            If (m_UpdateTickCnt >= _UPD_TICK_REFRESH) Then
                m_UpdateTickCnt = 0
                PresLbl.Text = "Pressure: " + m_SysP.ToString("F2")
                VoltLbl.Text = "Voltage: " + m_Volts.ToString("F2")
                TempLbl.Text = "Temp: " + m_Temp.ToString("D3")
                CurrentLbl.Text = "Current: " + m_Curr.ToString("F2")
                AvgCurrentLbl.Text = "Avg Current: " + m_FiltCurrTotal.ToString("F2")
                SWVerLbl.Text = "SW Ver:" + m_SWVer.ToString("X2")
                SerialNumLbl.Text = "S/N: " + m_SerNum.ToString("D4")
                ' Splits the on-time into hours, minutes and seconds. For example, 9216 gives 2
                ' hours, (9216 − 7200) \ 60 = 33 minutes and 9216 mod 60 = 36 seconds.
                Dim Hrs As Integer = m_OnTime \ 3600
                Dim Mins As Integer = (m_OnTime - (Hrs * 3600)) \ 60
                Dim Secs As Integer = m_OnTime Mod 60
                OnTimeLbl.Text = "On Time: " + Hrs.ToString("D2") + ":" + Mins.ToString("D2") + ":" + Secs.ToString("D2")

                ' m_ImgUpd advances once for each running test at every refresh. With one running
                ' test, the animation steps through Run1 to Run4 across four refreshes.
                Dim TmpImg As Image = My.Resources._Stop
                For Idx As Integer = 0 To m_Tests.Length - 1
                    If m_Tests(Idx) = Testing_t.IDLE Then
                        TmpImg = My.Resources._Stop
                    ElseIf m_Tests(Idx) = Testing_t.RUNNING Then
                        If m_ImgUpd = 0 Then
                            TmpImg = My.Resources.Run1
                        ElseIf m_ImgUpd = 1 Then
                            TmpImg = My.Resources.Run2
                        ElseIf m_ImgUpd = 2 Then
                            TmpImg = My.Resources.Run3
                        ElseIf m_ImgUpd = 3 Then
                            TmpImg = My.Resources.Run4
                        End If

                        m_ImgUpd = (m_ImgUpd + 1) Mod 4
                    ElseIf m_Tests(Idx) = Testing_t.PASS Then
                        TmpImg = My.Resources.OK
                    ElseIf m_Tests(Idx) = Testing_t.SKIPPED Then
                        TmpImg = My.Resources.Skip
                    Else
                        TmpImg = My.Resources.Warning
                    End If

                    ' Index n updates the checkbox numbered n + 1.
                    Select Case Idx
                        Case 0
                            Test01Chk.Image = TmpImg
                        Case 1
                            Test02Chk.Image = TmpImg
                        Case 2
                            Test03Chk.Image = TmpImg
                        Case 3
                            Test04Chk.Image = TmpImg
                        Case 4
                            Test05Chk.Image = TmpImg
                        Case 5
                            Test06Chk.Image = TmpImg
                        Case 6
                            Test07Chk.Image = TmpImg
                        Case 7
                            Test08Chk.Image = TmpImg
                        Case 8
                            Test09Chk.Image = TmpImg
                        Case 9
                            Test10Chk.Image = TmpImg
                    End Select
                Next

            End If

        Catch ex As Exception
            ' Any exception is logged and ends this tick only; the next tick runs normally.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' The timer starts only once the form is shown, so the labels and checkboxes exist before the
    ''' first refresh.
    ''' </summary>
    Public Sub APSProdTestShown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        mmTimer.Start()

    End Sub

#Region "Tests"

    ''' <summary>
    ''' Worker-thread loop. It checks the readings, resets every state machine, then repeatedly
    ''' picks the current test and steps its state machine once until no test remains or the user
    ''' stops. It reports overall pass or fail and always ends by restoring control off and
    ''' packaging the log.
    ''' </summary>
    Private Sub RunTests()
        Try

            ' Pre-checks use the latest decoded readings. A failure shows a dialog and returns
            ' before any state is reset, but the Finally block still runs and MakeFile zips
            ' whatever the log holds so far.
            If (m_Volts < _OFFLOAD_MAX_CURRENT) Then
                ThreadModalDialog.SetupMultiModalDialog(Me, "Voltage too low to run tests", "Voltage error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If (m_Temp > m_TemperatureMax) Then
                ThreadModalDialog.SetupMultiModalDialog(Me, "Temperature too high to run tests", "Temperature error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If (m_Temp < m_TemperatureMin) Then
                ThreadModalDialog.SetupMultiModalDialog(Me, "Temperature too low to run tests", "Temperature error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Invoke marshals each list or label update to the UI thread; this thread never
            ' changes controls directly.
            StatLst.Invoke(Sub() StatLst.Items.Clear())

            m_TestStopWatch.Stop()

            ' Resets every state machine so a rerun starts from IDLE, including the duty test,
            ' which otherwise stays COMPLETE.
            m_OffLoadCurrentState = OffLoadCurrent_t.IDLE
            m_FillTestState = FillTest_t.IDLE
            m_LeakTestState = LeakTest_t.IDLE
            m_LeakTestStartPress = 0
            m_LeakTestEndPress = 0
            m_CANFailState = CANFail_t.IDLE
            m_MaxPressState = MaxPres_t.IDLE
            m_AlgorithmState = Algorith_t.IDLE
            m_DutyState = DutyCycle_t.IDLE

            StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Testing started at " + Now.ToLongTimeString))

            While (Not StopFlag)
                Dim RunningTestNum As Integer
                ' Select current
                Dim Found = False

                ' Picks the first entry that is IDLE or RUNNING and steps over PASS, FAIL and
                ' SKIPPED entries. A newly picked IDLE test restarts the 40 s watchdog, while a
                ' test still RUNNING keeps its existing watchdog.
                For Idx = 0 To m_Tests.Length - 1

                    If (m_Tests(Idx) = Testing_t.IDLE) Then
                        Found = True
                        m_Tests(Idx) = Testing_t.RUNNING
                        m_MaxTestStopWatch.Stop()
                        m_MaxTestStopWatch = Stopwatch.StartNew()
                        RunningTestNum = Idx
                        Exit For
                    ElseIf (m_Tests(Idx) = Testing_t.RUNNING) Then
                        Found = True
                        m_Tests(Idx) = Testing_t.RUNNING
                        RunningTestNum = Idx
                        Exit For
                    End If
                Next

                ' No IDLE or RUNNING entries are left, so the run is over. The status label shows
                ' failure if any entry is FAIL.
                If (Not Found) Then
                    ' Check if any failed
                    Dim FailFound As Boolean = False
                    For Idx = 0 To m_Tests.Length - 1
                        If (m_Tests(Idx) = Testing_t.FAIL) Then
                            ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Testing failed, ask Sam!")
                            FailFound = True
                            Exit For
                        End If
                    Next
                    If (Not FailFound) Then
                        ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Testing Passed")
                    End If
                    Exit While
                End If


                Dim TestResult As TestRep_t

                ' Entries 0 to 3 are four repeats of the fill test. They share m_FillTestState,
                ' which returns to IDLE after each repeat.
                Select Case RunningTestNum
                    Case 0 To 3
                        TestResult = FillTest()
                    Case 4
                        TestResult = OffLoadTest()
                    Case 5
                        TestResult = LeakTest()
                    Case 6
                        TestResult = CANFailTest()
                    Case 7
                        TestResult = MaxPressureTest()
                    Case 8
                        TestResult = AlgorithmTest()
                    Case 9
                        TestResult = DutySimTest()
                End Select

                ' A RUNNING result leaves the entry unchanged, so the same test is stepped again
                ' on the next pass.
                If (TestResult = TestRep_t.COMPLETE) Then
                    m_Tests(RunningTestNum) = Testing_t.PASS
                ElseIf (TestResult = TestRep_t.FAIL) Then
                    m_Tests(RunningTestNum) = Testing_t.FAIL

                    ' The dialog blocks this thread. Any answer other than Yes ends the run,
                    ' leaving the remaining tests IDLE.
                    If (ThreadModalDialog.SetupMultiModalDialog(Me, "Test failed do you wish to carry on?", "Carry on Testing", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes) Then
                        Exit While
                    End If
                End If

                ' Each pass steps one state machine once and then yields for about 1 ms, so every
                ' timing inside the tests is polled rather than exact.
                Threading.Thread.Sleep(1)
            End While

        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        Finally
            ' Whatever ended the loop, transmission resumes with control off, so the unit is
            ' neither left running nor left without control frames, and then the log is packaged.
            m_CANNoTX = False
            m_CANTxCode = _CONTROL_OFF
            MakeFile()


        End Try
    End Sub

    ''' <summary>
    ''' Closes the CSV log, zips it into a temporary file with progress shown on the status bar, and
    ''' moves the zip into the log directory under the name chosen by CreateSafeName.
    ''' </summary>
    Private Sub MakeFile()
        Try


            ' After a stop, the interrupted test goes back to IDLE so its icon shows the stop
            ' image instead of the animation.
            If (Me.StopFlag) Then
                For Idx = 0 To m_Tests.Length - 1
                    If (m_Tests(Idx) = Testing_t.RUNNING) Then
                        m_Tests(Idx) = Testing_t.IDLE
                        Exit For
                    End If
                Next
            End If

            ' This may run after the form has closed, in which case the list update is skipped.
            If (Not Me.IsDisposed) Then
                StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Testing ended at " + Now.ToLongTimeString))
            End If
            SyncLock (LogWriterMutex)
                ' If the Closing handler has already closed and cleared the writer, there is no
                ' log to package.
                If (LogWriter Is Nothing) Then
                    Exit Sub
                End If
                LogWriter.Close()
                LogWriter.Dispose()
                LogWriter = Nothing
            End SyncLock


            Dim FullZipPath As String = String.Format("{0}\{1}.zip", m_LogFileDirectory, m_LogFileName)

            ' Shortening is for display only. A path longer than 70 characters is shown as its
            ' first 7, then "...", then its last 70, so a 100-character path is shown as 80.
            If (FullZipPath.Length > 70) Then
                FullZipPath = FullZipPath.Substring(0, 7) + "..." + FullZipPath.Substring(FullZipPath.Length - 70, 70)
            End If

            StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Filename " + FullZipPath))

            ' The zip is built in a fresh temporary file and moved into the log directory only
            ' once it is complete.
            Dim TempFileName As String = IO.Path.GetTempFileName()

            Dim TmpFStream As IO.FileStream = IO.File.Create(TempFileName)
            ' The temporary CSV is renamed to the log's base name in the temp directory so the zip
            ' entry gets that name. Any older file with the same name is deleted first, because
            ' File.Move throws if the target exists.
            Dim ThrowAwayCSVPath As String = IO.Path.GetDirectoryName(m_LogTempFile) _
                & "\" + m_LogFileName + ".csv"

            If IO.File.Exists(ThrowAwayCSVPath) Then
                IO.File.Delete(ThrowAwayCSVPath)
            End If

            IO.File.Move(m_LogTempFile, ThrowAwayCSVPath)

            Dim LogZipStream As New ZipOutputStream(TmpFStream)
            ' SharpZipLib takes a compression level from 0 to 9; 3 is used here.
            LogZipStream.SetLevel(3)
            Dim ThrowAwayCSVFile As New IO.FileInfo(ThrowAwayCSVPath)


            Dim LogZipEntry As New ZipEntry(IO.Path.GetFileName(ThrowAwayCSVPath))
            ' The entry's size and date are taken from the CSV before any data is written.
            LogZipEntry.Size = ThrowAwayCSVFile.Length
            LogZipEntry.DateTime = ThrowAwayCSVFile.LastWriteTime
            LogZipStream.PutNextEntry(LogZipEntry)

            ' Copies the CSV in 4096-byte chunks and updates the progress bar after each; the
            ' final chunk is whatever length remains.
            Dim ByteArray(4095) As Byte
            Using LogCSVFileStream As IO.FileStream = IO.File.OpenRead(ThrowAwayCSVPath)
                Me.Invoke(Sub() TSPBar.Maximum = CInt(LogCSVFileStream.Length))

                Me.Invoke(Sub() TSPBar.Value = 0)
                Me.Invoke(Sub() TSPBar.Visible = True)
                Me.Invoke(Sub() TsStat.Text = "Zipping Log")
                While (LogCSVFileStream.Length <> LogCSVFileStream.Position)
                    Dim Size As Integer = CInt(LogCSVFileStream.Length - LogCSVFileStream.Position)
                    If (Size < 4096) Then
                        LogCSVFileStream.Read(ByteArray, 0, Size)
                        LogZipStream.Write(ByteArray, 0, Size)
                    Else
                        LogCSVFileStream.Read(ByteArray, 0, 4096)
                        LogZipStream.Write(ByteArray, 0, 4096)
                    End If
                    Me.Invoke(Sub() TSPBar.Value = CInt(LogCSVFileStream.Position))
                End While
            End Using

            Me.Invoke(Sub() TsStat.Text = "")
            Me.Invoke(Sub() TSPBar.Visible = False)

            LogZipStream.CloseEntry()
            ' IsStreamOwner makes Close also close the underlying temporary FileStream, releasing
            ' the file before it is moved.
            LogZipStream.IsStreamOwner = True
            LogZipStream.Close()

            Dim NewFullZipPath As String = String.Format("{0}\{1}.zip", m_LogFileDirectory, m_LogFileName)
            ' The move runs on a background task, so this method goes on without waiting for it.
            Task.Run(Sub() IO.File.Move(TempFileName, NewFullZipPath))

            ' Only the zip is kept; the renamed CSV is deleted.
            IO.File.Delete(ThrowAwayCSVPath)
        Catch ex As Exception
            ' Any failure is logged and also shown to the user in a message box.
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Decides in a single call. It fails if no fill test ran this run; otherwise it passes when
    ''' the window-averaged current is below 13, so 12.40 passes and 13.00 fails. Both outcomes add
    ''' the average to the status list.
    ''' </summary>
    Private Function OffLoadTest() As TestRep_t
        If (Not m_DidRamp) Then
            StatLst.Invoke(Sub() StatLst.Items.Insert(0, "No ramp tests run to measure off load current"))
            Return TestRep_t.FAIL
        End If

        If (m_FiltCurr >= _OFFLOAD_MAX_CURRENT) Then
            StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Average off load current " + m_FiltCurr.ToString("F2") + "Amps"))
            Return TestRep_t.FAIL
        End If

        StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Average off load current " + m_FiltCurr.ToString("F2") + "Amps"))

        Return TestRep_t.COMPLETE

    End Function

    ''' <summary>
    ''' Ramp test, run four times. It empties to 0 bar if needed, fills with the vent shut until 7.5
    ''' bar or until the fill time limit, records the fill time, then waits 1 s. It also starts the
    ''' off-load current sampling window used by OffLoadTest.
    ''' </summary>
    Private Function FillTest() As TestRep_t
        m_DidRamp = True

        ' The watchdog overrides whatever state the machine is in, so the next Select goes
        ' straight to FAIL.
        If (m_MaxTestStopWatch.ElapsedMilliseconds >= _MAX_TEST_TIME) Then
            m_FillTestState = FillTest_t.FAIL
        End If

        Select Case m_FillTestState

            Case FillTest_t.IDLE
                m_TestStopWatch.Stop()
                m_TestStopWatch.Reset()
                ' The comparison with 0 is exact because a raw byte of 0 scales to exactly 0.0.
                If (m_SysP <> 0) Then
                    m_FillTestState = FillTest_t.EMPTY
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                Else
                    m_FillTestState = FillTest_t.FILLING
                    m_OffLoadMeasuring = True
                    m_TestStopWatch = Stopwatch.StartNew()
                End If

            ' Vents until the pressure reads 0, then switches control off and waits more than 1 s
            ' before filling. Current sampling starts together with the fill.
            Case FillTest_t.EMPTY
                m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                If (m_SysP = 0) Then
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_OffLoadMeasuring = True
                            m_FillTestState = FillTest_t.FILLING
                            m_TestStopWatch.Stop()
                            m_TestStopWatch = Stopwatch.StartNew()
                        End If
                    End If
                Else
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                End If

            ' Checks the fill time limit before the pressure, so a call that reaches both at once
            ' fails. The limit is m_MaxFillTime seconds, 11 by default, and the target is 7.5 bar,
            ' a raw byte of 150.
            Case FillTest_t.FILLING
                m_CANTxCode = _APS_CONTROL_ON_VENT_OFF
                ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Filling")
                If (m_TestStopWatch.ElapsedMilliseconds >= (m_MaxFillTime * 1000)) Then
                    m_CANTxCode = _CONTROL_OFF
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Fill Time = Exceeded")
                    m_FillTestState = FillTest_t.FAIL
                ElseIf (m_SysP >= 7.5) Then
                    m_CANTxCode = _CONTROL_OFF
                    m_TestStopWatch.Stop()
                    ' The fill time is stored and logged in seconds; for example, 6234 ms is shown
                    ' as 6.2.
                    m_FillTestTimemS = CInt(m_TestStopWatch.ElapsedMilliseconds)
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Fill Time = " + (m_TestStopWatch.ElapsedMilliseconds / 1000).ToString("F1"))
                    StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Ramp test fill Time = " + (m_TestStopWatch.ElapsedMilliseconds / 1000).ToString("F1")))
                    ' The same stopwatch is reused for the 1 s wait after filling.
                    m_TestStopWatch.Reset()
                    m_TestStopWatch.Start()
                    m_FillTestState = FillTest_t.WAIT
                End If

            Case FillTest_t.WAIT
                If (m_TestStopWatch.ElapsedMilliseconds >= 1000) Then
                    m_FillTestState = FillTest_t.COMPLETE
                End If

            ' COMPLETE and FAIL return to IDLE on the same call, so the next repeat of this test
            ' starts fresh.
            Case FillTest_t.COMPLETE
                m_FillTestState = FillTest_t.IDLE
                Return TestRep_t.COMPLETE

            Case FillTest_t.FAIL
                m_TestStopWatch.Stop()
                m_FillTestState = FillTest_t.IDLE
                Return TestRep_t.FAIL

        End Select

        Return TestRep_t.RUNNING
    End Function

    ''' <summary>
    ''' Fills to 7.5 bar and lets the pressure settle for 10 s. It then follows a filtered pressure
    ''' for up to 300 s, failing early if the filtered value drops more than 0.2 below the settled
    ''' start pressure. Otherwise it completes when the 300 s run out and reports the drop, and both
    ''' outcomes hold for 1 s before returning.
    ''' </summary>
    Private Function LeakTest() As TestRep_t
        If (m_MaxTestStopWatch.ElapsedMilliseconds >= _MAX_TEST_TIME) Then
            m_LeakTestState = LeakTest_t.FAIL
        End If

        ' State machine
        Select Case m_LeakTestState
            Case LeakTest_t.IDLE
                m_CANTxCode = _CONTROL_OFF
                m_LeakTestState = LeakTest_t.FILLING

            Case LeakTest_t.FILLING
                If (m_SysP < 7.5) Then
                    m_CANTxCode = _APS_CONTROL_ON_VENT_OFF
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Filling")
                Else
                    m_CANTxCode = _CONTROL_OFF
                    m_TestStopWatch.Reset()
                    m_TestStopWatch = Stopwatch.StartNew()

                    m_LeakTestState = LeakTest_t.STABILISE
                End If


            Case LeakTest_t.STABILISE
                ' Filling plus the 10 s settle must finish within the 40 s watchdog that started
                ' when the test was selected.
                If (m_TestStopWatch.ElapsedMilliseconds >= _STABILISE_TIME_MS) Then
                    m_LeakTestStartPress = m_SysP
                    ' The accumulator is seeded with the start pressure × 1000, so 7.5 bar gives
                    ' 7500.
                    m_LeakAccum = CDec(m_SysP) * _LEAK_GAIN
                    m_TestStopWatch.Reset()
                    m_LeakTestState = LeakTest_t.TEST
                    m_TestStopWatch = Stopwatch.StartNew()
                Else
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Pressure stabilising")
                End If


            Case LeakTest_t.TEST
                ' Stopping the watchdog freezes its elapsed time below 40 s, so the per-test
                ' timeout cannot cut off the 300 s measurement.
                m_MaxTestStopWatch.Stop()
                ' Each step adds the gap between the reading and the filtered value. For example,
                ' with the filtered value at 7.50 and a reading of 7.40, the accumulator drops by
                ' 0.10 and the filtered value by 0.0001.
                m_LeakAccum += m_SysP - m_LeakPressFilt
                m_LeakPressFilt = m_LeakAccum / _LEAK_GAIN

                If (m_TestStopWatch.ElapsedMilliseconds >= _LEAK_TEST_TIME_MS) Then
                    m_LeakTestEndPress = m_LeakPressFilt

                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Pressure leak = " + ((m_LeakTestStartPress - m_LeakTestEndPress).ToString("F2")))
                    StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Pressure leak = " + ((m_LeakTestStartPress - m_LeakTestEndPress).ToString("F2"))))
                    m_TestStopWatch.Stop()
                    m_LeakTestState = LeakTest_t.COMPLETE
                ElseIf (m_LeakPressFilt < (m_LeakTestStartPress - _LEAK_TEST_LEAK_MAX)) Then
                    m_LeakTestEndPress = m_LeakPressFilt
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Pressure leak = " + ((m_LeakTestStartPress - m_LeakTestEndPress).ToString("F2")))
                    StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Pressure leak = " + ((m_LeakTestStartPress - m_LeakTestEndPress).ToString("F2")) + " Failed"))
                    m_LeakTestState = LeakTest_t.FAIL
                Else
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Start Pressure = " + (m_LeakTestStartPress.ToString("F2") + " time remaining " + LeakTimeDiff(m_TestStopWatch.ElapsedMilliseconds)))
                End If

            Case LeakTest_t.COMPLETE
                ' A stopped stopwatch starts a 1 s hold. Once a running stopwatch passes 1 s, the
                ' result is returned and the machine goes back to IDLE.
                If (Not m_TestStopWatch.IsRunning) Then
                    m_TestStopWatch = Stopwatch.StartNew()

                ElseIf (m_TestStopWatch.ElapsedMilliseconds >= 1000) Then
                    m_TestStopWatch.Stop()
                    m_LeakTestState = LeakTest_t.IDLE
                    Return TestRep_t.COMPLETE
                End If

            Case LeakTest_t.FAIL
                If (Not m_TestStopWatch.IsRunning) Then
                    m_TestStopWatch = Stopwatch.StartNew()

                ElseIf (m_TestStopWatch.ElapsedMilliseconds >= 1000) Then
                    m_TestStopWatch.Stop()
                    m_LeakTestState = LeakTest_t.IDLE
                    Return TestRep_t.FAIL
                End If

        End Select
        Return TestRep_t.RUNNING

    End Function

    ''' <summary>
    ''' Empties the unit and holds control off for 500 ms, then stops transmitting control frames.
    ''' It waits for the unit's status to report the lost CAN, resumes transmission, vents to 0 and
    ''' returns pass. If the 40 s watchdog expires first, the FAIL path vents and restores
    ''' transmission instead.
    ''' </summary>
    Private Function CANFailTest() As TestRep_t
        If (m_MaxTestStopWatch.ElapsedMilliseconds >= _MAX_TEST_TIME) Then
            m_CANFailState = CANFail_t.FAIL
        End If

        Select Case m_CANFailState
            Case CANFail_t.IDLE
                m_TestStopWatch.Stop()
                m_CANFailState = CANFail_t.EMPTY

            Case CANFail_t.EMPTY
                ' Vents until the pressure reads 0, then switches control off and waits more than
                ' 1 s before moving to HOLD.
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_CANTxCode = _CONTROL_OFF
                            m_TestStopWatch.Stop()
                            m_TestStopWatch = Stopwatch.StartNew()
                            m_CANFailState = CANFail_t.HOLD
                        End If
                    End If
                End If

            ' After 500 ms with control off, transmission stops, and the unit then receives no
            ' control frames.
            Case CANFail_t.HOLD
                If (m_TestStopWatch.ElapsedMilliseconds >= 500) Then
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Disabled CAN")
                    m_CANNoTX = True
                    m_CANFailState = CANFail_t.CAN_FAIL
                    m_TestStopWatch.Stop()
                Else
                    m_CANTxCode = _CONTROL_OFF ' This shouldn't change during this state but just in case
                End If

            Case CANFail_t.CAN_FAIL
                ' Waits until the status byte shows both CANFAIL (8) and CANCTLOFF (32), for
                ' example status 0x28. The label changes as soon as both bits appear, but
                ' transmission only resumes after more than another 1 s.
                If (m_StatusField And _APS_OPFLAG_CANFAIL) AndAlso (m_StatusField And _APS_OPFLAG_CANCTLOFF) Then
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Enabled CAN")
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_CANFailState = CANFail_t.COMPLETE
                            m_TestStopWatch.Stop()
                            m_CANNoTX = False
                        End If
                    End If
                End If

            ' After a pass, vents to 0 and waits more than 1 s before reporting COMPLETE.
            Case CANFail_t.COMPLETE
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_CANTxCode = _CONTROL_OFF
                            m_CANNoTX = False
                            m_CANFailState = CANFail_t.IDLE
                            m_TestStopWatch.Stop()
                            Return TestRep_t.COMPLETE
                        End If
                    End If
                End If

            ' On failure, vents to 0, then clears m_CANNoTX and control once more than 1 s has
            ' passed at 0 bar.
            Case CANFail_t.FAIL
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_CANTxCode = _CONTROL_OFF
                            m_CANNoTX = False
                            m_CANFailState = CANFail_t.IDLE
                            m_TestStopWatch.Stop()
                            Return TestRep_t.FAIL
                        End If
                    End If
                End If
        End Select

        Return TestRep_t.RUNNING
    End Function

    ''' <summary>
    ''' Empties the unit and settles for 1 s, then runs with the vent shut until the unit raises its
    ''' max-pressure error. It then releases and checks that the error clears, and finally vents to
    ''' 0 before returning.
    ''' </summary>
    Private Function MaxPressureTest() As TestRep_t
        If (m_MaxTestStopWatch.ElapsedMilliseconds >= _MAX_TEST_TIME) Then
            m_MaxPressState = MaxPres_t.FAIL
        End If

        Select Case m_MaxPressState
            Case MaxPres_t.IDLE
                m_TestStopWatch.Stop()
                ' Ok first drain
                m_MaxPressState = MaxPres_t.EMPTY
                m_CANTxCode = _APS_CONTROL_OFF_VENT_ON

            Case MaxPres_t.EMPTY
                If (m_SysP = 0) Then
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_MaxPressState = MaxPres_t.RUN
                            m_CANTxCode = _APS_CONTROL_ON_VENT_OFF
                            m_TestStopWatch.Stop()
                            m_TestStopWatch = Stopwatch.StartNew()
                        End If
                    End If
                End If

            Case MaxPres_t.RUN
                ' If pressure > ?? bar or max pres alert flag
                If (m_ErrorField And _APS_ERROR_PMAX) Then
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Max pressure alert seen")
                    StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Max pressure alert seen"))
                    m_CANTxCode = _CONTROL_OFF
                    m_TestStopWatch.Reset()
                    m_MaxPressState = MaxPres_t.RELEASE
                    m_TestStopWatch.Stop()
                    m_TestStopWatch = Stopwatch.StartNew()
                Else
                    If (m_SysP >= 9.9) Then
                        m_TestStopWatch.Reset()
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                        m_MaxPressState = MaxPres_t.FAIL
                    Else
                        ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Filling to max pressure")
                    End If
                End If
            Case MaxPres_t.RELEASE
                ' Control stays off for 5 s after the alert, then the vent opens. The PMAX bit
                ' must clear before 10 s have passed since the alert.
                If (m_TestStopWatch.ElapsedMilliseconds >= 5000) Then
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ' flag waiting 10 seconds for max pres flag to go


                    If (Not m_ErrorField And _APS_ERROR_PMAX) Then
                        m_CANTxCode = _CONTROL_OFF
                        m_MaxPressState = MaxPres_t.COMPLETE
                        m_TestStopWatch.Stop()
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds >= 10000) Then
                            m_CANTxCode = _CONTROL_OFF
                            m_MaxPressState = MaxPres_t.FAIL
                            m_TestStopWatch.Stop()
                        End If
                    End If
                End If

            ' Both end states vent to 0 and wait more than 1 s before returning their result.
            Case MaxPres_t.COMPLETE
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_MaxPressState = MaxPres_t.IDLE
                            m_TestStopWatch.Stop()
                            Return TestRep_t.COMPLETE
                        End If
                    End If
                End If

            Case MaxPres_t.FAIL
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_MaxPressState = MaxPres_t.IDLE
                            m_TestStopWatch.Stop()
                            Return TestRep_t.FAIL
                        End If
                    End If
                End If
        End Select
        Return TestRep_t.RUNNING
    End Function

    ''' <summary>
    ''' Empties the unit, fills above 6 bar, holds for 1 s, then runs with control on and the vent
    ''' open. It passes when the unit raises its PRIS error bit and fails through the 40 s watchdog
    ''' if that bit never appears.
    ''' </summary>
    Private Function AlgorithmTest() As TestRep_t
        If (m_MaxTestStopWatch.ElapsedMilliseconds >= _MAX_TEST_TIME) Then
            m_AlgorithmState = Algorith_t.FAIL
        End If

        Select Case m_AlgorithmState

            Case Algorith_t.IDLE
                m_TestStopWatch.Stop()
                m_TestStopWatch.Reset()
                m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                m_AlgorithmState = Algorith_t.EMPTY

            Case Algorith_t.EMPTY
                ' Unlike the other tests there is no 1 s settle once the unit is empty; filling
                ' starts on the next call.
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    m_CANTxCode = _CONTROL_OFF
                    m_AlgorithmState = Algorith_t.FILL
                End If

            Case Algorith_t.FILL
                m_CANTxCode = _APS_CONTROL_ON_VENT_OFF
                If (m_SysP > 6) Then
                    m_CANTxCode = _CONTROL_OFF
                    m_AlgorithmState = Algorith_t.HOLD
                    m_TestStopWatch = Stopwatch.StartNew()
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Holding")
                Else
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Filling")
                End If

            Case Algorith_t.HOLD
                If (m_TestStopWatch.ElapsedMilliseconds >= 1000) Then
                    m_TestStopWatch.Stop()
                    m_TestStopWatch.Reset()
                    m_AlgorithmState = Algorith_t.VENTFILL
                    ' 0x01 runs control with the vent open while the test watches for error bit
                    ' PRIS (8).
                    m_CANTxCode = _APS_CONTROL_ON_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Looking for algortihm error code")
                End If

            Case Algorith_t.VENTFILL
                If (m_ErrorField And _APS_ERROR_PRIS) Then
                    ' The first call that sees the bit reports OK and switches control off. A
                    ' later call moves on after more than 1 s.
                    If (Not m_TestStopWatch.IsRunning) Then
                        ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Algorithm OK")
                        StatLst.Invoke(Sub() StatLst.Items.Insert(0, "Algorithm OK"))
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_TestStopWatch.Stop()
                            m_TestStopWatch.Reset()
                            m_AlgorithmState = Algorith_t.COMPLETE
                        End If
                    End If
                End If

            Case Algorith_t.COMPLETE
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_TestStopWatch.Stop()
                            m_AlgorithmState = Algorith_t.IDLE
                            Return TestRep_t.COMPLETE
                        End If
                    End If
                End If

            Case Algorith_t.FAIL
                If (m_SysP <> 0) Then
                    ' Open vent valve to empty
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    If (Not m_TestStopWatch.IsRunning) Then
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_CANTxCode = _CONTROL_OFF
                    Else
                        If (m_TestStopWatch.ElapsedMilliseconds > 1000) Then
                            m_TestStopWatch.Stop()
                            m_AlgorithmState = Algorith_t.IDLE
                            Return TestRep_t.FAIL
                        End If
                    End If
                End If

        End Select

        Return TestRep_t.RUNNING
    End Function

    ''' <summary>
    ''' Simulates duty cycling. Each cycle fills from the on pressure to the off pressure, vents,
    ''' and rests for a time derived from the fill time, repeating until m_DutyLengthMins have
    ''' passed, after which it empties to 0. Instead of the 40 s watchdog, it restarts
    ''' m_MaxTestStopWatch on entry and uses it to time the whole run.
    ''' </summary>
    Private Function DutySimTest() As TestRep_t
        ' Static keeps the rest time between calls; it is recalculated at the end of each fill.
        Static DumpTime As Integer

        ' State machine
        Select Case m_DutyState
            Case DutyCycle_t.IDLE
                ' Reset stopwatch
                m_MaxTestStopWatch.Stop()
                m_MaxTestStopWatch = System.Diagnostics.Stopwatch.StartNew()

                If (m_SysP <> 0) Then
                    m_DutyState = DutyCycle_t.EMPTY
                Else
                    m_DutyState = DutyCycle_t.PRE_FILL
                End If
            Case DutyCycle_t.EMPTY
                If (m_SysP <> 0) Then
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                Else
                    m_CANTxCode = _CONTROL_OFF
                    m_DutyState = DutyCycle_t.PRE_FILL
                End If

            Case DutyCycle_t.PRE_FILL
                ' The compressor keeps running from PRE_FILL into FILL_TIME, because the control
                ' byte is left on when timing starts at the on pressure.
                If (m_SysP < m_DutyOnPressure) Then
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Filling")
                    m_TestStopWatch.Stop()
                    m_TestStopWatch.Reset()
                    m_CANTxCode = _APS_CONTROL_ON_VENT_OFF
                Else
                    m_TestStopWatch = Stopwatch.StartNew()
                    m_DutyState = DutyCycle_t.FILL_TIME
                End If

            Case DutyCycle_t.FILL_TIME
                If (m_SysP < m_DutyOffPressure) Then
                    ' Timing
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Timing")
                Else
                    ' Rest time is the fill time × (100 − percentage) / percentage. For example, a
                    ' 4000 ms fill at 40 percent gives 6000 ms, making the fill 40 percent of each
                    ' cycle; the percentage must be non-zero.
                    m_TestStopWatch.Stop()
                    m_DutyState = DutyCycle_t.VENT_HOLD
                    ' Work out dump time
                    DumpTime = CInt(m_TestStopWatch.ElapsedMilliseconds * ((100 - m_DutyPercentage) / m_DutyPercentage))
                    ' Release
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    m_TestStopWatch.Reset()
                    m_TestStopWatch = Stopwatch.StartNew()
                End If

            Case DutyCycle_t.VENT_HOLD
                ' The rest is counted from when venting began, so the vent-down time is included.
                ' The duration check comes first: with 5 minutes set, 299,999 ms gives 4 and the
                ' cycles continue, while 300,000 ms gives 5 and the final empty starts.
                If (m_SysP < m_DutyOnPressure) Then
                    m_CANTxCode = _CONTROL_OFF
                    If ((m_MaxTestStopWatch.ElapsedMilliseconds \ 60000) >= m_DutyLengthMins) Then
                        m_DutyState = DutyCycle_t.FINAL_EMPTY
                        m_TestStopWatch.Stop()
                        m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ElseIf (m_TestStopWatch.ElapsedMilliseconds >= DumpTime) Then
                        m_CANTxCode = _APS_CONTROL_ON_VENT_OFF
                        m_TestStopWatch.Stop()
                        m_TestStopWatch = Stopwatch.StartNew()
                        m_DutyState = DutyCycle_t.FILL_TIME
                    Else
                        ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Waiting test time remaining " + DutyTimeDiff(m_MaxTestStopWatch.ElapsedMilliseconds))
                    End If
                Else
                    ' While the pressure is at or above the on pressure, the vent stays open.
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                End If

            Case DutyCycle_t.FINAL_EMPTY
                If (m_SysP <> 0) Then
                    m_CANTxCode = _APS_CONTROL_OFF_VENT_ON
                    ShowStatusLbl.Invoke(Sub() ShowStatusLbl.Text = "Venting")
                Else
                    m_CANTxCode = _CONTROL_OFF
                    If (m_TestStopWatch.IsRunning) Then
                        If (m_TestStopWatch.ElapsedMilliseconds >= 1000) Then
                            m_TestStopWatch.Stop()
                            m_DutyState = DutyCycle_t.COMPLETE
                        End If
                    Else
                        m_TestStopWatch = Stopwatch.StartNew()
                    End If
                End If

            ' COMPLETE is not reset here; RunTests resets it before the next run.
            Case DutyCycle_t.COMPLETE
                Return TestRep_t.COMPLETE

        End Select

        Return TestRep_t.RUNNING
    End Function


#End Region

#Region "Button Methods"
    ''' <summary>
    ''' Copies the current settings into the options dialog and, only when it returns OK, applies
    ''' the new values and saves them. New CAN identifiers take effect on the next frame.
    ''' </summary>
    Public Sub OptionsCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsCmd.Click
        Dim TmpOptForm As New APSProdSettings()

        TmpOptForm.APSPrimaryTxID = m_CANRxSID1
        TmpOptForm.APSSecondaryTxID = m_CANRxSID2
        TmpOptForm.APSPrimaryRXID = m_CANTxSID
        TmpOptForm.AmpsPrimaryTxID = m_CANRxSID3

        TmpOptForm.LogDirectory = m_LogFileDirectory
        TmpOptForm.MaxFillTime = m_MaxFillTime
        TmpOptForm.DutyPercentage = m_DutyPercentage
        TmpOptForm.DutyLengthMinutes = m_DutyLengthMins
        TmpOptForm.DutyOnPressure = m_DutyOnPressure
        TmpOptForm.DutyOffPressure = m_DutyOffPressure
        TmpOptForm.TemperatureMin = m_TemperatureMin
        TmpOptForm.TemperatureMax = m_TemperatureMax

        TmpOptForm.APSSerNum = m_SerNum

        If (TmpOptForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
            m_CANRxSID1 = TmpOptForm.APSPrimaryTxID
            m_CANRxSID2 = TmpOptForm.APSSecondaryTxID
            m_CANTxSID = TmpOptForm.APSPrimaryRXID
            m_CANRxSID3 = TmpOptForm.AmpsPrimaryTxID
            m_LogFileDirectory = TmpOptForm.LogDirectory
            m_MaxFillTime = TmpOptForm.MaxFillTime
            m_DutyPercentage = TmpOptForm.DutyPercentage
            m_DutyLengthMins = TmpOptForm.DutyLengthMinutes
            m_DutyOnPressure = TmpOptForm.DutyOnPressure
            m_DutyOffPressure = TmpOptForm.DutyOffPressure
            m_TemperatureMin = TmpOptForm.TemperatureMin
            m_TemperatureMax = TmpOptForm.TemperatureMax

            ' Identifiers are saved as "0x" followed by hex, the form that the constructor parses
            ' back.
            SaveSetting("ZalvaTia", "APS_CAN", "CANRxSID1", "0x" + m_CANRxSID1.ToString("X"))
            SaveSetting("ZalvaTia", "APS_CAN", "CANRxSID2", "0x" + m_CANRxSID2.ToString("X"))
            SaveSetting("ZalvaTia", "APS_CAN", "CANTxSID", "0x" + m_CANTxSID.ToString("X"))
            SaveSetting("ZalvaTia", "APS_CAN", "CANRxSID3", "0x" + m_CANRxSID3.ToString("X"))

            SaveSetting("ZalvaTia", "APS_LOG", "LOG_DIR", m_LogFileDirectory)
            SaveSetting("ZalvaTia", "APS_FILL", "MaxTime", m_MaxFillTime.ToString())
            SaveSetting("ZalvaTia", "APS_DUTY", "Percentage", m_DutyPercentage.ToString())
            SaveSetting("ZalvaTia", "APS_DUTY", "Length", m_DutyLengthMins.ToString())
            ' Pressures are saved with one decimal and temperatures with none, so finer values
            ' come back rounded on the next load.
            SaveSetting("ZalvaTia", "APS_DUTY", "OnPress", m_DutyOnPressure.ToString("F1"))
            SaveSetting("ZalvaTia", "APS_DUTY", "OffPress", m_DutyOffPressure.ToString("F1"))
            SaveSetting("ZalvaTia", "APS_TEMP", "Min", m_TemperatureMin.ToString("F0"))
            SaveSetting("ZalvaTia", "APS_TEMP", "Max", m_TemperatureMax.ToString("F0"))


        End If

        TmpOptForm.Dispose()
    End Sub

    ''' <summary>
    ''' Starts a run. It marks every test IDLE, ensures the log directory exists, asks for
    ''' confirmation, resets the averages, opens a new CSV with its header, marks unchecked tests
    ''' SKIPPED and starts RunTests on a new thread.
    ''' </summary>
    Public Sub RunCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunCmd.Click

        ' Only one run at a time; clicks while the worker thread is alive are ignored.
        If (TestThread IsNot Nothing AndAlso TestThread.IsAlive) Then
            Exit Sub
        End If

        ' Create log
        Dim LogDir As New IO.DirectoryInfo(m_LogFileDirectory)

        ' Clearing sets every entry to IDLE (value 0), even if the user then answers No.
        Array.Clear(m_Tests, 0, m_Tests.Length)

        If (Not LogDir.Exists) Then

            LogDir.Create()
            SaveSetting("ZalvaTia", "APS_LOG", "LOG_DIR", m_LogFileDirectory)
        End If

        If (ThreadModalDialog.SetupMultiModalDialog(Me, "Log file will be saved to, " + _
                        LogDir.FullName, "Log File Directory", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes) Then

            ' Current averages and the ramp flag start empty for each run, so OffLoadTest only
            ' sees this run's fill tests.
            m_CurrentAvgSum = 0
            m_CurrentAvgSamps = 0
            m_FiltCurr = 0
            m_CurrentAvgSumTotal = 0
            m_CurrentAvgSampsTotal = 0
            m_FiltCurrTotal = 0
            m_DidRamp = False
            ' The name uses the serial number last received on CAN. If no secondary frame has
            ' arrived yet, the serial number is 0 and the log is named APS_0000.
            CreateSafeName(m_LogFileName)
            m_LogTempFile = System.IO.Path.GetTempFileName()

            ' Rows from NewCANData start appearing under this header as soon as the writer exists,
            ' before the worker thread starts.
            SyncLock (LogWriterMutex)
                LogWriter = System.IO.File.CreateText(m_LogTempFile)

                LogWriter.WriteLine("APS Production Test")
                LogWriter.WriteLine("APS Tested at " + Now.ToString("HH:mm:ss dd/MMM/yyyy"))
                LogWriter.WriteLine("APS SW Version " + m_SWVer.ToString("X2"))
                LogWriter.WriteLine("APS Serial Number " + m_SerNum.ToString())
                LogWriter.WriteLine("Time ms,System Pressure,Voltage,Diagnostic Codes,Temperature,Accumulated On Time,Errors,Status,Current A,Test Number")
            End SyncLock

            ' Tests are marked SKIPPED after the clear, so RunTests steps over them.
            SetSkipped()

            If (TestThread Is Nothing) Then
                StopFlag = False
                TestThread = New Threading.Thread(AddressOf RunTests)
                TestThread.Start()
            Else
                If (Not (TestThread.ThreadState = Threading.ThreadState.Running Or TestThread.ThreadState = Threading.ThreadState.WaitSleepJoin)) Then
                    StopFlag = False
                    TestThread = New Threading.Thread(AddressOf RunTests)
                    TestThread.Start()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only requests a stop; the worker notices at the top of its next pass, and MakeFile returns
    ''' the interrupted test to IDLE.
    ''' </summary>
    Public Sub StopCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopCmd.Click
        StopFlag = True

    End Sub

    ''' <summary>
    ''' Builds the base log name from the serial number, adding a counter until no zip with that
    ''' name exists. For example, serial 42 gives "APS_0042", and if that zip exists, "APS_0042 _1",
    ''' then "APS_0042 _2".
    ''' </summary>
    Private Sub CreateSafeName(ByRef FileName As String)
        FileName = "APS_" + m_SerNum.ToString("0000")
        Dim i As Integer = 1
        While (IO.File.Exists(m_LogFileDirectory + "\" + FileName + ".zip"))
            FileName = "APS_" + m_SerNum.ToString("0000") + " _" + i.ToString()
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Formats the leak test's remaining time. For example, 125,500 ms elapsed leaves 174,500 ms,
    ''' which gives 54 seconds, 2 minutes and 0 hours, shown as "00:02:54".
    ''' </summary>
    Private Function LeakTimeDiff(ByVal TestMillis As Long) As String
        Dim TimeRemaining As Integer = _LEAK_TEST_TIME_MS - TestMillis
        Dim Sec As Integer = (TimeRemaining \ 1000) Mod 60
        Dim Min As Integer = TimeRemaining \ 60000
        Dim Hour As Integer = TimeRemaining \ 3600000

        Return Hour.ToString("00") + ":" + Min.ToString("00") + ":" + Sec.ToString("00")
    End Function

    ''' <summary>
    ''' Formats the duty test's remaining time from its set length. For example, with 5 minutes and
    ''' 61,000 ms elapsed, 239,000 ms remain, shown as "00:03:59".
    ''' </summary>
    Private Function DutyTimeDiff(ByVal TestMillis As Long) As String
        Dim TimeRemaining As Integer = (m_DutyLengthMins * 60000) - TestMillis
        Dim Sec As Integer = (TimeRemaining \ 1000) Mod 60
        Dim Min As Integer = (TimeRemaining \ 60000) Mod 60
        Dim Hour As Integer = TimeRemaining \ 3600000

        Return Hour.ToString("00") + ":" + Min.ToString("00") + ":" + Sec.ToString("00")
    End Function

    ''' <summary>
    ''' Marks each unchecked test box as SKIPPED. Characters 4 and 5 of the control name give the
    ''' test number, so "Test03Chk" yields 3 and entry 2. Every control in TestGrp must be a
    ''' CheckBox, because the loop casts each one.
    ''' </summary>
    Private Sub SetSkipped()
        For Each Ctrl As CheckBox In TestGrp.Controls
            Dim TestNum As Integer
            If (Not Ctrl.Checked) Then
                If (Integer.TryParse(Ctrl.Name.Substring(4, 2), TestNum)) Then
                    m_Tests(TestNum - 1) = Testing_t.SKIPPED
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the log directory through the shell, or through xdg-open with the quoted full path
    ''' when running on Mono.
    ''' </summary>
    Public Sub TsOpenLogCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOpenLogCmd.Click
        Dim OpenLogDirProc As New Process

        OpenLogDirProc.StartInfo = New ProcessStartInfo(m_LogFileDirectory)
        ' Mono's shell execute tries to run a folder as a program and fails; xdg-open opens it.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then OpenLogDirProc.StartInfo = New ProcessStartInfo("xdg-open", """" & IO.Path.GetFullPath(m_LogFileDirectory) & """")
        OpenLogDirProc.Start()
        OpenLogDirProc.Dispose()
    End Sub

    ''' <summary>
    ''' Tears down in order. It unsubscribes from CAN so no more frames are posted, stops the timer
    ''' and waits for it, asks the worker loop to stop, then closes the log under the lock.
    ''' </summary>
    Private Sub APSProdTest_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RemoveHandler CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        If (mmTimer IsNot Nothing) Then
            mmTimer.Stop()
            ' Spins until the timer reports that it has stopped, so no tick runs during disposal.
            Do
            Loop While (mmTimer.IsRunning)
            mmTimer.SynchronizingObject = Nothing
            mmTimer.Dispose()
        End If

        ' If the worker reaches MakeFile after the writer has been cleared below, it finds
        ' LogWriter set to Nothing and produces no zip.
        StopFlag = True
        SyncLock (LogWriterMutex)
            If (LogWriter IsNot Nothing) Then
                LogWriter.Flush()
                LogWriter.Close()
                LogWriter.Dispose()
                LogWriter = Nothing
                m_LogFileName = ""
            End If
        End SyncLock
    End Sub

#End Region

    ''' <summary>
    ''' Leak limit in bar and the filter gain. With a gain of 1000, each step moves the filtered
    ''' pressure by one thousandth of its gap to the latest reading.
    ''' </summary>
    Private Const _LEAK_TEST_LEAK_MAX As Decimal = 0.2D
    Private m_LeakAccum As Decimal
    Private m_LeakPressFilt As Decimal
    Private Const _LEAK_GAIN As Decimal = 1000
End Class
