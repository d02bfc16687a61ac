' A Windows Forms control that shows and edits an eight-byte array as eight two-digit hex text
' boxes. Setting Data stores the array and writes each byte into its box, while typing in a box
' runs txtValue_TextChanged, which reparses the boxes into the array, rewrites them in canonical
' form and raises DataChanged. Writing Text from code fires TextChanged again, so two flags stop
' these paths from re-entering each other. The box handlers are attached in Load, so edits before
' Load are not seen.
Imports System.Globalization

Public Class UserControl
    ''' <summary>
    ''' Indices 0 to 7 give eight bytes, one per text box.
    ''' </summary>
    Private m_Data(7) As Byte

    ''' <summary>
    ''' Data is the control's own array reference, not a copy, so a handler that changes it changes
    ''' the control's state.
    ''' </summary>
    Public Event DataChanged(sender As Object, Data As Byte())
    Public Event LinkClicked(sender As Object)


    ''' <summary>
    ''' Set while a user edit is handled, so the Text writes made by that handler do not start
    ''' another parse.
    ''' </summary>
    Private m_bMessageChangeInProgress_Internal As Boolean
    ''' <summary>
    ''' Set while UpdateValues fills the boxes from the Data setter, so those writes are not treated
    ''' as user edits.
    ''' </summary>
    Private m_bMessageChangeInProgress_External As Boolean

    Public Property Data() As Byte()
        Get
            Return m_Data
        End Get
        Set(ByVal value As Byte())
            ' The array reference is stored as is, and UpdateValues reads indices 0 to 7, so the
            ' value must have at least eight elements.
            m_Data = value
            UpdateValues()
        End Set
    End Property

    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler txtHexByteValue1.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue2.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue3.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue4.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue5.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue6.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue7.TextChanged, AddressOf txtValue_TextChanged
        AddHandler txtHexByteValue8.TextChanged, AddressOf txtValue_TextChanged
    End Sub

    ''' <summary>
    ''' Does not raise DataChanged, because a value set through Data is not a user edit.
    ''' </summary>
    Private Sub UpdateValues()
        m_bMessageChangeInProgress_External = True
        ' X2 gives two uppercase digits, for example 10 becomes "0A" and 255 becomes "FF".
        txtHexByteValue1.Text = m_Data(0).ToString("X2")
        txtHexByteValue2.Text = m_Data(1).ToString("X2")
        txtHexByteValue3.Text = m_Data(2).ToString("X2")
        txtHexByteValue4.Text = m_Data(3).ToString("X2")
        txtHexByteValue5.Text = m_Data(4).ToString("X2")
        txtHexByteValue6.Text = m_Data(5).ToString("X2")
        txtHexByteValue7.Text = m_Data(6).ToString("X2")
        txtHexByteValue8.Text = m_Data(7).ToString("X2")
        ' For bytes below 16 the caret is placed after both digits of the zero-padded text.
        If m_Data(0) < 16 Then
            txtHexByteValue1.SelectionStart = 2
        End If
        If m_Data(1) < 16 Then
            txtHexByteValue2.SelectionStart = 2
        End If
        If m_Data(2) < 16 Then
            txtHexByteValue3.SelectionStart = 2
        End If
        If m_Data(3) < 16 Then
            txtHexByteValue4.SelectionStart = 2
        End If
        If m_Data(4) < 16 Then
            txtHexByteValue5.SelectionStart = 2
        End If
        If m_Data(5) < 16 Then
            txtHexByteValue6.SelectionStart = 2
        End If
        If m_Data(6) < 16 Then
            txtHexByteValue7.SelectionStart = 2
        End If
        If m_Data(7) < 16 Then
            txtHexByteValue8.SelectionStart = 2
        End If
        m_bMessageChangeInProgress_External = False
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Edits that arrive while either flag is set are ignored.
        If (m_bMessageChangeInProgress_Internal = False) AndAlso (m_bMessageChangeInProgress_External = False) Then
            m_bMessageChangeInProgress_Internal = True

            Dim ctl As TextBox = DirectCast(sender, TextBox)
            Dim bUpdated As Boolean = False
            ' Only the edited box is validated. The text is lower-cased so that "0X" prefixes are
            ' removed as well, for example "0x1F" becomes "1f", which is 31. Text such as "G" or
            ' "1FF" fails here.
            If Byte.TryParse(ctl.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier, CultureInfo.CurrentCulture, Nothing) = True Then
                m_Data(0) = Byte.Parse(txtHexByteValue1.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(1) = Byte.Parse(txtHexByteValue2.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(2) = Byte.Parse(txtHexByteValue3.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(3) = Byte.Parse(txtHexByteValue4.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(4) = Byte.Parse(txtHexByteValue5.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(5) = Byte.Parse(txtHexByteValue6.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(6) = Byte.Parse(txtHexByteValue7.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                m_Data(7) = Byte.Parse(txtHexByteValue8.Text.ToLower.Replace("0x", ""), NumberStyles.AllowHexSpecifier)
                bUpdated = True
            End If

            ' Runs whether or not parsing succeeded, so invalid text is replaced by the byte the
            ' box held before, which reverts the edit.
            txtHexByteValue1.Text = m_Data(0).ToString("X2")
            txtHexByteValue2.Text = m_Data(1).ToString("X2")
            txtHexByteValue3.Text = m_Data(2).ToString("X2")
            txtHexByteValue4.Text = m_Data(3).ToString("X2")
            txtHexByteValue5.Text = m_Data(4).ToString("X2")
            txtHexByteValue6.Text = m_Data(5).ToString("X2")
            txtHexByteValue7.Text = m_Data(6).ToString("X2")
            txtHexByteValue8.Text = m_Data(7).ToString("X2")

            If m_Data(0) < 16 Then
                txtHexByteValue1.SelectionStart = 2
            End If
            If m_Data(1) < 16 Then
                txtHexByteValue2.SelectionStart = 2
            End If
            If m_Data(2) < 16 Then
                txtHexByteValue3.SelectionStart = 2
            End If
            If m_Data(3) < 16 Then
                txtHexByteValue4.SelectionStart = 2
            End If
            If m_Data(4) < 16 Then
                txtHexByteValue5.SelectionStart = 2
            End If
            If m_Data(5) < 16 Then
                txtHexByteValue6.SelectionStart = 2
            End If
            If m_Data(6) < 16 Then
                txtHexByteValue7.SelectionStart = 2
            End If
            If m_Data(7) < 16 Then
                txtHexByteValue8.SelectionStart = 2
            End If

            ' Raised only when the edited box parsed, and it passes the control's own array.
            If bUpdated = True Then
                RaiseEvent DataChanged(Me, m_Data)
            End If
        End If
        ' Cleared outside the If, so an ignored event also leaves the flag false.
        m_bMessageChangeInProgress_Internal = False
    End Sub

    ''' <summary>
    ''' Forwards the click with the control as sender and no link details.
    ''' </summary>
    Private Sub llEdit_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llEdit.LinkClicked
        RaiseEvent LinkClicked(Me)
    End Sub
End Class
