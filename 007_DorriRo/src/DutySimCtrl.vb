' Simulates a duty-cycled compressor over CAN. Incoming frames report whether the compressor is
' asked to run and what the system pressure is. A background loop writes a run request into byte 0
' of the shared Data buffer, and each timer tick sends that buffer as frame &H799. The loop allows
' running while pressure is below 7.8, then forces an off period scaled from the measured on time
' by DutyPC. Unchecking SimChk ends the loop, and the charge button separately holds the request
' on until pressure reaches 7.5.
Partial Public Class DutySim : Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Public m_SysPressure As Double
    Private m_CompRun As Boolean
    Private Data As Byte()

    Private DutyPC As Double

	Public Sub New()
		'
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		'
		Me.InitializeComponent()
        Data = New Byte(7) {}
	End Sub
	
	Private Delegate Sub NewCANDataDeleg(CANMsg As CalnoLin.iFaceCANMsg, CANTime As UInteger)
	''' <summary>
	''' When called off the UI thread, it re-enters itself through Invoke so the field and label
	''' updates run on the UI thread.
	''' </summary>
	Public Sub NewCANData(CANMsg As CalnoLin.iFaceCANMsg, CANTime As UInteger)
		If Me.InvokeRequired Then
            Dim d = New NewCANDataDeleg(AddressOf NewCANData)
            Dim args() As Object = {CANMsg, CANTime}
            Me.Invoke(d, args)
        Else
            Select Case CANMsg.ID
                Case &H750
                    If CANMsg.Data(0) = 1 Then
                        m_CompRun = True
                    Else
                        m_CompRun = False
                    End If
                Case &H798
                    ' Byte 0 is scaled by 0.05, so a raw 160 gives 8.00.
                    m_SysPressure = CANMsg.Data(0) * 0.05
                    SysPresLbl.Text = "Sys Pressure: " & m_SysPressure.ToString("F2")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the close keeps the form alive to be shown again, and unchecking SimChk makes any
    ''' running simulation loop exit.
    ''' </summary>
    Public Sub DutySimFormClosing(sender As Object, e As FormClosingEventArgs)
        SimChk.Checked = False
        Me.Hide()
        e.Cancel = True
    End Sub


    Public Sub ReadTmrTick(sender As System.Object, e As System.EventArgs)
        ' Byte 1 advances on every tick even while the form is hidden, but the frame is sent only
        ' while the form is visible.
        Data(1) += 1
        If Me.Visible Then
            CalnoLin.CANWrapper.Instance().SendCANMsg(&H799, Data, 8, 0, False, False)
        End If
	End Sub
	
    Private Sub RunSimulation()
        Dim ComprunTmr As New Stopwatch
        Dim TmrOnMS, TmrOffMS As Int64
        Dim Waiting As Boolean
        Try
            Do
                '------------------------------------------
                'Wait for compressor run 
                If m_CompRun Then
                    ' While the off period is still running, the request stays 0 even though the
                    ' compressor is asked to run.
                    If Waiting Then
                        Data(0) = 0
                        'Time out
                        If ComprunTmr.IsRunning Then
                            If ComprunTmr.ElapsedMilliseconds > TmrOffMS Then
                                ComprunTmr = Stopwatch.StartNew
                                Waiting = False
                                Me.BeginInvoke(New MethodInvoker(Sub() StateLbl.Text = "State: Timing"))
                            End If
                        Else
                            ComprunTmr = Stopwatch.StartNew
                        End If
                    Else
                        If ComprunTmr.IsRunning = False Then ComprunTmr = Stopwatch.StartNew
                        If m_SysPressure < 7.8 Then Data(0) = 1
                    End If
                Else
                    ' On the first pass the compressor is off and the stopwatch has never started,
                    ' so this records a zero on time and a zero off time. The first run request
                    ' then ends the wait at once.
                    If Waiting = False Then
                        ComprunTmr.Stop()
                        TmrOnMS = ComprunTmr.ElapsedMilliseconds
                        ' The off time is the on time multiplied by DutyPC. For example, 10000 ms
                        ' on at a 25 percent duty gives 3 × 10000 = 30000 ms of waiting.
                        TmrOffMS = DutyPC * TmrOnMS
                        Waiting = True
                        ComprunTmr = Stopwatch.StartNew
                        Me.BeginInvoke(New MethodInvoker(Sub() StateLbl.Text = "State: Waiting"))
                        Data(0) = 0
                    End If
                End If

                ' The 7.8 limit overrides every branch above and clears the request whenever
                ' pressure has reached it.
                If m_SysPressure >= 7.8 Then
                    Data(0) = 0
                End If
                Threading.Thread.Sleep(1)
            Loop Until SimChk.Checked = False
            Data(0) = 0

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    Public Sub ChargeCmdClick(sender As Object, e As EventArgs)
        Dim Timeout As Stopwatch

        Timeout = Stopwatch.StartNew
        StateLbl.Text = "State: Charging"
        SimOptGrp.Enabled = False
        SimChk.Enabled = False
        ' Loops on the UI thread with DoEvents, so the form keeps handling messages while it
        ' waits. It stops at 7.5 or after 15 seconds, and the simulation controls stay disabled
        ' meanwhile.
        Do Until m_SysPressure >= 7.5
            Data(0) = 1
            Application.DoEvents()
            Threading.Thread.Sleep(1)
            If Timeout.ElapsedMilliseconds >= 15000 Then Exit Do
        Loop
        StateLbl.Text = "State: Idle"
        SimOptGrp.Enabled = True
        SimChk.Enabled = True
        Data(0) = 0
    End Sub

    Public Sub SimChkCheckedChanged(sender As Object, e As EventArgs)
        If SimChk.Checked Then
            Dim Duty As Double
            ' A zero or unparsable duty is refused before it can reach the division below.
            If Not Double.TryParse(DutyPrctTxt.Text, Duty) OrElse Duty = 0 Then
                SimChk.Checked = False
                Return
            End If
            SimOptGrp.Enabled = False
            DutyPrctTxt.Enabled = False
            ' DutyPC is the off-to-on ratio (100 − Duty) / Duty, so a duty of 25 gives 3 and a
            ' duty of 50 gives 1.
            DutyPC = 100 - Duty
            DutyPC /= Duty
            Dim SimThread As New Threading.Thread(AddressOf RunSimulation)
            SimThread.Start()
        Else
            SimOptGrp.Enabled = True
            DutyPrctTxt.Enabled = True
            Data(0) = 0
        End If
    End Sub
End Class
