' Flags the box as dirty and paints it red on any key press except Enter, which clears the flag
' and restores white.
Imports System.Windows.Forms

Class DirtyTextBox
    Inherits TextBox

    Private _mIsDirty As Boolean = False
    Property IsDirty() As Boolean
        Get
            Return _mIsDirty
        End Get
        Set(ByVal value As Boolean)
            _mIsDirty = value
        End Set
    End Property

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = CChar(vbCr) Then
            _mIsDirty = False
            Me.BackColor = Color.White
        Else
            _mIsDirty = True
            Me.BackColor = Color.Red
        End If
        ' The base call runs after recoloring, so KeyPress subscribers see every key, Enter
        ' included.
        MyBase.OnKeyPress(e)
    End Sub

End Class
