' Replays gear changes from a CSV log as CAN paddle-shift frames. Browsing loads the file into
' rows of strings and fills the column pickers. Play copies the chosen gear and time columns into
' fields and starts RunSimulation on a worker thread, which first calls RationaliseGearTimings to
' reduce the rows to timed gear changes. The worker only edits the two data bytes of the shared
' m_CANMsg, while each mmTimer tick sends that message, so the bus carries whatever the worker
' last wrote. Stop and form closing set m_Cancel, which the worker polls, and stop the timer.
Imports System.IO
Imports System.Threading
Imports Multimedia
Imports ZalviRio

Partial Public Class ShiftSim
	Inherits WeifenLuo.WinFormsUI.Docking.DockContent
	
	Private m_FileName As String
	Private m_ColHeadings as String()
	''' <summary>
	''' Each entry is one CSV line after the heading row, split on commas with no handling of quoted
	''' fields.
	''' </summary>
	Private m_SimData As List(Of String()) = New List(Of String())
	''' <summary>
	''' Built by RationaliseGearTimings; each entry is {time in ms, gear}.
	''' </summary>
	Private m_ShiftData as List(Of Integer()) = New List(Of Integer())
	Private m_HasFile As Boolean
	Private m_IsSimulating As Boolean = True
	Private m_CANMsg As CalnoLin.iFaceCANMsg = New CalnoLin.iFaceCANMsg()
	Private m_RunAnyway As Boolean = True
	Private m_Cancel As Boolean = False
	Private m_GearInd As Integer
	Private m_TimeInd As Integer
	Private m_DoMillis As Boolean
	Private Const PADDLE_T_CONST As Integer = 50

	Public Sub New()
		Me.InitializeComponent()
		' Bytes 0 and 1 at &HFF are the idle state; RunSimulation drops one of them to &H00 for
		' the length of a shift.
		m_CANMsg.Data = {&HFF, &HFF, &H00, &H00, &H00, &H00, &H00, &H00}
		m_CANMsg.DataLength = 8
		m_CANMsg.ID = &H750
	End Sub

	Public Sub SimFileBrowseCmdClick(sender As Object, e As EventArgs)
		Dim dlgBrowse As OpenFileDialog = New OpenFileDialog()
		Dim sr As StreamReader
		
		If dlgBrowse.ShowDialog() = Windows.Forms.DialogResult.OK
			If ( dlgBrowse.FileName <> "" ) Then
				Me.FileNameTxt.Text = Path.GetFileName( dlgBrowse.FileName )
				m_FileName = dlgBrowse.FileName
				m_SimData.Clear()
				sr = new StreamReader(m_FileName)
				' Progress is tracked in bytes read, so the bar's maximum is the file length.
				Me.FilePgb.Maximum = sr.BaseStream.Length
				' The first line supplies the column headings offered in both field pickers.
				m_ColHeadings = Split(sr.ReadLine(),",")
				While Not sr.EndOfStream
					m_SimData.Add(Split(sr.ReadLine(),","))
					Me.FilePgb.Value = sr.BaseStream.Position
				End While
				sr.Close()
				Me.TimeFieldCmb.Items.Clear()
				Me.TimeFieldCmb.Items.AddRange(m_ColHeadings)
				Me.GearFieldCmb.Items.Clear()
				Me.GearFieldCmb.Items.AddRange(m_ColHeadings)
				Me.TimeStyleCmb.Items.AddRange(New String() {"Seconds", "Seconds.Milliseconds"})
				m_HasFile = True
			End If
		Else
			Me.FileNameTxt.Text = ""
			m_FileName = ""
			m_HasFile = False
		End If
	End Sub
	
	Public Sub TsPlaycmdClick(sender As Object, e As EventArgs)
		Dim t As Threading.Thread
		m_Cancel = False
		tsPlaycmd.Enabled = False			
		m_GearInd = GearFieldCmb.SelectedIndex
		m_TimeInd = TimeFieldCmb.SelectedIndex
		' True only for the "Seconds.Milliseconds" style, which makes times parse as fractional
		' seconds.
		m_DoMillis = TimeStyleCmb.Text.Contains(".Milli")
		' The selections are copied into fields above so the worker thread does not read these
		' combo boxes.
		t = New Threading.Thread(New Threading.ThreadStart(AddressOf RunSimulation))
		t.Start
	End Sub
	
	Public Sub TsStopCmdClick(sender As Object, e As EventArgs)
		m_Cancel = True
		tsPlaycmd.Enabled = True
		m_CANMsg.Data = {&HFF, &HFF, &H00, &H00, &H00, &H00, &H00, &H00}
		' Sends one idle frame at once so both paddle bytes go out released before the timer
		' stops.
		CalnoLin.CANWrapper.Instance.SendCANMsg(m_CANMsg.ID, m_CANMsg.Data, 8, 0 , False, False)
		mmTimer.Stop
	End Sub
	
	Private Sub RunSimulation()
		Dim curGear As Integer
		Dim shiftDir As Integer
		Dim startTime As Integer
		Dim waitStart As Integer
		Try	
			If m_HasFile Then			
				curGear = CInt(m_SimData(0)(m_GearInd))
				Call RationaliseGearTimings
				' No to the warning ends the run before anything is sent.
				If Not m_RunAnyway Then
					Me.Invoke(New MethodInvoker(Sub() Me.tsPlaycmd.Enabled = True))
					Exit Sub
				End If
				mmTimer.Start
				Me.LapPgb.Invoke(new MethodInvoker(Sub (  ) Me.LapPgb.Maximum = Me.m_ShiftData.Count() - 1 ))
				' Each pass decrements the repeat count shown in the text box; passes continue
				' until it reads "0".
				Do While Not RepeatCntTxt.Text = "0"
					Me.m_IsSimulating = True
					startTime = Environment.TickCount
					For i As Integer = 0 To m_ShiftData.Count() - 1
						Me.LapPgb.Invoke(New MethodInvoker(Sub() Me.LapPgb.Value = i))
						If m_Cancel Then
							Exit Do
						End If
						' Entry times are offsets from the start of this pass, so an entry at 4000
						' ms fires 4 s after startTime, with the paddle bytes held idle meanwhile.
						Do While Environment.TickCount() < m_ShiftData(i)(0) + startTime AndAlso Not m_Cancel
							Thread.Sleep(1)	
							m_CANMsg.Data(0) = &HFF
							m_CANMsg.Data(1) = &HFF							
						Loop
						If m_Cancel Then
							Exit Do
						End If
						' Comparing with the previous gear picks the paddle: 2 to 3 gives +1 and
						' clears byte 0, 3 to 2 gives -1 and clears byte 1.
						If curGear = m_ShiftData(i)(1) Then
							shiftDir = 0
						ElseIf curGear > m_ShiftData(i)(1) Then
							shiftDir = -1
						ElseIf curGear < m_ShiftData(i)(1) Then
							shiftDir = 1
						End If
						curGear = m_ShiftData(i)(1)
						Me.GearNumLbl.Invoke(New MethodInvoker(Sub() Me.GearNumLbl.Text = "Gear: " & curGear.ToString()))
						If shiftDir > 0 Then
							m_CANMsg.Data(0) = &H00
							m_CANMsg.Data(1) = &HFF	
						ElseIf shiftDir < 0 Then
							m_CANMsg.Data(0) = &HFF
							m_CANMsg.Data(1) = &H00	
						Else
							' An entry with no gear change ends the pass; the closing entry from
							' RationaliseGearTimings always is one, so a pass stops once its time
							' is reached.
							Exit For
						End If
						waitStart = Environment.TickCount
						' The chosen paddle byte stays low for PADDLE_T_CONST (50 ms) before both
						' bytes return to idle.
						Do While Environment.TickCount() < waitStart + PADDLE_T_CONST
							Thread.Sleep(1)
						Loop
						m_CANMsg.Data(0) = &HFF
						m_CANMsg.Data(1) = &HFF
					Next 'Next Command
					Dim x As Integer = Integer.Parse(Me.RepeatCntTxt.Text)
					x -= 1
					Me.RepeatCntTxt.Invoke(New MethodInvoker(Sub() Me.RepeatCntTxt.Text = x.ToString()))
					startTime = Environment.TickCount
					' A 150 ms pause with the paddles idle separates one pass from the next.
					Do While Environment.TickCount() < startTime + 150
						Thread.Sleep(1)
					Loop
					Thread.Sleep(1)
				Loop
				m_IsSimulating = False
				m_Cancel = True
			End If
		Catch ex As Exception
			DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
		End Try
	End Sub
	
	''' <summary>
	''' Row 0 only sets the starting gear; each later row whose gear differs adds {time ms, gear},
	''' and a final entry with the last row's time and gear closes the list. E.g. gears 1,1,2,2,3 at
	''' 0 to 4 s give {2000,2}, {4000,3}, {4000,3}. Sets m_RunAnyway, which RunSimulation checks
	''' next.
	''' </summary>
	Private Sub RationaliseGearTimings
		Dim newGear As Integer
		Dim curGear As Integer
		Dim newT As Integer
		Dim lowestTime As Integer
		Try
			curGear = CInt(m_SimData(0)(m_GearInd))
			m_ShiftData.Clear()
			For i As Integer = 1 To m_SimData.Count() - 1
				newGear = CInt(m_SimData(i)(m_GearInd))
				If Not (curGear = newGear) Then
					If m_DoMillis Then
						' Fractional seconds are scaled to ms and rounded on assignment to
						' Integer, e.g. "12.3456" gives 12346.
						newT = CDbl(m_SimData(i)(m_TimeInd)) * 1000
					Else
						' Whole seconds scale directly, e.g. "12" gives 12000.
						newT = CInt(m_SimData(i)(m_TimeInd)) * 1000
					End If
					curGear = newGear				
					m_ShiftData.Add( New Integer() {newT, newGear} )
				Else
					If m_DoMillis Then
						' The time is still parsed on unchanged rows so newT holds the last row's
						' time for the closing entry.
						newT = CDbl(m_SimData(i)(m_TimeInd)) * 1000
					Else
						newT = CInt(m_SimData(i)(m_TimeInd)) * 1000
					End	If																	
				End If
			Next
			m_ShiftData.Add( New Integer() {newT, curGear} )
			'If any Gear Times are Less than 50ms prompt user.
			lowestTime = Int32.MaxValue
			For i As Integer = 0 To m_ShiftData.Count() - 2
				' Only gaps between entries of different gear count, so the closing duplicate
				' entry is ignored; shifts at 1000 and 1030 ms give 30 ms, under the 50 ms paddle
				' hold, and prompt.
				If (m_ShiftData(i+1)(0) - m_ShiftData(i)(0) < lowestTime) AndAlso (Not (m_ShiftData(i+1)(1) = m_ShiftData(i)(1))) Then
					lowestTime = m_ShiftData(i+1)(0) - m_ShiftData(i)(0)
				End If
			Next
			If lowestTime < PADDLE_T_CONST Then
				If MessageBox.Show( "The Simulation will have issues as Shifts are quicker than " & PADDLE_T_CONST & "ms. Do you want to Run Anyway?", "Warning",MessageBoxButtons.YesNo, MessageBoxIcon.Warning ) = Windows.Forms.DialogResult.No Then
					m_RunAnyway = False
				Else
					m_RunAnyway = True
				End If
			Else
				m_RunAnyway = True
			End If
		Catch ex As Exception
			DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
			' Any parse failure cancels the run and re-enables Play through the UI thread.
			m_RunAnyway = False
			Me.Invoke(New MethodInvoker(Sub() Me.tsPlaycmd.Enabled = True))
		End Try
	End Sub
	
	Public Sub MmTimerTick(sender As Object, e As EventArgs)
		' Runs on every timer tick and resends the current frame, so the bus sees the paddle state
		' at the timer's rate.
		CalnoLin.CANWrapper.Instance.SendCANMsg(m_CANMsg.ID, m_CANMsg.Data, 8, 0 , False, False)
	End Sub

	Public Sub ShiftSimFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
		m_Cancel = True
		mmTimer.Stop
		' Waits until the timer reports stopped so no tick sends after the form closes.
		Do While mmTimer.IsRunning()
		Loop
	End Sub
	
End Class
