' Polls OBD-II Mode 1 PIDs over CAN, shows the decoded values in an editable list and can record
' them to a CSV file. Run/Stop copies the PIDs from the rows into parallel arrays and starts a
' timer. Each tick sends a request for the next PID in turn. Replies arrive through the CAN
' wrapper's receive event and are filtered, decoded by PID, then written to the matching row and
' cached. Every decoded reply also appends a log line while a file is open. The PID list is saved
' as a persist string and rebuilt by the second constructor.
Imports ExListBox

Public Partial Class OBD2Viewer
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so HandleTmr runs off the UI
    ''' thread; decoded values reach the rows through Invoke in SetSubText.
    ''' </summary>
    Private m_UpdateTmr As New System.Timers.Timer

    ''' <summary>
    ''' RunToggle is True while polling; LogToggle is True while a recording is being set up or is
    ''' active.
    ''' </summary>
    Private RunToggle As Boolean
    Private LogToggle As Boolean

    ''' <summary>
    ''' Round-robin position in m_PIDArray; it is reset to 0 on every Run/Stop toggle.
    ''' </summary>
    Private m_Indx As Integer

    ''' <summary>
    ''' Parallel arrays filled by SetPIDArray from the rows as they were at the last Run/Stop
    ''' toggle: index i is the same row's PID, latest formatted value and ListViewItem. Rows added
    ''' or edited while running are not picked up until the next toggle.
    ''' </summary>
    Private m_PIDArray() As Byte
    Private m_DataArray() As String
    Private m_RowArray() As ListViewItem
    Private m_LogFile As IO.FileStream
    ''' <summary>
    ''' The CSV time column is m_LastCANTimeStamp minus m_TimeStampZero, both raw CAN wrapper times.
    ''' </summary>
    Private m_TimeStampZero As UInteger
    Private m_LastCANTimeStamp As UInteger

    Private Delegate Sub NewCANDataDeleg(ByVal CANMsg As CalnoLin.iFaceCANMsg, ByVal CANTime As UInteger)
	
    ''' <summary>
    ''' Subscribes to the shared CAN receive event and the timer, then fills the list with the
    ''' default PIDs.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        AddHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        AddHandler m_UpdateTmr.Elapsed, AddressOf HandleTmr
        LoadDefaults()
    End Sub

    Sub New(ByVal Persist As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        AddHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        AddHandler m_UpdateTmr.Elapsed, AddressOf HandleTmr
        ' Expects the format written by GetPersistString: a tag followed by decimal PID numbers.
        ' For example, "OBD2Reader,12,13" gives rows "0C" and "0D". A string holding only the tag
        ' falls back to the defaults.
        Dim sa = Persist.Split(","C)
        If (sa.Length > 1) Then
            LoadColumns()
            For i = 1 To sa.Length - 1
                ' CInt("12") is 12, and ToString("X2") turns it back into the hex text "0C" shown
                ' in the PID column.
                Dim lvi As EXControls.EXListViewItem = New EXControls.EXListViewItem(CInt(sa(i)).ToString("X2"))
                lvi.SubItems.Add("")
                lvi.SubItems.Add("")
                lvi.SubItems.Add("")
                Me.OBDList.Items.Add(lvi)
            Next
        Else
            LoadDefaults()
        End If
    End Sub

    ''' <summary>
    ''' Column order fixes the subitem indexes used elsewhere: 0 is the PID, 1 is the data
    ''' (SetSubText), 2 is the unit (SetUnits) and 3 is the description (SetDescription).
    ''' </summary>
    Private Sub LoadColumns
        Me.OBDList.Columns.Add(New EXControls.EXEditableColumnHeader("Mode 1 PID", 100))
        Me.OBDList.Columns.Add(New EXControls.EXColumnHeader("Data", 80))
        Me.OBDList.Columns.Add(New EXControls.EXColumnHeader("Unit", 60))
        Me.OBDList.Columns.Add(New EXControls.EXColumnHeader("Description", 300))
    End Sub

    ''' <summary>
    ''' Each row gets three empty subitems so that SubItems(1) to SubItems(3) exist before they are
    ''' written.
    ''' </summary>
    Private Sub LoadDefaults()
        LoadColumns
        Dim lvi As EXControls.EXListViewItem = New EXControls.EXListViewItem("04")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("05")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("0C")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("0D")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("0E")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("0F")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("10")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("11")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
        lvi = New EXControls.EXListViewItem("5B")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' Keeps only Mode 1 replies: Data(1) = 0x41 is the positive response to service 0x01, and
    ''' Data(2) carries the PID. The timestamp is stored before decoding so that the log line
    ''' written during DataLoad carries this frame's time.
    ''' </summary>
    Public Sub NewCANData(ByVal CANMsg As CalnoLin.iFaceCANMsg, ByVal CANTime As UInteger)
        If (CANMsg.ID = &H7E8 Or CANMsg.ID = &H7EA Or CANMsg.ID = &H7EE) Then
            If (CANMsg.Data(1) = &H41) Then
                m_LastCANTimeStamp = CANTime
                DataLoad(CANMsg.Data)

            End If
        End If
    End Sub

    ''' <summary>
    ''' A new row starts as PID "0" for the user to edit. It is not polled until Run is toggled.
    ''' </summary>
    Public Sub AddRowCmdClick(ByVal sender As Object , ByVal e As System.EventArgs) Handles AddRowCmd.Click
        Dim lvi As EXControls.EXListViewItem = New EXControls.EXListViewItem("0")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        lvi.SubItems.Add("")
        Me.OBDList.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' Only the first selected row is removed.
    ''' </summary>
    Public Sub RemRowCmdClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemRowCmd.Click
        If (Me.OBDList.SelectedItems.Count > 0) Then
            Me.OBDList.Items.Remove(Me.OBDList.SelectedItems(0))
        End If
    End Sub

    Public Sub RunStopTsClick(ByVal sender As Object , ByVal e As System.EventArgs) Handles RunStopTs.Click
        Dim IntervalMs As Integer
        ' Starting needs a positive integer interval in milliseconds. Stopping skips the check.
        If (Not RunToggle) AndAlso (Not Integer.TryParse(IntervalTxt.Text, IntervalMs) OrElse IntervalMs <= 0) Then Exit Sub
        RunToggle = Not (RunToggle)
        m_Indx = 0
        ' These steps also run when stopping. They rebuild the arrays, which resets every cached
        ' value to "0". SetUnits and SetDescription read m_PIDArray, so they must come after
        ' SetPIDArray.
        Me.SetPIDArray()
        Me.SetUnits()
        Me.SetDescription()
        Me.OBDList.Refresh()
        If (RunToggle) Then
            Me.RunStopTs.Image = Global.DorriRo.My.Resources.Resources._Stop
            ' For example, 100 ms with nine rows requests each PID roughly every 900 ms.
            Me.m_UpdateTmr.Interval = IntervalMs
            Me.m_UpdateTmr.AutoReset = True
            Me.m_UpdateTmr.Enabled = True
        Else
            Me.RunStopTs.Image = Global.DorriRo.My.Resources.Resources.Play
            Me.m_UpdateTmr.AutoReset = False
            Me.m_UpdateTmr.Enabled = False
        End If
    End Sub

    Public Sub HandleTmr(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim _byte(7) As Byte
        If (OBDList.Items.Count) = 0 Then Exit Sub
        ' Request payload: byte 0 is the count of meaningful bytes (2), byte 1 is service 0x01 and
        ' byte 2 is the PID. The remaining bytes stay 0 as padding.
        _byte(0) = &H2
        _byte(1) = &H1
        _byte(2) = m_PIDArray(m_Indx)
        ' 0x7DF is the OBD-II functional request ID. Replies come back on the 0x7E8-range IDs
        ' filtered in NewCANData.
        CalnoLin.CANWrapper.Instance.SendCANMsg(&H7DF, _byte, 8, 0, False, False)
        m_Indx = m_Indx + 1
        If (m_Indx > m_PIDArray.Count - 1) Then
            m_Indx = 0
        End If
    End Sub

    ''' <summary>
    ''' Bytes(2) is the PID, and A = Bytes(3), B = Bytes(4). Byte arithmetic is widened to Integer,
    ''' and "/" yields Double, so A*256+B cannot overflow.
    ''' </summary>
    Public Sub DataLoad(ByVal Bytes() As Byte)
        Select Case Bytes(2)
            Case &H4,&H11,&H2F,&H5B
                ' Percent scaling. For example, A=128 gives 128/2.55 = 50.196, shown as "50.20".
                SetSubText((Bytes(3) / 2.55).ToString("F2"), Bytes(2))
            Case &H5,&HF,&H5C
                SetSubText((Bytes(3) - 40).ToString, Bytes(2))
            Case &HA
                SetSubText((Bytes(3) * 3).ToString, Bytes(2))
            Case &HB
                SetSubText((Bytes(3)).ToString("D2"), Bytes(2))
            Case &HC
                ' For example, A=0x1A and B=0xF8 give (26*256+248)/4 = 6904/4 = 1726. D4 pads
                ' smaller values, so 800 shows as "0800".
                Dim tval As Integer = CInt(((Bytes(3) * 256) + Bytes(4)) / 4)
                Me.SetSubText(tval.ToString("D4"), Bytes(2))
            Case &HD
                SetSubText((Bytes(3)).ToString, Bytes(2))
            Case &HE
                ' For example, A=137 gives 137/2 - 64 = 4.5.
                SetSubText((Bytes(3) / 2 - 64).ToString, Bytes(2))
            Case &H10
                Dim tVal As Double = ((Bytes(3) * 256) + Bytes(4)) / 100.0
                SetSubText((tVal).ToString("F2"), Bytes(2))
            Case &H43
                Dim dblVal As Double = ((Bytes(3) * 256) + Bytes(4)) / 2.55
                SetSubText(dblVal.ToString, Bytes(2))
            Case &H1F,&H63
                Dim iVal As Integer = (Bytes(3) * 256) + Bytes(4)
                SetSubText(iVal.ToString, Bytes(2))
            Case &H61, &H62
                SetSubText((Bytes(3) - 125).ToString , Bytes(2))
            Case Else
                ' PIDs without a formula show bytes 3 to 6 as unpadded hex joined by "-". For
                ' example, 0A 00 FF 01 shows as "A-0-FF-1".
                SetSubText(Bytes(3).ToString("X") & "-" & Bytes(4).ToString("X") & "-" & Bytes(5).ToString("X") & "-" & Bytes(6).ToString("X"), Bytes(2))
        End Select
    End Sub

    Public Sub SetPIDArray()
        ' With no rows, ReDim to -1 gives zero-length arrays.
        ReDim m_PIDArray(Me.OBDList.Items.Count - 1)
        ReDim m_DataArray(Me.OBDList.Items.Count - 1)
        ReDim m_RowArray(Me.OBDList.Items.Count - 1)
        For Cntr = 0 To Me.OBDList.Items.Count - 1
            ' Accepts "0C", "0c" or "0x0C"; text that is not hex, or is above FF, is read as 00.
            Me.m_PIDArray(Cntr) = ParsePID(Me.OBDList.Items(Cntr).SubItems(0).Text)
            Me.m_DataArray(Cntr) = "0"
            Me.m_RowArray(Cntr) = Me.OBDList.Items(Cntr)
        Next
    End Sub

    Private Function ParsePID(ByVal Text As String) As Byte
        Dim PID As Byte
        Byte.TryParse(Text.ToLower.Replace("0x", ""), System.Globalization.NumberStyles.AllowHexSpecifier, System.Globalization.CultureInfo.InvariantCulture, PID)
        Return PID
    End Function

    ''' <summary>
    ''' Nothing happens until the first Run/Stop toggle has built the arrays. Only the first row
    ''' whose PID matches is updated, so a duplicate row stays blank. PIDs not in the list are
    ''' dropped. Invoke runs the row update on the UI thread and waits for it to finish.
    ''' </summary>
    Public Sub SetSubText(ByVal Value As String, ByVal PID As Byte)
        If (Me.m_PIDArray Is Nothing) Then Exit Sub
        For Indx = 0 To Me.m_PIDArray.Length - 1
            If (Me.m_PIDArray(Indx) = PID) Then
                Me.Invoke(Sub() Me.m_RowArray(Indx).SubItems(1).Text = Value)
                Me.m_DataArray(Indx) = Value
                ' One log line is written per decoded reply. It holds every cached value, not just
                ' this one.
                WriteFileLine()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each row's description is chosen by index from m_PIDArray, so the array must match the
    ''' current rows. PIDs not listed get "Unknown".
    ''' </summary>
    Public Sub SetDescription()
        Dim DescString As String
        For Indx = 0 To Me.OBDList.Items.Count - 1
            Select Case Me.m_PIDArray(Indx)
                Case &H4
                    DescString = "Calculated Engine Load"
                Case &H2F
                    DescString = "Fuel tank level"
                Case &H5B
                    DescString = "Hybrid battery pack remaining life"
                Case &H5
                    DescString = "Coolant Temp"
                Case &HF
                    DescString = "Intake Air Temp"
                Case &H5C
                    DescString = "Engine Oil Temp"
                Case &HA
                    DescString = "Fuel Pressure"
                Case &HB
                    DescString = "Intake manifold absolute pressure"
                Case &HC
                    DescString = "Engine RPM"
                Case &HD
                    DescString = "Vehicle speed"
                Case &HE
                    DescString = "Timing advance"
                Case &H10
                    DescString = "MAF Air flow"
                Case &H11
                    DescString = "Throttle position"
                Case &H1F
                    DescString = "Run Time since engine start"
                Case &H61
                    DescString = "Drive demand torque %"
                Case &H62
                    DescString = "Actual torque %"
                Case &H63
                    DescString = "Engine Reference torque"
                Case &H43
                    DescString = "Absolute Load"
                Case Else
                    DescString = "Unknown"
            End Select
            Me.OBDList.Items(Indx).SubItems(3).Text = DescString
        Next
    End Sub

    ''' <summary>
    ''' Units match the scaling in DataLoad. For example, 0x0C is RPM after the divide by 4.
    ''' </summary>
    Public Sub SetUnits()
        Dim UnitString As String
        For Indx = 0 To Me.OBDList.Items.Count - 1
            Select Case Me.m_PIDArray(Indx)
                Case &H4,&H11,&H2F,&H43,&H5B,&H61,&H62
                    UnitString = "%"
                Case &H5,&HF,&H5C
                    UnitString = "C"
                Case &HA,&HB
                    UnitString = "kPa"
                Case &HC
                    UnitString = "RPM"
                Case &HD
                    UnitString = "km/h"
                Case &HE
                    UnitString = "Deg TDC"
                Case &H10
                    UnitString = "Grams/Sec"
                Case &H1F
                    UnitString = "Seconds"
                Case &H63
                    UnitString = "NM"
                Case Else
                    UnitString = "Unknown"
            End Select
            Me.OBDList.Items(Indx).SubItems(2).Text = UnitString
        Next
    End Sub

    ''' <summary>
    ''' The PIDs are read from the rows, so the polled arrays and cached values are left as they are.
    ''' </summary>
    Protected Overrides Function GetPersistString() As String
        Dim Data As String = ""
        For Cntr = 0 To Me.OBDList.Items.Count - 1
            ' ParsePID returns a Byte, so each PID is stored in decimal: "0C" becomes "12".
            Data = Data & ParsePID(Me.OBDList.Items(Cntr).SubItems(0).Text).ToString & ","
        Next
        ' An empty list saves only the tag, which the Persist constructor restores as the default
        ' PIDs.
        If (Data.Length = 0) Then Return "OBD2Reader"
        ' Drops the trailing comma.
        Data = Data.Substring(0, Data.Length - 1)
        Return "OBD2Reader," & Data
    End Function

    Public Sub TsRecLogCmdClick(ByVal sender As Object , ByVal e As System.EventArgs)
        Try

            ' The icon and flag are set before the dialog opens. A cancel puts both back.
            If (Not (LogToggle)) Then


                tsRecLogCmd.Image = Global.DorriRo.My.Resources.Resources._Stop
                LogToggle = True
                Dim saveFileDialog As New SaveFileDialog()
                saveFileDialog.Filter = "OBD2 Log File (*.csv)|*.csv"
                ' GetSetting and SaveSetting keep the last used log folder between sessions,
                ' starting at "C:\".
                saveFileDialog.InitialDirectory = GetSetting("ZalvaTia", "Directories", "ODB2Dir", "C:\")
                Dim DlgResult As DialogResult = saveFileDialog.ShowDialog
                If (DlgResult = DialogResult.OK) Then
                    ' FileMode.Create overwrites an existing file with the same name.
                    m_LogFile = New IO.FileStream(saveFileDialog.FileName, IO.FileMode.Create)
                    SaveSetting("ZalvaTia", "Directories", "ODB2Dir", IO.Path.GetDirectoryName(saveFileDialog.FileName))
                    Me.WriteFileHeader()
                    ' Log times start at zero from the last reply seen before recording began.
                    m_TimeStampZero = m_LastCANTimeStamp
                Else
                    tsRecLogCmd.Image = Global.DorriRo.My.Resources.Resources.Record
                    LogToggle = False
                    Exit Sub
                End If
            Else
                tsRecLogCmd.Image = Global.DorriRo.My.Resources.Resources.Record
                LogToggle = False
                CloseFile()
            End If
        Catch ex As Exception
			ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName , ex)
            tsRecLogCmd.Image = Global.DorriRo.My.Resources.Resources.Record
            LogToggle = False
            CloseFile()
            IxbedorMessageFrm.Show(Me, "Log file Error", "Unable to create log file please try a different file", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
        End Try
    End Sub

    ''' <summary>
    ''' The header lists the PIDs from the last Run/Stop toggle as hex. For example, PIDs 0x0C and
    ''' 0x0D give "Time,0C,0D". An empty PID array gives just "Time", because the substring removes
    ''' the comma after it.
    ''' </summary>
    Public Sub WriteFileHeader()
        If (Me.m_LogFile Is Nothing) Then Exit Sub
        Dim Data As String = "Time,"
        For Each i In m_PIDArray
            Data = Data & i.ToString("X2")
            Data = Data & ","
        Next
        Data = Data.Substring(0, Data.Length - 1)
        Data = Data & ControlChars.CrLf
        Me.WriteLine(Data)
    End Sub

    ''' <summary>
    ''' Values follow the header's column order, since both iterate arrays built together in
    ''' SetPIDArray. PIDs not yet answered show "0", so a line might read "250,1726,0".
    ''' </summary>
    Public Sub WriteFileLine()
        If (Me.m_LogFile Is Nothing) Then Exit Sub
        Dim Data As String = (Me.m_LastCANTimeStamp - Me.m_TimeStampZero).ToString & ","
        For Cntr As Integer = 0 To m_DataArray.Length - 1
            Data = Data & Me.m_DataArray(Cntr)
            Data = Data & ","
        Next
        Data = Data.Substring(0, Data.Length - 1)
        Data = Data & ControlChars.CrLf
        Me.WriteLine(Data)
    End Sub

    ''' <summary>
    ''' Calling this more than once does no harm. The field is cleared even if closing throws, so
    ''' later writes are skipped.
    ''' </summary>
    Public Sub CloseFile()
        Try
            If (Me.m_LogFile IsNot Nothing) Then
                Me.m_LogFile.Close()
                Me.m_LogFile.Dispose()
                Me.m_LogFile = Nothing
            End If
        Catch ex As Exception
			ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName , ex)
            Me.m_LogFile = Nothing
        End Try
    End Sub
    Private Function WriteLine(ByVal LineString As String) As Boolean
        Try
            Dim asciiEncoding As New System.Text.ASCIIEncoding()
            If (Me.m_LogFile IsNot Nothing) Then
                ' ASCIIEncoding produces one byte per character, so LineString.Length equals the
                ' byte count.
                Me.m_LogFile.Write(asciiEncoding.GetBytes(LineString), 0, LineString.Length)
            End If
            Return True
        Catch ex As Exception
			ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName , ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unsubscribing stops the shared CAN wrapper from calling into, and holding on to, the closed
    ''' window. The timer is stopped before the log file is closed.
    ''' </summary>
    Public Sub OBD2ViewerFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        RemoveHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
        Me.m_UpdateTmr.Stop()
        Me.m_UpdateTmr.Dispose()
        CloseFile()
    End Sub
End Class
