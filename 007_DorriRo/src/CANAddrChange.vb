' Backs a dialog for editing a CAN message's identifier, extended-ID flag, message name and node
' name. The caller sets the Old* properties and the names, which fill both the old and new boxes.
' Edits to the new ID box and its checkbox flow back into NewID and NewExtId through the change
' handlers. On OK the new ID is parsed as hex and bounded to 11 or 29 bits, and a changed node
' name prompts whether ChangeAllNodeNames should be set before the dialog returns OK.
Imports Microsoft.VisualBasic
Public Class CANAddrChange
    ' This is a form that will display the current ID of the selected message
    ' allow the use to change it and set the extended ID flag
    Dim m_OldID As UInt32
    Dim m_NewID As UInt32
    Dim m_OldExtID As Boolean
    Dim m_NewExtId As Boolean
    Dim m_MessageName As String
    Dim m_NodeName As String
    ''' <summary>
    ''' Only written when OK finds an edited node name, so otherwise it keeps its previous value,
    ''' False by default.
    ''' </summary>
    Dim m_ChangeAllNodeNames As Boolean

    Property OldID() As UInt32
        Get
            Return m_OldID
        End Get
        Set(ByVal value As UInt32)
            ' Formatting reads m_OldExtID, so OldExtID should be set first; for &H123, X3 gives
            ' 0x123 and X8 gives 0x00000123.
            m_OldID = value
            If m_OldExtID Then
                OldIdTxt.Text = "0x" & value.ToString("X8")
                ' Writing NewIDTxt raises its TextChanged handler, which parses the text back into
                ' NewID, so the new ID starts equal to the old one.
                NewIDTxt.Text = OldIdTxt.Text
            Else
                OldIdTxt.Text = "0x" & value.ToString("X3")
                NewIDTxt.Text = OldIdTxt.Text
            End If
        End Set
    End Property

    Property NewID() As UInt32
        Get
            Return m_NewID
        End Get
        Set(ByVal value As UInt32)
            m_NewID = value
        End Set
    End Property

    Property OldExtID() As Boolean
        Get
            Return m_OldExtID
        End Get
        Set(ByVal value As Boolean)
            m_OldExtID = value
            OldExtIdChk.Checked = value
            ' When this changes the checkbox state it raises NewExtIDChkCheckedChanged, which
            ' copies the flag into NewExtId and reformats the new ID box.
            NewExtIDChk.Checked = value
            If value Then
                OldIdTxt.Text = "0x" & OldID.ToString("X8")
            Else
                OldIdTxt.Text = "0x" & OldID.ToString("X3")
            End If
        End Set
    End Property

    Property NewExtId() As Boolean
        Get
            Return m_NewExtId
        End Get
        Set(ByVal value As Boolean)
            m_NewExtId = value
            If value Then
                ' Rewriting the box re-enters NewIDTxtTextChanged, which parses the same value
                ' back into NewID.
                NewIDTxt.Text = "0x" & NewID.ToString("X8")
            Else
                NewIDTxt.Text = "0x" & NewID.ToString("X3")
            End If
        End Set
    End Property

    Property MessageName() As String
        Get
            Return m_MessageName
        End Get
        Set(ByVal value As String)
            m_MessageName = value
            txtMessageName.Text = value
        End Set
    End Property

    Property NodeName() As String
        Get
            Return m_NodeName
        End Get
        Set(ByVal value As String)
            m_NodeName = value
            txtMessageNodeName.Text = value
        End Set
    End Property

    Property ChangeAllNodeNames() As Boolean
        Get
            Return m_ChangeAllNodeNames
        End Get
        Set(ByVal value As Boolean)
            m_ChangeAllNodeNames = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        NewIDTxt.Focus()
    End Sub

    Public Sub CancelCmdClick(sender As System.Object, e As System.EventArgs) Handles CancelCmd.Click

    End Sub

    Public Sub OKCmdClick(sender As System.Object, e As System.EventArgs) Handles OKCmd.Click
        ' Check that the value entered is valid
        Dim tout As UInteger
        ' HexNumber parsing does not accept a 0x prefix, hence the Replace; the bound is 0x7FF for
        ' an 11-bit standard ID and 0x1FFFFFFF for a 29-bit extended one, so 0x800 fails unless
        ' NewExtId is set.
        If UInt32.TryParse(NewIDTxt.Text.Replace("0x", ""), Globalization.NumberStyles.HexNumber, Nothing, tout) AndAlso tout <= If(NewExtId, &H1FFFFFFFUI, &H7FFUI) Then
            Dim OldNodeName As String = NodeName
            NodeName = txtMessageNodeName.Text
            MessageName = txtMessageName.Text
            NewID = tout
            ' The old name is captured before copying the box, so only an edited node name asks
            ' the question; any answer other than Yes or No leaves ChangeAllNodeNames unchanged.
            If NodeName <> OldNodeName Then
                Dim Answer As DialogResult = IxbedorMessageFrm.Show(Me, "Node Name Change", String.Format("Do you want to change the node name of all other messages from {0} to {1}", OldNodeName, NodeName), IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, 0)
                If Answer = Windows.Forms.DialogResult.Yes Then
                    ChangeAllNodeNames = True
                ElseIf Answer = Windows.Forms.DialogResult.No Then
                    ChangeAllNodeNames = False
                End If
            End If
            ' On the invalid branch DialogResult stays unset, so the dialog remains open for
            ' correction.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            IxbedorMessageFrm.Show(Me, "Invalid ID", "Please enter a valid CAN ID in hexadecimal format", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
        End If

    End Sub

    Public Sub NewExtIDChkCheckedChanged(sender As System.Object, e As System.EventArgs) Handles NewExtIDChk.CheckedChanged
        NewExtId = NewExtIDChk.Checked
    End Sub

    Public Sub NewIDTxtTextChanged(sender As System.Object, e As System.EventArgs) Handles NewIDTxt.TextChanged
        ' An empty box or a lone "0x" prefix is skipped so that clearing it shows no error, and
        ' NewID keeps its last value.
        If NewIDTxt.Text = "" OrElse NewIDTxt.Text = "0x" Then
        Else
            Dim tout As UInteger
            ' No range check here; 0x800 with the standard flag is accepted into NewID and only
            ' rejected on OK.
            If UInt32.TryParse(NewIDTxt.Text.Replace("0x", ""), Globalization.NumberStyles.HexNumber, Nothing, tout) Then
                NewID = tout
            Else
                IxbedorMessageFrm.Show(Me, "Invalid ID", "Please enter a valid CAN ID in hexadecimal format", IxbedorMessageFrm.IxbedorMessageFrmStyle.OKONLY, IxbedorMessageFrm.IxbedorMessageIconStyle.ERROR, 0)
            End If
        End If
    End Sub
End Class
