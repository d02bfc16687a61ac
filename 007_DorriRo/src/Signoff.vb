' Drives a four-stage sign-off test of a CAN-connected unit and logs it to CSV. NewCANData
' receives messages from the CANWrapper singleton and moves them onto the form's thread. It
' decodes each configured SignOffData signal in m_DataArray and, on each new CAN timestamp,
' appends a row through AddDataToCSV while a log is open. The mmTimer tick reads the same objects
' to refresh labels and the demand/feedback chart, advances the current test's state machine and
' sends the active test index on the control CAN ID. RunCmd_Click opens the CSV and arms the
' tests, and StopTesting closes it on request or once no test is IDLE or RUNNING.
Imports CalnoLin
Imports ZalviRio
Public Class Signoff

    ''' <summary>
    ''' Maximum points kept per chart series; the tick removes the oldest points beyond this so the
    ''' graph scrolls.
    ''' </summary>
    Private Const GRAPH_SIZE = 200
    ''' <summary>
    ''' Number of timer ticks between refreshes of the four test status images, so the running
    ''' animation advances once every 10 ticks rather than every tick.
    ''' </summary>
    Private Const _UPD_TICK_REFRESH = 10

    ''' <summary>
    ''' The signature must match NewCANData exactly, because BeginInvoke calls it with the two boxed
    ''' arguments in this order.
    ''' </summary>
    Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32) 'Defines the deligate for the eventhandler below
    ''' <summary>
    ''' Holds SignOffData objects, cast back on every read, shared by the decoder, the timer, the
    ''' CSV writers and the tests. The constructor and the configuration dialog replace it
    ''' wholesale, and its order fixes the CSV column order.
    ''' </summary>
    Private m_DataArray As New ArrayList

    ''' <summary>
    ''' Read from user settings, defaulting to a SignOffLogs folder beside the executable;
    ''' BrowseFoldCmd_Click changes it and CreateCSV creates it if missing.
    ''' </summary>
    Private m_LogFileDirectory As String = GetSetting("ZalvaTia", "Directories", "SignoffLogs", IO.Path.GetDirectoryName(Application.ExecutablePath) & "\SignOffLogs")
    Private m_LogFileName As String
    Private PointCnt As Integer = 0
    ''' <summary>
    ''' Largest demand or feedback value seen, used as the chart's Y maximum; it only grows, and is
    ''' reset to 0 only when a new configuration is loaded.
    ''' </summary>
    Private GraphMax As Double
    ''' <summary>
    ''' Open only between CreateCSV and StopTesting or closing; NewCANData writes rows only while it
    ''' is not Nothing, and LogWriterMutex serialises header and row writes.
    ''' </summary>
    Private LogWriter As System.IO.StreamWriter
    Private LogWriterMutex As New Object
    ''' <summary>
    ''' CAN timestamp of the last row written; comparing against it keeps the log to one row per
    ''' distinct timestamp, and AddDataToCSV prints it as the time column.
    ''' </summary>
    Private LastTick As UInt32
    Private m_UpdateTickCnt As Integer = 0

    ''' <summary>
    ''' Status of the four tests, indexed 0 ManualDemandTest, 1 RampDemandTest, 2 StepDemandTest, 3
    ''' LeakCheckTest; the index also picks the checkbox image and the value sent on the control ID.
    ''' </summary>
    Private m_Tests(3) As Testing_t
    Private m_IsTesting As Boolean
    ''' <summary>
    ''' Frame index 0 to 3 of the running animation, advanced once per running test at each image
    ''' refresh.
    ''' </summary>
    Private m_ImgUpd As Integer = 0
    ''' <summary>
    ''' One-shot timer that starts mmTimer two seconds after the form is shown; disposed in
    ''' StartGraph or on closing.
    ''' </summary>
    Private DelTmr As Threading.Timer

    ''' <summary>
    ''' Sub-state of each test's state machine, all reset to WAITING_ZERO by RunCmd_Click.
    ''' LeakCheckTest reuses the values for its own stages: restart timing, settle wait, measure,
    ''' report.
    ''' </summary>
    Private m_ManualDemand As DemandTest_t
    Private m_RampDemand As DemandTest_t
    Private m_StepDemand As DemandTest_t
    Private m_LeakTest As DemandTest_t

    ''' <summary>
    ''' Shared by all tests, which works because the tick only ever runs one test at a time and each
    ''' test resets it when it changes stage.
    ''' </summary>
    Private m_TestStopWatch As New Stopwatch
    ''' <summary>
    ''' Loop counter shared by RampDemandTest and StepDemandTest; each clears it in its DONE state
    ''' so the next one counts from zero.
    ''' </summary>
    Private m_TestCount As Integer

    ''' <summary>
    ''' IDLE must stay the zero value, because Array.Clear on m_Tests is used to mean that no test
    ''' has started.
    ''' </summary>
    Private Enum Testing_t
        IDLE
        RUNNING
        PASS
        FAIL
        SKIPPED
    End Enum

    Private Enum DemandTest_t
        WAITING_ZERO
        WAITING_PADDLE
        PADDLING
        DONE
    End Enum

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Subscribed for the form's lifetime; Signoff_Closing removes it so the singleton stops
        ' calling into a closed form.
        AddHandler CANWrapper.Instance().CANMessageRcvd, AddressOf NewCANData

        ' Add any initialization after the InitializeComponent() call.
        ' This code is kinda mental, it just gets all the CAN identifier data from the settings, deserialises it and 
        ' hands it to the data array used for display and file writing
        Dim SetupFileName As String = GetSetting("ZalvaTia", "Directories", "Signoff", "")
        ' With no saved setup m_DataArray stays empty, and RunCmd_Click refuses to start until a
        ' configuration is loaded.
        If SetupFileName <> "" Then
            Dim SignOffDataVec As New ArrayList
            ' The list handed to DeSerialise becomes the data array, so its items must be
            ' SignOffData, which every other method casts to.
            SignOffHelper.DeSerialise(SignOffDataVec, SetupFileName)
            m_DataArray = SignOffDataVec
        End If

        FolderTxt.Text = m_LogFileDirectory
        ' Each assignment fires ControlIDTxt_TextChanged, which validates the fields and saves
        ' them back; these key names must match the ones it saves under, LeakWiat included.
        ControlIDTxt.Text = GetSetting("ZalvaTia", "Signoff", "ControlID", "0x200")
        ControlStartBitTxt.Text = GetSetting("ZalvaTia", "Signoff", "ControlStartBit", "0")
        ControlLenTxt.Text = GetSetting("ZalvaTia", "Signoff", "ControlLength", "8")
        PaddleIdleTxt.Text = GetSetting("ZalvaTia", "Signoff", "PaddleIdle", "2000")
        AutoIdleTxt.Text = GetSetting("ZalvaTia", "Signoff", "AutoIdle", "2000")
        TestLoopsTxt.Text = GetSetting("ZalvaTia", "Signoff", "LoopCount", "2")
        LeakWaitTxt.Text = GetSetting("ZalvaTia", "Signoff", "LeakWiat", "5000")
        LeakTestTxt.Text = GetSetting("ZalvaTia", "Signoff", "LeakTest", "60000")

        ' All four tests start IDLE and testing is off, so the tick neither dispatches a test nor
        ' calls StopTesting.
        Array.Clear(m_Tests, 0, 4)
        m_IsTesting = False
    End Sub

    Public Sub NewCANData(ByVal CANMsg As iFaceCANMsg, ByVal CANTime As UInt32) 'Updates new CAN data
        ' This code descends the entire data array and updates the value by performing several bitshift operations 
        ' as is necessary to extract a ushort value for the data (as most if not all CAN data is transmitted this way.
        ' The signal time is then updated too. 

        If Me.InvokeRequired Then
            ' CANMessageRcvd may be raised off the form's thread. BeginInvoke posts this same call
            ' to the form's thread without blocking the caller, and the re-entered call takes the
            ' Else branch, so decoding never overlaps the timer's reads.
            Dim Deleg As New NewCANDataDeleg(AddressOf NewCANData)
            Dim Args(1) As Object
            Args(0) = CANMsg
            Args(1) = CANTime
            Me.BeginInvoke(Deleg, Args)
        Else
            For Each Dataob As SignOffData In m_DataArray
                Dim TempULong As UInt64
                Dim TempUint16 As UInt16
                ' Several signals may share one ID; each is decoded from the same frame.
                If CANMsg.ID = Dataob.ID Then
                    ' The whole payload is read as one little-endian UInt64, so Data must hold at
                    ' least 8 bytes or ToUInt64 throws.
                    TempULong = BitConverter.ToUInt64(CANMsg.Data, 0)
                    ' Big endian counts Startbit from the top bit of byte 0. Reversing puts byte 0
                    ' at the top of the UInt64, and a right shift of 64 - (Startbit + Length)
                    ' drops the field to the bottom: Startbit 8, Length 16 shifts by 40, leaving
                    ' byte 1 high and byte 2 low. Little endian counts from bit 0 of byte 0, so
                    ' Startbit 16, Length 8 extracts byte 2. Either way the result fits a UInt16
                    ' only while Length is at most 16.
                    If Dataob.BigEndian = True Then
                        'If big endian we must make it right

                        'This sets the wanted start position
                        Dim BitShift As Integer = 64 - (Dataob.Startbit + Dataob.Length)
                        'This sets the bits which share the 4 lowest bits for the length specified
                        Dim Bytez() As Byte = BitConverter.GetBytes(TempULong)
                        'Flip the array in the case of big endian
                        Array.Reverse(Bytez)
                        'The bytes are now in big endian
                        TempULong = BitConverter.ToUInt64(Bytez, 0)

                        'Bit shift down to let the 4 bits we care about from the startbit pos
                        TempULong = TempULong >> BitShift
                        'Masks off all the correct bits
                        TempULong = TempULong And CULng(System.Math.Pow(2, Dataob.Length) - 1)
                        'cast into the uint16 necessary.
                        TempUint16 = CUShort(TempULong)
                    Else
                        'Code for little endian.
                        'Isolate start bit pos
                        Dim BitMask As ULong = (CULng(Math.Pow(2, Dataob.Length) - 1)) << Dataob.Startbit
                        'Mask with tempulong so now just start bit pos
                        TempUint16 = (TempULong And BitMask) >> Dataob.Startbit
                    End If

                    ' Signed reads the 16 bits as two's complement before Gain, so 0xFFFF becomes
                    ' -1. The sign comes from bit 15, so a shorter field is not sign-extended: an
                    ' 8-bit 0xFF stays 255.
                    If Dataob.Signed = True Then
                        Dataob.Data = BitConverter.ToInt16(BitConverter.GetBytes(TempUint16), 0) * Dataob.Gain
                    Else
                        Dataob.Data = BitConverter.ToUInt16(BitConverter.GetBytes(TempUint16), 0) * Dataob.Gain
                    End If
                    Dataob.SignalTime = CANTime
                End If
            Next
            ' A row is written once the first message with a new timestamp has been decoded; later
            ' messages with that same timestamp update the objects, but their values first appear
            ' in the next row.
            If LastTick <> CANTime Then
                LastTick = CANTime
                If LogWriter IsNot Nothing Then
                    AddDataToCSV()
                End If
            End If
        End If
    End Sub

    Private Sub mmTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mmTimer.Tick
        'This code updates both the GUI field and the graph work. It is tied to the timer so alwayds runs regardless 
        'of what CAN messages are coming over.
        Try

            'Add points to the feedback and demand vectors
            ' The chart holds no series under Mono (see InitializeComponent), so its calls are skipped there.
            For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                ' ControlVariable signals get no label or plot but are still logged. Demand goes
                ' to series 0 and feedback to series 1, each plotted at its SignalTime.
                Select Case CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle
                    Case SignOffData.LoggerStyle_t.ControlVariable
                    Case SignOffData.LoggerStyle_t.DemandLive
                        DemandLbl.Text = "Demand: " & CType(m_DataArray(LoopCnt), SignOffData).DataStr
                        If Chart1.Series.Count > 0 Then Chart1.Series(0).Points.Add(New System.Windows.Forms.DataVisualization.Charting.DataPoint(CType(m_DataArray(LoopCnt), SignOffData).SignalTime, CType(m_DataArray(LoopCnt), SignOffData).Data))
                        If GraphMax < CType(m_DataArray(LoopCnt), SignOffData).Data Then
                            GraphMax = CType(m_DataArray(LoopCnt), SignOffData).Data
                        End If
                    Case SignOffData.LoggerStyle_t.FeedbackLive
                        FeedbackLbl.Text = "Feedback:  " & CType(m_DataArray(LoopCnt), SignOffData).DataStr
                        If Chart1.Series.Count > 0 Then Chart1.Series(1).Points.Add(New System.Windows.Forms.DataVisualization.Charting.DataPoint(CType(m_DataArray(LoopCnt), SignOffData).SignalTime, CType(m_DataArray(LoopCnt), SignOffData).Data))
                        If GraphMax < CType(m_DataArray(LoopCnt), SignOffData).Data Then
                            GraphMax = CType(m_DataArray(LoopCnt), SignOffData).Data
                        End If
                    Case SignOffData.LoggerStyle_t.VoltageLive
                        VoltLbl.Text = "Volts: " & CType(m_DataArray(LoopCnt), SignOffData).DataStr
                    Case SignOffData.LoggerStyle_t.PressureLive
                        PresLbl.Text = "Pressure: " & CType(m_DataArray(LoopCnt), SignOffData).DataStr
                    Case SignOffData.LoggerStyle_t.TempLive
                        TempLbl.Text = "Temp: " & CType(m_DataArray(LoopCnt), SignOffData).DataStr
                    Case SignOffData.LoggerStyle_t.CurrentLive
                        CurrentLbl.Text = "Current: " & CType(m_DataArray(LoopCnt), SignOffData).DataStr
                End Select
            Next

            'Remove any unwanted points.
            While Chart1.Series.Count > 0 AndAlso Chart1.Series(0).Points.Count > GRAPH_SIZE
                Chart1.Series(0).Points.RemoveAt(0)
            End While
            While Chart1.Series.Count > 0 AndAlso Chart1.Series(1).Points.Count > GRAPH_SIZE
                Chart1.Series(1).Points.RemoveAt(0)
            End While


            If Chart1.Series.Count > 0 Then Chart1.ChartAreas(0).AxisY.Maximum = GraphMax

            'this code here handles the actaul test parts
            Dim ActiveTest As Integer
            If m_IsTesting = True Then
                Dim TstLoopCnt As Integer
                ' Picks the first test that is IDLE or RUNNING and marks it RUNNING, so tests run
                ' strictly in index order and PASS, FAIL or SKIPPED entries are passed over. When
                ' none qualifies the loop ends with TstLoopCnt at 4, no case below matches and
                ' ActiveTest stays 0.
                For TstLoopCnt = 0 To m_Tests.Count - 1
                    If m_Tests(TstLoopCnt) = Testing_t.IDLE Or m_Tests(TstLoopCnt) = Testing_t.RUNNING Then
                        m_Tests(TstLoopCnt) = Testing_t.RUNNING
                        Exit For
                    End If
                Next

                ' One step of the selected test's state machine runs per tick; a test ends by
                ' setting its own m_Tests entry to PASS.
                Select Case TstLoopCnt
                    Case 0
                        ActiveTest = 0
                        ManualDemandTest()
                    Case 1
                        ActiveTest = 1
                        RampDemandTest()
                    Case 2
                        ActiveTest = 2
                        StepDemandTest()
                    Case 3
                        ActiveTest = 3
                        LeakCheckTest()
                End Select

            End If
            m_UpdateTickCnt += 1
            ' Each entry is mapped on its own: IDLE to Stop, RUNNING to the next run frame, PASS
            ' to OK, SKIPPED to Skip and anything else, FAIL, to Warning.
            If m_UpdateTickCnt >= _UPD_TICK_REFRESH Then
                m_UpdateTickCnt = 0

                Dim CurImg As Image = My.Resources._Stop
                For TestChkNum As Integer = 0 To m_Tests.Length - 1
                    If m_Tests(TestChkNum) = Testing_t.IDLE Then
                        CurImg = My.Resources._Stop
                    ElseIf m_Tests(TestChkNum) = Testing_t.RUNNING Then
                        Select Case m_ImgUpd
                            Case 0
                                CurImg = My.Resources.Run1
                            Case 1
                                CurImg = My.Resources.Run2
                            Case 2
                                CurImg = My.Resources.Run3
                            Case 3
                                CurImg = My.Resources.Run4
                        End Select
                        ' Wraps 3 back to 0, cycling Run1 to Run4 on successive refreshes.
                        m_ImgUpd = (m_ImgUpd + 1) Mod 4
                    ElseIf m_Tests(TestChkNum) = Testing_t.PASS Then
                        CurImg = My.Resources.OK
                    ElseIf m_Tests(TestChkNum) = Testing_t.SKIPPED Then
                        CurImg = My.Resources.Skip
                    Else
                        CurImg = My.Resources.Warning
                    End If

                    Select Case TestChkNum
                        Case 0
                            Test01Chk.Image = CurImg
                        Case 1
                            Test02Chk.Image = CurImg
                        Case 2
                            Test03Chk.Image = CurImg
                        Case 3
                            Test04Chk.Image = CurImg
                    End Select
                Next
            End If

            'This is the code that sends up the current test status to the firmware. 
            Dim DataPld(7) As Byte 'This initialises it all to zero also
            ' ActiveTest is masked to ControlLenTxt bits and shifted left by ControlStartBitTxt,
            ' then GetBytes gives 8 little-endian bytes that replace the zeroed array. Example:
            ' test 2, start bit 8, length 8 gives 0x200, sent as 00 02 00 00 00 00 00 00. A
            ' non-numeric field throws here into the general catch.
            DataPld = BitConverter.GetBytes((CULng(ActiveTest) And CULng(Math.Pow(2, CInt(ControlLenTxt.Text)) - 1)) << CInt(ControlStartBitTxt.Text))
            ' The control ID is parsed as hex after stripping 0x, and an 8-byte frame is sent on
            ' every tick whether or not a test is running.
            CANWrapper.Instance.SendCANMsg(Integer.Parse(ControlIDTxt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier), DataPld, 8, 0, False, False)

            Dim AllDone As Boolean = False
            ' AllDone ends True only if no entry is IDLE or RUNNING; the first such entry forces
            ' False and ends the check.
            For TestChkNum As Integer = 0 To m_Tests.Length - 1
                If m_Tests(TestChkNum) <> Testing_t.RUNNING And m_Tests(TestChkNum) <> Testing_t.IDLE Then
                    AllDone = True
                Else
                    AllDone = False
                    Exit For
                End If
            Next
            ' StopTesting clears m_Tests and m_IsTesting, so later ticks see all IDLE and do not
            ' stop again.
            If AllDone = True And m_IsTesting = True Then
                StopTesting()
            End If
        Catch ex As InvalidOperationException
            'There is a problem here but for the minute it is sorted by just swallowing the exception. 
        Catch ex As Exception
            ' Other errors are logged and both series emptied, so plotting restarts from fresh
            ' points on the next tick.
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            If Chart1.Series.Count > 0 Then Chart1.Series(0).Points.Clear()
            If Chart1.Series.Count > 0 Then Chart1.Series(1).Points.Clear()
        End Try
    End Sub

    Private Sub Signoff_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Due time 2000 ms with period 0 fires once; StartGraph then runs on a thread-pool thread.
        DelTmr = New System.Threading.Timer(AddressOf StartGraph, Nothing, 2000, 0)
    End Sub

    Private Sub StartGraph(ByVal Obj As Object)
        mmTimer.Start()
        DelTmr.Dispose()
    End Sub

    Private Sub OpenCfgCmd_Click(sender As System.Object, e As System.EventArgs) Handles OpenCfgCmd.Click
        'This code brings up the dialog which allows you to set the CAN addressed etc which are relevent for this 
        'test
        Try
            Dim SOSetDiag As New SignoffSetup
            ' The timer is stopped while the modal dialog is open so no tick walks m_DataArray as
            ' it is replaced, and is restarted afterwards.
            mmTimer.Stop()
            SOSetDiag.ShowDialog(Me)
            ' The dialog's list replaces the current one, and GraphMax is cleared so the Y axis
            ' rescales to the new signals.
            m_DataArray = SOSetDiag.DataArray
            GraphMax = 0
            mmTimer.Start()
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Sub CreateCSV()
        'This code starts up the CSV file for logging
        Try
            Const MultiNewLine As String = ControlChars.CrLf & ControlChars.CrLf & ControlChars.CrLf
            Const DbleNewLine As String = ControlChars.CrLf & ControlChars.CrLf
            ' The name is the serial number, an underscore and a yyMMddHHmmss timestamp, so each
            ' run gets its own file.
            m_LogFileName = SNumTxt.Text & "_" & Now.ToString("yyMMddHHmmss")
            m_LogFileName &= ".csv"
            SyncLock LogWriterMutex
                If Not IO.Directory.Exists(m_LogFileDirectory) Then
                    IO.Directory.CreateDirectory(m_LogFileDirectory)
                End If
                LogWriter = IO.File.CreateText(m_LogFileDirectory & "\" & m_LogFileName)
                LogWriter.WriteLine("ZalvaTia Signoff Test")
                LogWriter.WriteLine("Unit " & SNumTxt.Text & " Tested at " & Now.ToString("HH:mm:ss dd/MMM/yyyy"))
                LogWriter.WriteLine("Notes")
                ' Runs of three or more line breaks collapse to two, and commas become semicolons
                ' so the notes cannot add CSV columns; both edits are written back to NotesTxt as
                ' well.
                While NotesTxt.Text.Contains(MultiNewLine)
                    NotesTxt.Text = NotesTxt.Text.Replace(MultiNewLine, DbleNewLine)
                End While
                NotesTxt.Text = NotesTxt.Text.Replace(","c, ";"c)
                LogWriter.WriteLine(NotesTxt.Text)
                LogWriter.WriteLine()
                LogWriter.WriteLine()
                LogWriter.WriteLine()
                ' Header columns are Time, CalcError, then each signal's Name in m_DataArray
                ' order, matching AddDataToCSV's value order; Substring drops the trailing comma.
                Dim TempStr As String = "Time,CalcError,"
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    TempStr &= CType(m_DataArray(LoopCnt), SignOffData).Name & ","
                Next
                TempStr = TempStr.Substring(0, TempStr.Length - 1)
                LogWriter.WriteLine(TempStr)
            End SyncLock
        Catch ex As Exception
            ' If the file cannot be created the error is only logged; LogWriter stays Nothing and
            ' testing goes on with no rows written.
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Sub AddDataToCSV()
        'This string is added to the CSV file for the logging of the data which is captured in each iteration 
        Dim Format As String = ""
        Dim Demand As Double
        Dim Feedback As Double
        Try
            ' LastTick is divided by 1000 and printed with three decimals, so 12345 becomes
            ' 12.345.
            Dim TempStr As String = (LastTick / 1000).ToString("F3") & ","

            ' Demand and its Format come from the first DemandLive signal, feedback from the first
            ' FeedbackLive; a missing signal leaves its value 0, and without DemandLive the Format
            ' stays empty.
            For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                    Demand = CType(m_DataArray(LoopCnt), SignOffData).Data
                    Format = CType(m_DataArray(LoopCnt), SignOffData).Format
                    Exit For
                End If
            Next

            For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.FeedbackLive Then
                    Feedback = CType(m_DataArray(LoopCnt), SignOffData).Data
                    Exit For
                End If
            Next

            ' CalcError is demand minus feedback in the demand signal's format: demand 50 and
            ' feedback 48.5 give 1.5 before formatting.
            TempStr &= (Demand - Feedback).ToString(Format) & ","

            ' Values follow m_DataArray order to line up with the header, each with default Double
            ' formatting.
            For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                TempStr &= CType(m_DataArray(LoopCnt), SignOffData).Data & ","
            Next
            TempStr = TempStr.Substring(0, TempStr.Length - 1)
            SyncLock LogWriterMutex
                LogWriter.WriteLine(TempStr)
            End SyncLock
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Private Sub RunCmd_Click(sender As System.Object, e As System.EventArgs) Handles RunCmd.Click
        ' Starting needs a serial number, a confirmation answer other than No and a loaded
        ' configuration; if any is missing nothing changes.
        If SNumTxt.Text <> "" Then
            If IxbedorMessageFrm.Show(Me, "Confirm Serial Number", "Serial number of """ & SNumTxt.Text & """. Is this correct?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) <> Windows.Forms.DialogResult.No Then
                If m_DataArray.Count <> 0 Then
                    ' The CSV is opened before m_IsTesting is set, so rows start with the next new
                    ' CAN timestamp.
                    CreateCSV()
                    RunCmd.Enabled = False
                    StopCmd.Enabled = True
                    m_IsTesting = True

                    ' Unchecked tests start SKIPPED, so the selector passes them and the
                    ' completion check counts them as finished; with none checked, the next tick
                    ' stops testing at once.
                    If Test01Chk.Checked = True Then
                        m_Tests(0) = Testing_t.IDLE
                    Else
                        m_Tests(0) = Testing_t.SKIPPED
                    End If
                    If Test02Chk.Checked = True Then
                        m_Tests(1) = Testing_t.IDLE
                    Else
                        m_Tests(1) = Testing_t.SKIPPED
                    End If
                    If Test03Chk.Checked = True Then
                        m_Tests(2) = Testing_t.IDLE
                    Else
                        m_Tests(2) = Testing_t.SKIPPED
                    End If
                    If Test04Chk.Checked = True Then
                        m_Tests(3) = Testing_t.IDLE
                    Else
                        m_Tests(3) = Testing_t.SKIPPED
                    End If

                    ' Sub-states and the loop count are reset here and not in StopTesting, so a
                    ' stopped run restarts every test from its first stage.
                    m_ManualDemand = DemandTest_t.WAITING_ZERO
                    m_RampDemand = DemandTest_t.WAITING_ZERO
                    m_StepDemand = DemandTest_t.WAITING_ZERO
                    m_LeakTest = DemandTest_t.WAITING_ZERO
                    m_TestCount = 0
                Else
                    IxbedorMessageFrm.Show(Me, "No configuration", "You have no configuration loaded so we cannot load signals", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
                End If
            End If
        Else
            IxbedorMessageFrm.Show(Me, "No Serial number", "You have no serial number entered!", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
        End If
    End Sub

    Private Sub BrowseFoldCmd_Click(sender As System.Object, e As System.EventArgs) Handles BrowseFoldCmd.Click
        Dim FoldDiag As New FolderBrowserDialog
        ' The dialog opens on the saved folder, creating it first if it does not exist.
        FoldDiag.SelectedPath = GetSetting("ZalvaTia", "Directories", "SignoffLogs", IO.Path.GetDirectoryName(Application.ExecutablePath) & "\SignOffLogs")
        If Not IO.Directory.Exists(FoldDiag.SelectedPath) Then
            IO.Directory.CreateDirectory(FoldDiag.SelectedPath)
        End If
        If FoldDiag.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Saved and applied at once; the folder is used from the next CreateCSV.
            SaveSetting("ZalvaTia", "Directories", "SignoffLogs", FoldDiag.SelectedPath)
            FolderTxt.Text = FoldDiag.SelectedPath
            m_LogFileDirectory = FoldDiag.SelectedPath
        End If
    End Sub

    Private Sub StopCmd_Click(sender As System.Object, e As System.EventArgs) Handles StopCmd.Click
        StopTesting()
    End Sub

    Private Sub StopTesting()
        RunCmd.Enabled = True
        StopCmd.Enabled = False
        Try
            ' Closing the writer and setting it to Nothing stops NewCANData writing rows; clearing
            ' m_Tests and m_IsTesting stops test dispatch and shows Stop images on the next
            ' refresh.
            If LogWriter IsNot Nothing Then
                LogWriter.Flush()
                LogWriter.Close()
                LogWriter.Dispose()
                LogWriter = Nothing
                m_LogFileName = ""
            End If
            Array.Clear(m_Tests, 0, 4)
            m_IsTesting = False
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all eight settings fields, so any edit revalidates and saves every non-empty
    ''' field, not just the sender.
    ''' </summary>
    Private Sub ControlIDTxt_TextChanged(sender As System.Object, e As System.EventArgs) Handles ControlIDTxt.TextChanged, ControlStartBitTxt.TextChanged, ControlLenTxt.TextChanged, PaddleIdleTxt.TextChanged, AutoIdleTxt.TextChanged, TestLoopsTxt.TextChanged, LeakWaitTxt.TextChanged, LeakTestTxt.TextChanged
        Try
            Dim TempInt As Integer
            If ControlIDTxt.Text <> "" Then
                ' Accepts 1 to 0x7FF, the standard 11-bit CAN ID range, saved as 0x plus four hex
                ' digits, so 512 is stored as 0x0200; an out-of-range value is replaced by the
                ' saved one, firing this handler again.
                TempInt = Integer.Parse(ControlIDTxt.Text.Replace("0x", ""), Globalization.NumberStyles.AllowHexSpecifier)
                If TempInt > 0 AndAlso TempInt <= &H7FF Then
                    SaveSetting("ZalvaTia", "Signoff", "ControlID", "0x" & TempInt.ToString("X4"))
                Else
                    ControlIDTxt.Text = GetSetting("ZalvaTia", "Signoff", "ControlID", "0x200")

                End If
            End If
            If ControlStartBitTxt.Text <> "" Then
                TempInt = Integer.Parse(ControlStartBitTxt.Text)
                ' Start bit 0 to 63 keeps the field inside the 64-bit payload built in the tick;
                ' length must be 1 to 16.
                If TempInt >= 0 AndAlso TempInt <= 63 Then
                    SaveSetting("ZalvaTia", "Signoff", "ControlStartBit", TempInt.ToString)
                Else
                    ControlStartBitTxt.Text = GetSetting("ZalvaTia", "Signoff", "ControlStartBit", "0")
                End If
            End If
            If ControlLenTxt.Text <> "" Then
                TempInt = Integer.Parse(ControlLenTxt.Text)
                If TempInt > 0 AndAlso TempInt <= 16 Then
                    SaveSetting("ZalvaTia", "Signoff", "ControlLength", TempInt.ToString)
                Else
                    ControlLenTxt.Text = GetSetting("ZalvaTia", "Signoff", "ControlLength", "8")
                End If
            End If
            ' These fields only need to parse as integers; no range is enforced.
            If PaddleIdleTxt.Text <> "" Then
                TempInt = Integer.Parse(PaddleIdleTxt.Text)
                SaveSetting("ZalvaTia", "Signoff", "PaddleIdle", TempInt.ToString)
            End If
            If AutoIdleTxt.Text <> "" Then
                TempInt = Integer.Parse(AutoIdleTxt.Text)
                SaveSetting("ZalvaTia", "Signoff", "AutoIdle", TempInt.ToString)
            End If
            If TestLoopsTxt.Text <> "" Then
                TempInt = Integer.Parse(TestLoopsTxt.Text)
                SaveSetting("ZalvaTia", "Signoff", "LoopCount", TempInt.ToString)
            End If
            If LeakWaitTxt.Text <> "" Then
                TempInt = Integer.Parse(LeakWaitTxt.Text)
                SaveSetting("ZalvaTia", "Signoff", "LeakWiat", TempInt.ToString)
            End If
            If LeakTestTxt.Text <> "" Then
                TempInt = Integer.Parse(LeakTestTxt.Text)
                SaveSetting("ZalvaTia", "Signoff", "LeakTest", TempInt.ToString)
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            ' A parse error, such as a typed letter, is logged and the sender's last edit is
            ' undone.
            CType(sender, TextBox).Undo()
        End Try
    End Sub

    Private Sub ManualDemandTest()
        ' This is the code which is executed when checking the paddle function of the test
        Select Case m_ManualDemand
            ' Waits for the first DemandLive signal to read zero before watching for a press;
            ' without a DemandLive signal the test stays in this state.
            Case DemandTest_t.WAITING_ZERO
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data <> 0.0 Then
                            ShowStatusLbl.Text = "Release paddle test will begin when demand is zero"
                        Else
                            m_ManualDemand = DemandTest_t.WAITING_PADDLE
                        End If
                        Exit For
                    End If
                Next
                m_TestStopWatch.Reset()
            ' A nonzero demand means the paddle has been pressed; the stopwatch is reset in both
            ' waiting states so PADDLING starts with it stopped.
            Case DemandTest_t.WAITING_PADDLE
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data = 0.0 Then
                            'Not done yet
                        Else
                            m_ManualDemand = DemandTest_t.PADDLING
                        End If
                        Exit For
                    End If
                Next
                m_TestStopWatch.Reset()
            ' Demand must stay zero for PaddleIdleTxt ms. The first zero reading starts the
            ' stopwatch, later ones compare elapsed time and any nonzero reading resets it; with
            ' 2000, about two seconds of consecutive zero readings finish the test.
            Case DemandTest_t.PADDLING
                ShowStatusLbl.Text = "Release paddle for " & PaddleIdleTxt.Text & " ms to complete test"
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data = 0 Then
                            If m_TestStopWatch.IsRunning = False Then
                                m_TestStopWatch.Start()
                            ElseIf m_TestStopWatch.ElapsedMilliseconds >= CInt(PaddleIdleTxt.Text) Then
                                'increase the active test part
                                m_ManualDemand = DemandTest_t.DONE
                            End If
                        Else
                            m_TestStopWatch.Stop()
                            m_TestStopWatch.Reset()
                        End If
                        Exit For
                    End If
                Next
            Case DemandTest_t.DONE
                ShowStatusLbl.Text = "Manual paddle test complete"
                ' PASS makes the selector move on to index 1 on the next tick.
                m_Tests(0) = Testing_t.PASS
        End Select
    End Sub

    ''' <summary>
    ''' Follows the same zero, press, release pattern as ManualDemandTest, repeated TestLoopsTxt
    ''' times using AutoIdleTxt as the idle time.
    ''' </summary>
    Private Sub RampDemandTest()
        ' This is the code which is executed when checking the ramp function of the test
        Select Case m_RampDemand
            Case DemandTest_t.WAITING_ZERO
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data <> 0.0 Then
                            ShowStatusLbl.Text = "Ramp Test initiated"
                        Else
                            m_RampDemand = DemandTest_t.WAITING_PADDLE
                        End If
                        Exit For
                    End If
                Next
            Case DemandTest_t.WAITING_PADDLE
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data = 0.0 Then
                            'Not done yet
                        Else
                            ' Each press counts one loop and restarts timing.
                            m_RampDemand = DemandTest_t.PADDLING
                            m_TestStopWatch.Reset()
                            m_TestCount += 1
                        End If
                        Exit For
                    End If
                Next
            Case DemandTest_t.PADDLING
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data = 0 Then
                            If m_TestStopWatch.IsRunning = False Then
                                m_TestStopWatch.Start()
                            Else
                                ' After AutoIdleTxt ms of zero demand, the test finishes if the
                                ' loop count is reached, otherwise it waits for the next press.
                                ' With 2 loops: press (count 1), idle, press (count 2), idle,
                                ' DONE.
                                If m_TestStopWatch.ElapsedMilliseconds >= CInt(AutoIdleTxt.Text) Then
                                    If m_TestCount >= CInt(TestLoopsTxt.Text) Then
                                        m_RampDemand = DemandTest_t.DONE
                                    Else
                                        m_RampDemand = DemandTest_t.WAITING_PADDLE
                                        m_TestStopWatch.Stop()
                                        m_TestStopWatch.Reset()
                                    End If
                                End If
                            End If
                            Exit For
                        Else
                            ShowStatusLbl.Text = "Ramp test " & m_TestCount & " of " & TestLoopsTxt.Text & " running"
                            m_TestStopWatch.Stop()
                            m_TestStopWatch.Reset()
                        End If
                    End If
                Next
            ' Clears the shared count and stopwatch for StepDemandTest before marking PASS.
            Case DemandTest_t.DONE
                m_TestCount = 0
                m_Tests(1) = Testing_t.PASS
                m_TestStopWatch.Stop()
                m_TestStopWatch.Reset()
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors RampDemandTest with m_StepDemand and index 2, sharing its loop counter and
    ''' stopwatch.
    ''' </summary>
    Private Sub StepDemandTest()
        ' This is the code which is executed when checking the step function of the test
        Select Case m_StepDemand
            Case DemandTest_t.WAITING_ZERO
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data <> 0.0 Then
                            ShowStatusLbl.Text = "Step Test initiated"
                        Else
                            m_StepDemand = DemandTest_t.WAITING_PADDLE
                        End If
                        Exit For
                    End If
                Next
            Case DemandTest_t.WAITING_PADDLE
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data = 0.0 Then
                            'Not done yet
                        Else
                            m_StepDemand = DemandTest_t.PADDLING
                            m_TestStopWatch.Reset()
                            m_TestCount += 1
                        End If
                        Exit For
                    End If
                Next
            Case DemandTest_t.PADDLING
                For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                    If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.DemandLive Then
                        If CType(m_DataArray(LoopCnt), SignOffData).Data = 0 Then
                            If m_TestStopWatch.IsRunning = False Then
                                m_TestStopWatch.Start()
                            Else
                                If m_TestStopWatch.ElapsedMilliseconds >= CInt(AutoIdleTxt.Text) Then
                                    If m_TestCount >= CInt(TestLoopsTxt.Text) Then
                                        m_StepDemand = DemandTest_t.DONE
                                    Else
                                        m_StepDemand = DemandTest_t.WAITING_PADDLE
                                        m_TestStopWatch.Stop()
                                        m_TestStopWatch.Reset()
                                    End If
                                End If
                            End If
                            Exit For
                        Else
                            ShowStatusLbl.Text = "Step test " & m_TestCount & " of " & TestLoopsTxt.Text & " running"
                            m_TestStopWatch.Stop()
                            m_TestStopWatch.Reset()
                        End If
                    End If
                Next
            ' Clears the shared state before LeakCheckTest takes over the stopwatch.
            Case DemandTest_t.DONE
                m_TestCount = 0
                m_Tests(2) = Testing_t.PASS
                m_TestStopWatch.Stop()
                m_TestStopWatch.Reset()
        End Select
    End Sub


    Private Sub LeakCheckTest()
        ' This is the code which is executed when checking the leak function of the test, essentially it waits for 
        ' the valve to be locked off, then records the pressure over the test time to observe the leak. 
        Static TempStart As Double
        ' Static locals keep the start pressure, its format and unit, and the end pressure across
        ' ticks; each run overwrites them.
        Static TempStartFormat As String = ""
        Static TempEnd As Double
        Static Unit As String = ""
        Select Case m_LeakTest
            ' There is no zero wait here: the stopwatch restarts and the settle countdown begins
            ' at once.
            Case DemandTest_t.WAITING_ZERO
                m_TestStopWatch.Stop()
                m_TestStopWatch.Reset()
                m_TestStopWatch.Start()
                m_LeakTest = DemandTest_t.WAITING_PADDLE
            Case DemandTest_t.WAITING_PADDLE
                ' Counts down LeakWaitTxt ms for the operator to close the valve; ss shows only
                ' the seconds part of the remaining time.
                Dim Remaining As TimeSpan = TimeSpan.FromMilliseconds(CInt(LeakWaitTxt.Text)) - m_TestStopWatch.Elapsed
                ShowStatusLbl.Text = "Please close the lock off valve and wait for leak test " & Remaining.ToString("ss") & " seconds left"
                ' When the wait has run out, the first PressureLive reading, its Format and Unit
                ' become the start point, and timing restarts for the measurement.
                If Remaining.Milliseconds < 0 Then
                    'So find the current point of the pressure
                    For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                        If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.PressureLive Then
                            TempStart = CType(m_DataArray(LoopCnt), SignOffData).Data
                            TempStartFormat = CType(m_DataArray(LoopCnt), SignOffData).Format
                            Unit = CType(m_DataArray(LoopCnt), SignOffData).Unit
                            Exit For
                        End If
                    Next

                    m_TestStopWatch.Stop()
                    m_TestStopWatch.Reset()
                    m_TestStopWatch.Start()

                    m_LeakTest = DemandTest_t.PADDLING
                End If
            Case DemandTest_t.PADDLING
                ' The measurement lasts LeakTestTxt ms, 60000 by default.
                Dim Remaining As TimeSpan = TimeSpan.FromMilliseconds(CInt(LeakTestTxt.Text)) - m_TestStopWatch.Elapsed
                ShowStatusLbl.Text = "Running leak test " & Remaining.ToString("ss") & " seconds left"
                ' At the end the first PressureLive reading is stored as the end point.
                If Remaining.Milliseconds < 0 Then
                    'So find the current point of the pressure
                    For LoopCnt As Integer = 0 To m_DataArray.Count - 1
                        If CType(m_DataArray(LoopCnt), SignOffData).LoggerStyle = SignOffData.LoggerStyle_t.PressureLive Then
                            TempEnd = CType(m_DataArray(LoopCnt), SignOffData).Data
                            Exit For
                        End If
                    Next

                    m_TestStopWatch.Stop()
                    m_TestStopWatch.Reset()
                    m_TestStopWatch.Start()

                    m_LeakTest = DemandTest_t.DONE
                End If
            Case DemandTest_t.DONE
                ' Reports end minus start pressure, so 3.2 falling to 3.0 reports about -0.2
                ' before formatting; the test is marked PASS whatever the delta.
                ShowStatusLbl.Text = "Leak test finished with a delta of " & (TempEnd - TempStart).ToString(TempStartFormat) & " " & Unit
                m_Tests(3) = Testing_t.PASS
        End Select
    End Sub

    Private Sub Signoff_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Unsubscribing first stops new CAN messages being posted to the form while it shuts down.
        RemoveHandler CANWrapper.Instance().CANMessageRcvd, AddressOf NewCANData
        ' Closed within 2 s of showing, the delay timer would still start mmTimer after it is disposed.
        If DelTmr IsNot Nothing Then DelTmr.Dispose()
        If mmTimer IsNot Nothing Then
            ' Stops the timer and busy-waits until it reports it is no longer running, then
            ' detaches SynchronizingObject before disposing it.
            mmTimer.Stop()
            While mmTimer.IsRunning = True
                'Do nothing
            End While
            mmTimer.SynchronizingObject = Nothing
            mmTimer.Dispose()
        End If
        ' Close the external file, if it has been given.
        If LogWriter IsNot Nothing Then
            ' Same close sequence as StopTesting, so a log still open at closing is flushed and
            ' closed.
            LogWriter.Flush()
            LogWriter.Close()
            LogWriter.Dispose()
            LogWriter = Nothing
            m_LogFileName = ""
        End If
    End Sub

End Class
