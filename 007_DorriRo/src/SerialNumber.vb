''' <summary>
''' A dialog for entering a serial number in NewSNumtxt. OK accepts the entry only if it has at most
''' 11 characters, and Cancel closes the dialog with a Cancel result.
''' </summary>
Public Class SerialNumber

    Public Property SerialNumber As String
        Get
            Return NewSNumtxt.Text
        End Get
        Set(ByVal value As String)
            NewSNumtxt.Text = value
        End Set
    End Property

    Public Sub New()
        ' Microsoft method to initialize the component
        InitializeComponent()
    End Sub

    Public Sub OKCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If NewSNumtxt.Text.Length > 11 Then
                ' A 12-character entry shows this message and leaves DialogResult unset, so the
                ' dialog stays open for correction.
                IxbedorMessageFrm.Show(Me, "Error", "Serial number is too long", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, 0)
            Else
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ' Exceptions are logged under the module's scope name and are not rethrown.
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly().ManifestModule.ScopeName, ex)
        End Try
    End Sub

    Public Sub CancelCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        ' set the form returnvalue
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
