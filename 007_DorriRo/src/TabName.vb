Imports ZalviRio

'''<summary>
''' Handle generation of string for tabbed page names
'''</summary>
Public Partial Class TabName
	''' <summary>
	''' Holds the name set before the dialog is shown and, after OK, the accepted text.
	''' </summary>
	Dim m_TabName As String
	'Property used to get changed name
	
	
	Public Property NewTabName() As String
		Get
			Return m_TabName
		End Get
		Set(ByVal value As String)
			m_TabName = value
		End Set
	End Property
	
	''' <summary>
	''' Property to read or modify the Label text above the data entry box in form.  Useful when
	''' other tabbed pages or windows need a string associating
	''' </summary>
    Public Property LabelText() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property
	
	Public Sub New()
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		Me.InitializeComponent()
	End Sub
	
	
	''' <summary>
	''' Tests validity of entered value and makes it available through property NewTabName if
	''' valid
	''' </summary>
    Public Sub OKCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim test As Char() = NewTabNameTxt.Text.ToCharArray
            ' Only an ASCII letter is accepted as the first character, so digits, spaces and
            ' accented letters are rejected. An empty box makes test(0) throw, which reaches the
            ' same catch and message.
            If (((test(0) >= "A"c) And (test(0) <= "Z"c)) Or ((test(0) >= "a"c) And (test(0) <= "z"c))) Then   ''Test first character of input tag string 
                'is a letter
                Me.NewTabName = NewTabNameTxt.Text
                ' Setting DialogResult closes the modal dialog. On a failed check it stays open so
                ' the user can retry.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else  ''Test failed, throw an error
                Throw New Exception("Invalid Name")
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            MessageBox.Show("Tab name is invalid. Please check name begins with a character between A-Z or a-z", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
	
	
	''' <summary>
	''' If a name property has been previously set, this is entered as the default for editing and the complete line selected.
	''' </summary>
    Public Sub TabNameShown(ByVal sender As Object, ByVal e As EventArgs)
		Me.NewTabNameTxt.Text = m_TabName
		' Selecting the whole text lets typing replace the previous name outright.
		NewTabNameTxt.Select(0, NewTabNameTxt.Text.Length)
	End Sub
	
    ''' <summary>
    ''' ''Set Dialog results to cancel on exit
    ''' </summary>
    Public Sub CancelCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
