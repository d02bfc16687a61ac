Public Module ThreadModalDialog
    ''' <summary>
    ''' Create a modal dialog without having to tie it to closure of a form.  This lets the caller 
    ''' use specific controls assigned as the accept button and cancel button rather than necessarily 
    ''' the OK and Cancel button
    ''' </summary>
    ''' <param name="ParentForm">Who owns the dialog box being created.</param>
    ''' <param name="Message">The text message to put in the message box</param>
    ''' <param name="Caption">The text title line of the message box</param>
    ''' <param name="MessageButtons">Message box type</param>
    ''' <param name="MessageIcon">Icon selection for the message box</param>
    ''' <returns>
    ''' The dialog box result
    ''' </returns>
    Public Delegate Function AcqUserFeedbackDeleg(ByVal Msg As String, ByVal Cap As String, _
                                        ByVal MsgBtns As MessageBoxButtons, ByVal MsgIco As MessageBoxIcon) As DialogResult

    Public Function SetupMultiModalDialog(ByVal ParentForm As Form, ByVal Message As String, _
                                    ByVal Caption As String, ByVal MessageButtons As MessageBoxButtons, ByVal MessageIcon As MessageBoxIcon) As DialogResult
        ' Control.Invoke runs the box on the thread that owns ParentForm and blocks the caller
        ' until the user answers, so a worker thread can ask a question. ParentForm must already
        ' have a handle, or Invoke throws.
        Return ParentForm.Invoke(New AcqUserFeedbackDeleg(AddressOf ShowMultiModalDialog), Message, Caption, MessageButtons, MessageIcon)
    End Function

    Private Function ShowMultiModalDialog(ByVal Message As String, ByVal Caption As String, ByVal MsgBtns As MessageBoxButtons, ByVal MsgIco As MessageBoxIcon) As DialogResult
        ' No owner is passed, so the box is not parented to ParentForm.
        Return MessageBox.Show(Message, Caption, MsgBtns, MsgIco)
    End Function
End Module
