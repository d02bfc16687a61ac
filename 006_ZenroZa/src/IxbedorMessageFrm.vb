''' <summary>
''' A modal dialog that shows a title, a message and an icon above a chosen set of buttons, and
''' returns the button pressed as a DialogResult. The shared Show builds the form, grows it to fit
''' the measured message and places the buttons through SetFrmStyle. It then records the key and
''' parent and blocks in ShowDialog. While the dialog is open, MessageBoxShown and CloseMessageBox
''' find it through Application.OpenForms by its nonzero key, so other code can detect or dismiss
''' it. Each button handler detaches all handlers and sets DialogResult, which ends ShowDialog.
''' </summary>
Public Class IxbedorMessageFrm

    Public Enum IxbedorMessageFrmStyle
        YESNO = 0
        YESNOCANCEL = 1
        OKONLY = 2
        OKCANCEL = 3
    End Enum

    Public Enum IxbedorMessageIconStyle
        NONE = 0
        [ERROR] = 1
    End Enum

    ''' <summary>
    ''' Zero means the dialog has no key, and the lookup functions then never match it.
    ''' </summary>
    Private m_Key As Integer = 0
    ''' <summary>
    ''' This holds the parent given to Show, and CloseMessageBox compares it by reference.
    ''' </summary>
    Private m_CreatedBy As Object

    Public ReadOnly Property MessageKey() As Integer
        Get
            Return Me.m_Key
        End Get
    End Property

    Public ReadOnly Property CreatedBy() As Object
        Get
            Return m_CreatedBy
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

        ' CenterParent takes effect because Show passes Parent to ShowDialog.
        Me.StartPosition = FormStartPosition.CenterParent

        ' UnHook removes these handlers on the first click, so a later click before the form
        ' closes changes nothing.
        AddHandler m_YesBtn.Click, AddressOf HandleYes
        AddHandler m_NoBtn.Click, AddressOf HandleNo
        AddHandler m_OKBtn.Click, AddressOf HandleOK
        AddHandler m_CancelBtn.Click, AddressOf HandleCancel


        m_YesBtn.Text = "Yes"
        m_NoBtn.Text = "No"
        m_OKBtn.Text = "OK"
        m_CancelBtn.Text = "Cancel"

    End Sub

    Private Sub UnHook()
        RemoveHandler m_YesBtn.Click, AddressOf HandleYes
        RemoveHandler m_NoBtn.Click, AddressOf HandleNo
        RemoveHandler m_OKBtn.Click, AddressOf HandleOK
        RemoveHandler m_CancelBtn.Click, AddressOf HandleCancel
    End Sub

    Public Sub SetLabel(ByVal LabelMsg As String)
        label1.Text = LabelMsg
    End Sub

    Public Sub SetTitle(ByVal TitleMsg As String)
        Me.Text = TitleMsg
    End Sub

    ''' <summary>
    ''' Only the buttons for the chosen style are added to ButtonPanel, in row 0. Pairs use columns
    ''' 3 and 4, and OK alone uses column 2.
    ''' </summary>
    Public Sub SetFrmStyle(ByVal MessageStyle As IxbedorMessageFrmStyle)
        Select Case (MessageStyle)
            Case IxbedorMessageFrmStyle.YESNO
                Me.ButtonPanel.Controls.Add(m_YesBtn, 3, 0)
                Me.m_YesBtn.Dock = DockStyle.Top
                Me.ButtonPanel.Controls.Add(m_NoBtn, 4, 0)
                Me.m_NoBtn.Dock = DockStyle.Top

            Case IxbedorMessageFrmStyle.OKONLY
                Me.ButtonPanel.Controls.Add(m_OKBtn, 2, 0)
                Me.m_OKBtn.Dock = DockStyle.Top

            Case IxbedorMessageFrmStyle.YESNOCANCEL
            Case IxbedorMessageFrmStyle.OKCANCEL
                Me.ButtonPanel.Controls.Add(m_OKBtn, 3, 0)
                Me.m_OKBtn.Dock = DockStyle.Top
                Me.ButtonPanel.Controls.Add(m_CancelBtn, 4, 0)
                Me.m_CancelBtn.Dock = DockStyle.Top

        End Select
    End Sub

    ''' <summary>
    ''' This delegates with no icon. If an exception escapes, it is logged and Ignore is returned.
    ''' </summary>
    Public Shared Function Show(ByVal Parent As System.Windows.Forms.Form, ByVal Title As String, ByVal Message As String, ByVal Buttons As IxbedorMessageFrmStyle, Optional ByVal MessageKey As Integer = 0) As DialogResult
        Try
            Return IxbedorMessageFrm.Show(Parent, Title, Message, Buttons, IxbedorMessageIconStyle.NONE, MessageKey)
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
        Return DialogResult.Ignore
    End Function

    Public Shared Function Show(ByVal Parent As System.Windows.Forms.Form, ByVal Title As String, ByVal Message As String, ByVal Buttons As IxbedorMessageFrmStyle, ByVal IconType As IxbedorMessageIconStyle, Optional ByVal MessageKey As Integer = 0) As DialogResult
        Try
            Dim frm As New IxbedorMessageFrm()
            frm.SetTitle(Title)
            frm.SetLabel(Message)
            ' NONE selects the default image, and any other style selects the red image.
            If (IconType = IxbedorMessageIconStyle.NONE) Then
                frm.pictureBox1.Image = My.Resources.IxbedorMessage
            Else
                frm.pictureBox1.Image = My.Resources.IxbedorMessageRed
            End If
            ' The message is measured in Century Gothic 9, wrapped at the label's width. The loop
            ' then grows the form 10 pixels at a time while the text is taller than the label, so
            ' the label's height must follow the form's.
            Dim GraphicsValue As Graphics = frm.CreateGraphics()
            Dim MeasuredTextSize As SizeF = GraphicsValue.MeasureString(Message, New Font("Century Gothic", 9), frm.label1.Size.Width)
            While MeasuredTextSize.Height > frm.label1.Height
                frm.Height += 10
            End While
            GraphicsValue.Dispose()

            frm.SetFrmStyle(Buttons)
            ' Key and parent are stored before ShowDialog blocks, so the lookups can find this
            ' form while it is modal.
            frm.m_Key = MessageKey
            frm.m_CreatedBy = Parent
            Return frm.ShowDialog(Parent)
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
        ' A failure anywhere in building or showing the dialog is logged and ends here with
        ' Ignore.
        Return DialogResult.Ignore
    End Function

    ''' <summary>
    ''' Only the first open dialog whose CreatedBy is this same Parent object and whose key is
    ''' nonzero and equal is closed. It gets DialogResult Ignore, so its Show call returns Ignore.
    ''' For example, Show(F, ..., MessageKey:=5) is closed by CloseMessageBox(5, F), but
    ''' CloseMessageBox(5, G) returns False.
    ''' </summary>
    Public Shared Function CloseMessageBox(ByVal MessageKey As Integer, ByVal Parent As Object) As Boolean
        For Each frm As Form In System.Windows.Forms.Application.OpenForms
            If TypeOf frm Is IxbedorMessageFrm Then
                If (Parent Is DirectCast(frm, IxbedorMessageFrm).CreatedBy) Then
                    If (((DirectCast(frm, IxbedorMessageFrm).MessageKey <> 0) AndAlso (DirectCast(frm, IxbedorMessageFrm).MessageKey = MessageKey))) Then
                        frm.DialogResult = DialogResult.Ignore
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unlike CloseMessageBox, this ignores the parent. Any open dialog with this nonzero key
    ''' counts, and a key of 0 always gives False.
    ''' </summary>
    Public Shared Function MessageBoxShown(ByVal MessageKey As Integer) As Boolean
        For Each frm As Form In System.Windows.Forms.Application.OpenForms
            If TypeOf frm Is IxbedorMessageFrm Then
                If (((DirectCast(frm, IxbedorMessageFrm).MessageKey <> 0) AndAlso (DirectCast(frm, IxbedorMessageFrm).MessageKey = MessageKey))) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Each handler detaches the handlers before setting DialogResult; assigning the result closes
    ''' the modal form.
    ''' </summary>
    Private Sub HandleOK(ByVal sender As Object, ByVal e As System.EventArgs)
        UnHook()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub HandleYes(ByVal sender As Object, ByVal e As System.EventArgs)
        UnHook()
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub HandleNo(ByVal sender As Object, ByVal e As System.EventArgs)
        UnHook()
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

    Private Sub HandleCancel(ByVal sender As Object, ByVal e As System.EventArgs)
        UnHook()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

End Class
