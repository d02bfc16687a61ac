''' <summary>
''' Collects a name for a new favourite layout. A name is accepted only if it is not empty and has
''' no character that the file system forbids in file names. On success the name is stored in
''' NewLayoutName and the dialog result becomes OK, which the caller can then read. Pressing Enter
''' in the name box runs the same check as the OK button.
''' </summary>
Public Class FavouriteLayoutEdit


    '******************************************************************************
    '* Name: AddFavouriteLayout_Load
    '* Parameters: 
    '* Description: load event
    '* Returns void: 
    '******************************************************************************
    Private Sub AddFavouriteLayout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Focus starts in the name box, so the user can type at once.
        Me.ActiveControl = txtLayoutName


    End Sub

    '******************************************************************************
    '* Name: OKCmd_Click
    '* Parameters: 
    '* Description: click event for the ok button
    '* Returns void: 
    '******************************************************************************
    Private Sub OKCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click
        Dim NewLayout As String = txtLayoutName.Text
        If NewLayout <> "" Then

            'Check for invalid filename characters in favourite name
            Dim InvalidChars = System.IO.Path.GetInvalidFileNameChars()
            ' Scanning continues after a match, since only whether any invalid character appeared
            ' matters.
            Dim hasinvalid As Boolean = False
            For Each InvalidChar In InvalidChars
                If NewLayout.Contains(InvalidChar) Then
                    hasinvalid = True
                End If
            Next
            If hasinvalid = False Then

                ' Setting DialogResult closes a modal dialog. A failed check leaves it open for
                ' another try.
                NewLayoutName = NewLayout
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                'Invalid character(s)
                IxbedorMessageFrm.Show(Me, "Add Favourite", "Favourite name contains invalid characters", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
            End If
        Else
            ' Display message if no name was entered
            IxbedorMessageFrm.Show(Me, "Add Favourite", "Enter a name for the new favourite", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0)
        End If

    End Sub

    ''' <summary>
    ''' Stays empty unless the OK path succeeds, for example when the dialog is cancelled.
    ''' </summary>
    Public Property NewLayoutName As String = ""

    Private Sub txtLayoutName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLayoutName.KeyPress
        ' Chr(13) is the carriage return that Enter sends. Passing Nothing works because
        ' OKCmd_Click never reads sender or e.
        If e.KeyChar = Chr(13) Then
            OKCmd_Click(Nothing, Nothing)
        End If
    End Sub
End Class
