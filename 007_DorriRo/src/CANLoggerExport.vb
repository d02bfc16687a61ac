' Converts a binary CAN logger file into a CSV file, decoding CAN frames with signal definitions
' from a DBC file. The DBC path is remembered in the settings and reloaded when the form is shown.
' The OK button opens the output writer and hands it to MakeCSVThread on a new thread. The worker
' writes the header, which also sizes HeaderStrs and DataBoxes, then reads 16-byte checksummed
' records: a 0xCA record ends the previous row and starts a new one, and a 0xCD record fills
' signal columns. UI updates go through Invoke, and Cancel stops a run through m_CancelLog.
Imports System.IO
Imports ZalviRio
Imports System
Imports System.Windows.Forms
Imports System.Threading
Imports DBC_ReadWriter

''' <summary>
''' Work with no arguments that a worker thread hands to Invoke or BeginInvoke to run on the UI thread.
''' </summary>
Public Delegate Sub InvokeDelegate()

Public Partial Class CANLoggerExport
	#Region "Variables and Objects"
	
	Private m_LoggerBinFile As String
	Private m_Scaler1 As Double
    Private m_Scaler2 As Double
    Private m_Scaler3 As Double
    Private m_Scaler4 As Double
	''' <summary>
	''' Set by the UI thread in CancelCmdClick and read by the worker after each record; cleared at
	''' the start of every run.
	''' </summary>
	Private m_CancelLog As Boolean
    ''' <summary>
    ''' The worker walks its Messages for the header and for each CAN record, so a run with no DBC
    ''' loaded ends in the worker's failure handler.
    ''' </summary>
    Private DBCStore As DBCReadWriter
	''' <summary>
	''' Trimmed column names in CSV order: indexes 0 to 4 are the time and analog columns, later
	''' ones signal names that ProcessDataLine matches.
	''' </summary>
	Private HeaderStrs() As String
	''' <summary>
	''' Values of the row being built. They are not cleared between rows, so a signal absent since
	''' the last 0xCA record repeats its previous value.
	''' </summary>
	Private DataBoxes() As Double
	''' <summary>
	''' True from just before the worker starts until it ends, on success or failure; CancelCmdClick
	''' uses it to choose between cancelling and closing.
	''' </summary>
	Private m_ThreadRunning As Boolean
	Public Property LoggerBinFile() As String
		Get
			Return m_LoggerBinFile
		End Get
		Set
			m_LoggerBinFile = Value
		End Set
	End Property
    Public Property Scaler1() As Double
        Get
            Return m_Scaler1
        End Get
        Set
            m_Scaler1 = Value
        End Set
    End Property
    Public Property Scaler2() As Double
        Get
            Return m_Scaler2
        End Get
        Set
            m_Scaler2 = Value
        End Set
    End Property
    Public Property Scaler3() As Double
        Get
            Return m_Scaler3
        End Get
        Set
            m_Scaler3 = Value
        End Set
    End Property
    Public Property Scaler4() As Double
        Get
            Return m_Scaler4
        End Get
        Set
            m_Scaler4 = Value
        End Set
    End Property
	Private Property CancelLog() As Boolean
		Get
			Return m_CancelLog
		End Get
		Set
			m_CancelLog = Value
		End Set
	End Property
	Public Property ThreadRunning() As Boolean
		Get
			Return m_ThreadRunning
		End Get
		Set
			m_ThreadRunning = Value
		End Set
	End Property
	
	#End Region
	
	
	
	
	#Region "Subs and Functions"
	
	Public Sub New()
		InitializeComponent()
	End Sub
	
	Public Sub CANLoggerExportShown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        
        If LoggerBinFile <> "" Then LogFileTxt.Text = LoggerBinFile
        
		Dim MapFile As String = GetSetting("ZalvaTia", "CANLOG", "MapFile", "")
		If MapFile <> "" Then
			' The extension comparison is case-sensitive, so a remembered .DBC or .slf path is not
			' reloaded.
			If Path.GetExtension(MapFile) = ".dbc" Then
				Try
					DBCStore = New DBCReadWriter() '' new reading tool
					DBCStore.ReadDBC(New System.IO.StreamReader(MapFile))
					MapFileTxt.Text = MapFile
				Catch ex As Exception
                    DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
                    MessageBox.Show("Unable to read the last DBC file used")
				End Try
			End If
		End If
	End Sub
	
	Public Sub OpenLogCmdClick(ByVal sender As System.Object, _
	                           ByVal e As System.EventArgs)
		Dim oFD As New OpenFileDialog()
		Try
			oFD.InitialDirectory = GetSetting("ZalvaTia", "Directories","CANLOG", "C:\")
			oFD.Filter = "CAN logger Files (*.clf)|*.clf"
			If Not oFD.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
				LoggerBinFile = (oFD.FileName)
				LogFileTxt.Text = LoggerBinFile
				SaveSetting("ZalvaTia", "Directories","CANLOG", System.IO.Path.GetDirectoryName(LoggerBinFile))
			End If
			
		Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        Finally
			oFD.Dispose()
			oFD = Nothing
		End Try
	End Sub
	
	Public Sub OpenMapCmdClick(ByVal sender As System.Object, _
	                           ByVal e As System.EventArgs)
		Dim oFD As New OpenFileDialog()
		Try
			oFD.InitialDirectory = GetSetting("ZalvaTia", "Directories","CANMAP", "")
			' A .slf file can be picked too, but it is still handed to ReadDBC.
			oFD.Filter = "CAN DBC Files (*.dbc)|*.dbc|Ixbedor iFace Layout (*.slf)|*.slf"
			If Not oFD.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
				MapFileTxt.Text = oFD.FileName
				Try
					DBCStore = New DBCReadWriter() '' new reading tool
					DBCStore.ReadDBC(New System.IO.StreamReader(oFD.FileName))
					' Both settings are written only after ReadDBC returns, so a file that fails
					' to parse is not remembered.
					SaveSetting("ZalvaTia", "Directories","CANMAP", System.IO.Path.GetDirectoryName(oFD.FileName))
					SaveSetting("ZalvaTia", "CANLOG", "MapFile", oFD.FileName)
				Catch ex As Exception
                    DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
                    MessageBox.Show("Unable to read the last DBC file used")
				End Try
				
			End If
		Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        Finally
			oFD.Dispose()
			oFD = Nothing
		End Try
	End Sub
	
	Public Sub OKCmdClick(ByVal sender As System.Object, _
	                      ByVal e As System.EventArgs)
		
		Dim oFD As New SaveFileDialog()
		Try
			oFD.InitialDirectory = GetSetting("ZalvaTia", "Directories","CANLOGOUT", "")
			oFD.Filter = "CSV Files (*.csv)|*.csv|All Files (*.*)|*.*"
			If Not oFD.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
				SaveSetting("ZalvaTia", "Directories","CANLOGOUT", System.IO.Path.GetDirectoryName(oFD.FileName))
				' The worker owns this writer from here on and closes it on success and on
				' failure.
				Dim WriteF As TextWriter = New StreamWriter(oFD.FileName)
				m_CancelLog = False
				' Disabling the buttons keeps the user from starting a second run or swapping
				' files while the worker reads them.
				OKCmd.Enabled = False
				OpenMapCmd.Enabled = False
				OpenLogCmd.Enabled = False
				Me.StatLbl.Text = "Creating log file"
				' Set before Start so an immediate Cancel click already sees a running worker.
				ThreadRunning = True '' we're about to run the thread
				Dim ThreadStart As New ThreadStart(Sub() MakeCSVThread(WriteF))
				Dim thread As New Thread(ThreadStart)
				thread.Start()
			End If
		Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Throw
		End Try
	End Sub
	
	
	Private Sub MakeCSVThread(ByVal WriteF As TextWriter)
		Dim rdr As BinaryReader = Nothing
		Try
			' CAN records before the first 0xCA record are skipped, and that first 0xCA writes
			' nothing because no row has been built yet.
			Dim FirstLine As Boolean = False ' make sure we enter the first CSV line before being called
			Me.Invoke(New InvokeDelegate(Sub() Me.CSVProg.Value = 0)) ' initialise the progress bar for the CSV data save
			'' Write the column headers in the CSV file
			MakeCSVLogHeader(WriteF)
			rdr = New BinaryReader(File.Open(LoggerBinFile, FileMode.Open))
			' Progress is counted in bytes: the maximum is the file length and the value the
			' stream position.
			Me.Invoke(New InvokeDelegate(Sub() Me.CSVProg.MaxValue = rdr.BaseStream.Length))

			Dim counter As UInteger
			While rdr.BaseStream.Position <> rdr.BaseStream.Length
				' At the end of the file ReadBytes returns fewer bytes; such a tail fails the
				' length check and the loop ends because the position equals the length.
				Dim CurLine As Byte() = rdr.ReadBytes(16) '' read 16 bytes at a time
				If CurLine.Length = 16 AndAlso ValidateLine(CurLine) Then ' check the checksum before processing data
					Select Case CurLine(0) '' current command is...
						' Layout: byte 1 holds the analog scale codes, bytes 2 to 5 a timestamp,
						' bytes 6 to 13 four 16-bit readings, bytes 14 and 15 the checksum.
						Case &HCA '' 202
							If Not FirstLine Then
								FirstLine = True
							Else
								Dim str As String
								' The row collected since the previous 0xCA record is written
								' before its values are overwritten.
								str = CreateCSVStringFromDataBoxes()
								If str <> "" Then WriteF.WriteLine(str)
							End If
							' The raw timestamp is divided by 1000, so 1500 is stored as 1.5.
							DataBoxes(0) = BitConverter.ToUInt32(CurLine, 2) / 1000.0 '' uint32 in milliseconds
							' Readings come as channel 3, 2, 1, 0, each multiplied by the factor
							' its two scale bits select.
							DataBoxes(1) = BitConverter.ToUInt16(CurLine, 6) * GetScaler(3, CurLine(1)) '' A2D 3
							DataBoxes(2) = BitConverter.ToUInt16(CurLine, 8) * GetScaler(2, CurLine(1)) '' A2D 2
							DataBoxes(3) = BitConverter.ToUInt16(CurLine, 10) * GetScaler(1, CurLine(1)) '' A2D 1
							DataBoxes(4) = BitConverter.ToUInt16(CurLine, 12) * GetScaler(0, CurLine(1)) '' A2D 0
						' Bytes 2 to 5 hold the CAN ID, bit &H10 of byte 1 marks an extended ID
						' and bytes 6 to 13 are the payload.
						Case &HCD '' 205
							If FirstLine Then
								Dim ID As UInteger = BitConverter.ToUInt32(CurLine, 2)
								Dim FlagsByte As Byte = CurLine(1)
								Dim Data(7) As Byte
								System.Array.Copy(CurLine, 6, Data, 0, 8)

								For Each msg As DBC_ReadWriter.Message In DBCStore.Messages
									' Both ID and extended flag must agree, so standard and
									' extended frames with the same number stay apart.
									If msg.MessageId = ID AndAlso msg.ExtendedID = ((FlagsByte And &H10) <> 0) Then
										For Each sg As Signal In msg.Signals
											ProcessDataLine(sg, Data)
										Next
									End If
								Next
							End If
					End Select
				End If
                ' BeginInvoke does not wait for the UI thread, so progress updates do not hold up
                ' each record.
                Me.BeginInvoke(New InvokeDelegate(Sub() CSVProg.Value = rdr.BaseStream.Position))
                counter = counter + 1
				' Every 1024 records the output is flushed and the worker sleeps 10 ms, giving the
				' UI thread time for queued updates.
				If counter = 1024 Then
                    WriteF.Flush()
					System.Threading.Thread.Sleep(10)
					counter = 0
				End If
				If m_CancelLog Then
					Me.Invoke(New InvokeDelegate(Sub() StatLbl.Text = "Cancelled by user"))
					Me.Invoke(New InvokeDelegate(Sub() CSVProg.Value = 0))
					Exit While '' we've aborted so get out
				End If
			End While
			' A cancelled run drops the last row.
			If FirstLine AndAlso Not m_CancelLog Then
				Dim lastStr As String = CreateCSVStringFromDataBoxes()
				If lastStr <> "" Then WriteF.WriteLine(lastStr)
			End If
			WriteF.Flush()
			WriteF.Close()
			WriteF.Dispose()
			Me.Invoke(New InvokeDelegate(Sub() OKCmd.Enabled = True))
			Me.Invoke(New InvokeDelegate(Sub() OpenMapCmd.Enabled = True))
			Me.Invoke(New InvokeDelegate(Sub() OpenLogCmd.Enabled = True))
			rdr.Close()
			rdr.Dispose()
			rdr = Nothing
			ThreadRunning = False
			Me.Invoke(New InvokeDelegate(Sub() OutStatLbl.Text = ""))
		Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            Try
                WriteF.Close()
                If rdr IsNot Nothing Then rdr.Close()
            Catch closeEx As Exception
                DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, closeEx)
            End Try
            ThreadRunning = False
            ' A form already closed and disposed gets nothing, so the worker does not throw here.
            If Me.IsHandleCreated Then Me.Invoke(New InvokeDelegate(Sub()
                                             OKCmd.Enabled = True
                                             OpenMapCmd.Enabled = True
                                             OpenLogCmd.Enabled = True
                                             StatLbl.Text = "CSV log file creation failed"
                                             MessageBox.Show("Unable to create the CSV log file")
                                         End Sub))
		End Try
	End Sub
	
	''' <summary>
	''' Adds the first seven little-endian 16-bit words and compares the sum with the eighth, bytes
	''' 14 and 15; the caller passes exactly 16 bytes.
	''' </summary>
	Private Function ValidateLine(ByVal bytes() As Byte) As Boolean
		Dim words(bytes.Length \ 2 - 1) As UShort
		Dim totalSum As UShort
		ValidateLine = False
		For i As Integer = 0 To words.Length - 1
			words(i) = BitConverter.ToUInt16(bytes, i * 2)
		Next
		For i As Integer = 0 To words.Length - 2 ''' missing last word as it is the crc itself.
			totalSum = totalSum + words(i)
		Next
		If totalSum = words(7) Then
			ValidateLine = True
		Else
			ValidateLine = False
		End If
	End Function
	
	Private Sub MakeCSVLogHeader(ByVal WriteF As TextWriter)
		' These five fixed columns must stay in step with DataBoxes indexes 0 to 4 and the start
		' index 5 in ProcessDataLine.
		Dim HeaderStr As String = "Time ms, User1, User2, User3, User4" ''' time in ms at beginning of each line
		For Each msg As DBC_ReadWriter.Message In DBCStore.Messages
			For Each sg As Signal In msg.Signals
				HeaderStr = HeaderStr & ", " & sg.SignalName
			Next
		Next
		WriteF.WriteLine(HeaderStr)
		
		' Splitting the header back gives one name per column: signals A and B yield seven names
		' and seven DataBoxes entries.
		HeaderStrs = HeaderStr.Split(","c)
		For i As Integer = 0 To HeaderStrs.Length - 1
			HeaderStrs(i) = HeaderStrs(i).Trim()
		Next
		ReDim DataBoxes(HeaderStrs.Length - 1)
	End Sub
	
	Private Sub ProcessDataLine(ByVal Sig As Signal, ByVal Data() As Byte)
		
		' Stops at the first match, so when two signals share a name only the first column with it
		' is filled.
		For i As Integer = 5 To DataBoxes.Length - 1
			If HeaderStrs(i) = Sig.SignalName Then
				DataBoxes(i) = CANDataConverter.ConvertRawToUser(Data, Sig.Signed, Sig.BigEndian, Sig.StartBit, Sig.Length, Sig.Gain, Sig.Offset)
				Exit Sub
			End If
		Next
		'''' if we didn't find the tag in DBC file, the CSV file will contain a ',' and nothing else for this tag
	End Sub
	
	''' <summary>
	''' Channel n owns bits 2n and 2n+1 of Scalers. Example: &amp;H24 gives code 1 for channel 1,
	''' factor 0.1, and code 2 for channel 2, factor 0.01.
	''' </summary>
	Private Function GetScaler(ByVal A2D As Integer, ByVal Scalers As Byte) As Double
		Dim Tmp As Byte = Scalers And (&H3 << (2 * A2D))
		Select Case (Tmp >> (2 * A2D))
			Case 0
				Return 1
			Case 1
				Return 1 / 10
			Case 2
				Return 1 / 100
			Case 3
				Return 1 / 1000
		End Select
		Return 1
	End Function
	
	Private Function CreateCSVStringFromDataBoxes() As String
		Try
			Dim str As String = DataBoxes(0).ToString ''' don't know if it'll crash if uninitialized so we always have at least the time.
			For i As Integer = 1 To DataBoxes.Length - 1
				str = str & ", " & DataBoxes(i).ToString
			Next
			Return str
		Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
            ' The caller writes no line for an empty string.
            Return ""
		End Try
	End Function
	
	
	Public Sub CancelCmdClick(ByVal sender As System.Object, _
	                          ByVal e As System.EventArgs)
		' A confirmed cancel only sets the flag; the worker stops after its current record and
		' restores the buttons itself.
		If ThreadRunning Then
			If IxbedorMessageFrm.Show(My.Forms.MainForm, "Confirm Cancel", "Are you sure you want to cancel CSV log file creation?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0) = System.Windows.Forms.DialogResult.Yes Then
				m_CancelLog = True
			End If
		Else
			DBCStore = Nothing
			Me.Close()
		End If
		
	End Sub
	
	#End Region
	
End Class
