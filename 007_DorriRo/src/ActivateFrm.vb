''' <summary>
''' Checks the typed code against a fixed set of codes and records each match as a "True" flag in
''' the Activation section of the ZalvaTia settings. A match sets the dialog result to OK, while an
''' unknown code shows an error and sets it to None so the user can retry; Cancel returns Cancel.
''' </summary>
Public Class ActivateFrm

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
    End Sub


    Public Sub OKCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ActivateOK As Boolean = False
        ' ToLower makes the match case-insensitive, so "WGC" or "Wgc" both hit the "wgc" case.
        Select Case Me.CodeTxt.Text.ToLower
            Case "clarkkent"
                ' SaveSetting writes to the current user's VB program-settings registry area,
                ' keyed by the values given.
                SaveSetting("ZalvaTia", "Activation", "SuperUser", "True")
                ActivateOK = True
            Case "wgc"
                SaveSetting("ZalvaTia", "Activation", "WGC", "True")
                ActivateOK = True
            Case "aps"
                SaveSetting("ZalvaTia", "Activation", "APS", "True")
                ActivateOK = True
            Case "dash"
                SaveSetting("ZalvaTia", "Activation", "Dash", "True")
                ActivateOK = True
            Case "production"
                SaveSetting("ZalvaTia", "Activation", "Production", "True")
                ActivateOK = True
            Case Else
                MessageBox.Show("Unkown activation code, please enter a new code and try again", "Activation Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Select

        If Not ActivateOK Then
            ' None keeps a modal dialog from closing.
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Public Sub CancelCmdClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The result is set before Close so the caller reads Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
