''' <summary>
''' Prompts for a connection name and reports the user's choice through ModeEnabled: OK or Enter
''' raises it with True once the name is non-empty, Cancel with False.
''' </summary>
Public Class RemoteConnectionEnable
    Public Event ModeEnabled(ByVal sConnectionName As String, ByVal bEnabled As Boolean)

    Public Sub New(ByVal sConnectionName As String)
        ' This call is required by the designer.
        InitializeComponent()
        txtConnectionName.Text = sConnectionName
    End Sub

    Private Sub OKCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKCmd.Click
        If txtConnectionName.Text <> "" Then
            RaiseEvent ModeEnabled(txtConnectionName.Text, True)
        Else
            MessageBox.Show("Enter A Valid Connection Name", "Remote Mode", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub CancelCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelCmd.Click
        ' The name is not checked here, so the value passed may be empty.
        RaiseEvent ModeEnabled(txtConnectionName.Text, False)
    End Sub

    Private Sub txtConnectionName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConnectionName.KeyPress
        ' Enter (code 13) goes through OK's check, which never reads the Nothing sender and args.
        If Asc(e.KeyChar) = 13 Then
            OKCmd_Click(Nothing, Nothing)
        End If
    End Sub
End Class
