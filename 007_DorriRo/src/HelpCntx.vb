Public Class HelpCntx
    Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetHelpText(ByVal helpText As String)

        ' Text containing {\rtf1 loads as RTF; in plain text, literal \n pairs become line
        ' breaks.
        If helpText.Contains("{\rtf1") Then    'Simple string check for a rich text string

            HelpTxtBox.Text = ""                'Need to do this to flush the current text
            HelpTxtBox.Rtf = helpText           'This writes the string with the formating (bold, underline, italic...)
        Else
            HelpTxtBox.Text = helpText.Replace("\n", vbNewLine)
        End If
    End Sub

End Class
