Imports CalnoLin
Imports ZalviRio
Imports System.Reflection

''' <summary>
''' Dialog that lists analysers grouped by the part of each enumerated name before the backslash,
''' with remote devices merged in while remote mode is on.
''' </summary>
Public Class CANSelection

	''' <summary>
	''' Returns the path as "group\device", or an empty string when the tree is empty or nothing is
	''' selected.
	''' </summary>
	Public ReadOnly Property SelectedHWName() As String
		Get
			If m_sChosenHWName IsNot Nothing Then Return m_sChosenHWName
			If Me.CANAnalyserTV.Nodes.Count > 0 Then
				'Check something is selected
				If Me.CANAnalyserTV.SelectedNode IsNot Nothing Then
					'the "path" is returned
					Return Me.CANAnalyserTV.SelectedNode.FullPath	
				Else
				    Return ""		
				End If
			Else
			    Return ""		
			End If
		End Get
	End Property
	
	''' <summary>
	''' Returns the combo text as it stands, such as "500kBit/s". It is not checked against the
	''' list.
	''' </summary>
	Public ReadOnly Property SelectedHWBaud() As String
		Get
			Return Me.BaudCmb.Text	
		End Get
	End Property

	' Mono destroys the dialog's handles when it closes, which clears the tree's selection, so the
	' path accepted by OK is kept here.
	Private m_sChosenHWName As String

	'Stores whether our selected analyser is using a remote connection (true) or USB (false)
	Private m_bRemoteiFaceConnection As Boolean = False

	Public ReadOnly Property RemoteiFaceConnection As Boolean
		Get
			Return m_bRemoteiFaceConnection
		End Get
	End Property

    Public Sub New()
	
		' This call is required by the designer.
		InitializeComponent()
		' The timer stays off until the remote devices box is ticked.
		m_oRemoteModeUpdateTimer = New Timer
		m_oRemoteModeUpdateTimer.Interval = 1000
		m_oRemoteModeUpdateTimer.Enabled = False
		' Restores the speed saved the last time OK was accepted.
		BaudCmb.Text = My.Settings.LastBaud
		
		'Attempt a search for connected devices
		DoCANAnalyserSearch
	End Sub
	
	Public Sub OKCmdClick(sender As Object, e As EventArgs) Handles OKCmd.Click

		'Check something is selected
		If Me.CANAnalyserTV.Nodes.Count > 0 AndAlso Me.CANAnalyserTV.SelectedNode IsNot Nothing Then
			'Must contain a slash. We are selecting the device NOT the group
			If Me.CANAnalyserTV.SelectedNode.FullPath.Contains("\")
				My.Settings.LastBaud = BaudCmb.Text
				m_sChosenHWName = Me.CANAnalyserTV.SelectedNode.FullPath
				My.Settings.Save()

				'Check if the user has selected a remote device in which case we need to send a connection request message from here
				If Me.CANAnalyserTV.SelectedNode.FullPath.ToLower.Contains("remote") AndAlso Me.CANAnalyserTV.SelectedNode.FullPath.ToLower.Contains("iface")
					'Find the device
                    Dim oDevice As RemoteConnection.RemoteDevice = m_lstRemoteDevices.FirstOrDefault(Function(d) d.ConnectionName = Me.CANAnalyserTV.SelectedNode.Text)

                    'Send the device a "Connect" message so we start streaming to them
                    RemoteConnection.Instance.SetupTCPServer(oDevice)
                    RemoteConnection.Instance.SendUDPConnectRequestMessage(oDevice)

                    'Set our remote connection flag to true
                    m_bRemoteiFaceConnection = True
                End If
				
				Me.DialogResult = DialogResult.OK
			End If
		Else
		    ' None keeps the dialog open. Selecting a group node also leaves it open, because only
		    ' child paths contain a backslash.
		    Me.DialogResult = DialogResult.None
		End If

	End Sub
	
	Public Sub CancelCmdClick(sender As Object, e As EventArgs) Handles CancelCmd.Click
		Me.DialogResult = DialogResult.Cancel
	End Sub
	
	Sub RefreshCmdClick(sender As Object, e As EventArgs) Handles RefreshCmd.Click
		If m_lstRemoteDevices IsNot Nothing Then
			m_lstRemoteDevices.Clear
		End If
		
		DoCANAnalyserSearch()
	End Sub
	
	Private Sub DoCANAnalyserSearch()
		'Scan for devices and place in the TV
		Dim arrDevices() As String = CANWrapper.Instance.EnumerateDevices()
		Dim arrParams() As String
		Dim bNodeFound As Boolean = False
		
		
		'Clear the TV
		CANAnalyserTV.Nodes.Clear

		If arrDevices IsNot Nothing Then
			For Each strDevice As String in arrDevices
				' Each entry is expected as group\device. The first part becomes a top node and
				' the second its child.
				arrParams = strDevice.Split("\"c)

				' Reset for each entry so a match from the previous device is not carried over.
				bNodeFound = False
				
				For Each oNode As TreeNode In CANAnalyserTV.Nodes
					If oNode.Text = arrParams(0) Then
						oNode.Nodes.Add(arrParams(1))
						bNodeFound = True
						Exit For
					End If
				Next
				
				If bNodeFound = False Then
					CANAnalyserTV.Nodes.Add(arrParams(0)).Nodes.Add(arrParams(1))
				End If
				
			Next
			CANAnalyserTV.ExpandAll
		End If
	End Sub

	Sub Button1Click(sender As Object, e As EventArgs) Handles button1.Click
		Dim frmUpgrade As UpgradeLog = Nothing
		
		Try
			' Only device nodes can be flashed. Any exception is logged and shown rather than
			' passed on.
			If Me.CANAnalyserTV.SelectedNode.FullPath.Contains("\")
				If (Me.CANAnalyserTV.SelectedNode.FullPath.ToLower.Contains("bridge") Or Me.CANAnalyserTV.SelectedNode.FullPath.ToLower.Contains("gcu"))
					MessageBox.Show("You Cannot Flash a bridge device here you must use the calibration window", "Unable to flash a bridge device", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Return
				End If
				
				Dim oBootloadForm As New CANBootLoader("IGNORE") With {.IsAnalyser = True, .AnalyserName = CANAnalyserTV.SelectedNode.Text}
				oBootloadForm.ShowDialog
				oBootloadForm.Dispose

			End If			
		Catch ex As Exception
			DebugLog.Instance.LogException(Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
			MessageBox.Show("Unable to upgrade firmware. An error occured: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			
			If frmUpgrade IsNot Nothing Then
				frmUpgrade.Close
				frmUpgrade = Nothing
			End If
		End Try

	End Sub
	
	
	
	Private Sub CANAnalyserTV_DoubleClick(sender As Object, e As EventArgs) Handles CANAnalyserTV.DoubleClick
		' Uses the OK rules, so double-clicking a group node does nothing.
		OKCmdClick(sender, e)
	End Sub
	
	Private Sub chkEnableRemoteDevices_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableRemoteDevices.CheckedChanged
		' The rebuild drops remote entries from the tree. They return on the next tick if
		' listening stays on.
		DoCANAnalyserSearch
		
		If m_lstRemoteDevices IsNot Nothing Then
			m_lstRemoteDevices.Clear
		End If
		
        Dim bEnableRemoteDevices As Boolean = chkEnableRemoteDevices.Checked

        'Enable or disable broadcast UDP monitoring
        m_oRemoteModeUpdateTimer.Enabled = bEnableRemoteDevices
        RemoteConnection.Instance.EnableBroadcastDeviceListening(bEnableRemoteDevices)
	End Sub
	
	''' <summary>
	''' Stays Nothing until the first tick, so every clear is guarded.
	''' </summary>
	Dim m_lstRemoteDevices As List(Of RemoteConnection.RemoteDevice)
    Private WithEvents m_oRemoteModeUpdateTimer As Timer
	''' <summary>
	''' Runs once a second while remote mode is on. It adds only missing groups and names, so
	''' repeated ticks add no duplicates and never remove an entry.
	''' </summary>
	Private Sub m_oRemoteModeUpdateTimer_Tick(sender As Object, e As EventArgs) Handles m_oRemoteModeUpdateTimer.Tick
		m_lstRemoteDevices = RemoteConnection.Instance.GetRemoteDevices()
		For Each oDevice As RemoteConnection.RemoteDevice In m_lstRemoteDevices
			Dim bFoundOuterNode As Boolean = False
			For Each oNode As TreeNode In CANAnalyserTV.Nodes
				If oNode.Text = oDevice.ConnectionType Then
					Dim bFoundInnerNode As Boolean = False
					For Each oSubNode As TreeNode In oNode.Nodes
						If oSubNode.Text = oDevice.ConnectionName Then
							bFoundInnerNode = True
							Exit For
						End If
					Next
					If bFoundInnerNode = False Then
						oNode.Nodes.Add(oDevice.ConnectionName)
					End If
					bFoundOuterNode = True
					Exit For
				End If
			Next
			If bFoundOuterNode = False Then
				Dim oNode As TreeNode = CANAnalyserTV.Nodes.Add(oDevice.ConnectionType)
				Dim bFoundInnerNode As Boolean = False
				For Each oSubNode As TreeNode In oNode.Nodes
					If oSubNode.Text = oDevice.ConnectionName Then
						bFoundInnerNode = True
						Exit For
					End If
				Next
				If bFoundInnerNode = False Then
					oNode.Nodes.Add(oDevice.ConnectionName)
				End If
			End If
		Next
		
		CANAnalyserTV.ExpandAll
	End Sub

	Private Sub CANSelection_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
		' Remote polling and listening only run while the dialog is shown.
		If chkEnableRemoteDevices.Checked Then
			m_oRemoteModeUpdateTimer.Enabled = Me.Visible
			RemoteConnection.Instance.EnableBroadcastDeviceListening(Me.Visible)
		End If
	End Sub

	Private Sub CANSelection_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
		m_oRemoteModeUpdateTimer.Dispose()
	End Sub

End Class
