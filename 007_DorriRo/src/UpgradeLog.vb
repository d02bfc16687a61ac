Public Class UpgradeLog
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each call adds one CRLF-ended line; nothing here clears the box.
    ''' </summary>
    Public Sub HandleData(ByVal Data As String)
        LogTxt.AppendText(Data + vbCrLf)
    End Sub
End Class
