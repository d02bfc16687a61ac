Public Class CalCompareLoad
	#Region " Private Constants"
	Private Const Filter As String = "Ixbedor Calibration Files (*.sic)|*.sic"
	#End Region
	
	#Region " Class Data"
	Private m_Cal1FileName As String
	Private m_Cal2FileName As String
	#End Region
	
	#Region " Calibration File Names"
	''' <summary>
	''' Full path of the first file; Nothing if never picked, empty after a cancelled pick.
	''' </summary>
	Public Property Cal1FileName As String
		Get
			Return m_Cal1FileName
		End Get
		Set(ByVal value As String)
			m_Cal1FileName = value
		End Set
	End Property
	
	Public Property Cal2FileName As String
		Get
			Return m_Cal2FileName
		end Get
		Set(ByVal value As String)
			m_Cal2FileName = value
		End Set
	End Property
	#End Region
	
	#Region " Constructor"
	''' <summary>
	''' Class constructor
	''' </summary>
	Public Sub New()
		'
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		'
		InitializeComponent
	End Sub
	#End Region
	
	#Region " Event Handlers"
	''' <summary>
	''' Handles the event when the Cal 1 Load button is clicked
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Public Sub Cal1LoadClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim OpenFileDialog1 As New OpenFileDialog
		OpenFileDialog1.Filter = Filter
		' Opens in the folder last used for calibration 1, or C:\ when none is stored.
		OpenFileDialog1.InitialDirectory =  GetSetting("ZalvaTia", "Directories", "CalComp1Dir", "C:\")
		If OpenFileDialog1.ShowDialog = DialogResult.OK Then
			SaveSetting("ZalvaTia", "Directories", "CalComp1Dir", IO.Path.GetDirectoryName(OpenFileDialog1.FileName))
			' Only the bare name is shown, e.g. C:\Cals\base.sic shows "base"; the full path is
			' kept for Cal1FileName.
			Cal1Txt.Text = IO.Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName)
			m_Cal1FileName = OpenFileDialog1.FileName
		Else
			' A cancelled pick clears the earlier choice, so OK is refused until a file is picked
			' again.
			Cal1Txt.Text = ""
			m_Cal1FileName = ""
		End If
		OpenFileDialog1.Dispose()
	End Sub

	''' <summary>
	''' Handles the event when the Cal 2 Load button is clicked
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Public Sub Cal2LoadClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim OpenFileDialog1 As New OpenFileDialog
		OpenFileDialog1.Filter = Filter
		OpenFileDialog1.InitialDirectory =  GetSetting("ZalvaTia", "Directories", "CalComp2Dir", "C:\")
		If OpenFileDialog1.ShowDialog = DialogResult.OK Then
			SaveSetting("ZalvaTia", "Directories", "CalComp2Dir", IO.Path.GetDirectoryName(OpenFileDialog1.FileName))
			Cal2Txt.Text = IO.Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName)
			m_Cal2FileName = OpenFileDialog1.FileName
		Else
			Cal2Txt.Text = ""
			m_Cal2FileName = ""
		End If
		OpenFileDialog1.Dispose()
	End Sub
	
	''' <summary>
	''' Handles the event when the OK button is clicked
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Public Sub OKCmdClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Both names must be filled in; otherwise DialogResult stays None and the dialog stays
		' open.
		If Cal1Txt.Text <> "" AndAlso Cal2Txt.Text <> "" AndAlso Not String.IsNullOrEmpty(m_Cal1FileName) AndAlso Not String.IsNullOrEmpty(m_Cal2FileName) Then
			' save the cal selections
			SaveCalLoadSettings
			' Setting DialogResult closes the modal dialog and makes ShowDialog return OK.
			Me.DialogResult  = DialogResult.OK
		End If
	End Sub

	''' <summary>
	''' Handles the event when the cancel button is clicked.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Public Sub CancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.DialogResult  = DialogResult.Cancel
	End Sub
	#End Region

	#Region " Private Methods"
	Private Sub SaveCalLoadSettings
		' Stores each file's folder so the next pick starts there.
		SaveSetting("ZalvaTia", "Directories", "CalComp1Dir", IO.Path.GetDirectoryName(m_Cal1FileName))
		SaveSetting("ZalvaTia", "Directories", "CalComp2Dir", IO.Path.GetDirectoryName(m_Cal2FileName))
	End Sub

	Private Sub LoadCalLoadSettings
	End Sub
	#End Region
End Class
