' A modal message box that callers open through the shared Show overloads, which build a fresh
' form, set its title, text and icon, grow it until the measured message fits, add the buttons for
' the chosen style and show it over the parent. A button click detaches all four click handlers
' and sets DialogResult, which ends ShowDialog and returns that value from Show. A nonzero key and
' the parent object are stored on the open form, so CloseMessageBox and MessageBoxShown can find
' it through Application.OpenForms. CloseMessageBox ends a matching box with Ignore.
Public Partial Class IxbedorMessageFrm
    Inherits Form

    Public Enum IxbedorMessageFrmStyle
        YESNO
        YESNOCANCEL
        OKONLY
        OKCANCEL
    End Enum

    Public Enum IxbedorMessageIconStyle
        NONE
        [ERROR]
    End Enum

    ''' <summary>
    ''' All four buttons exist for every form, but only those that SetFrmStyle adds to ButtonPanel
    ''' are shown.
    ''' </summary>
    Private m_YesBtn As New Button
    Private m_NoBtn As New Button
    Private m_OKBtn As New Button
    Private m_CancelBtn As New Button

    ''' <summary>
    ''' A key of 0 means the box cannot be found, because both lookups test the key as a Boolean
    ''' before comparing it.
    ''' </summary>
    Private m_Key As Integer = 0
    Private m_CreatedBy As Object

    Public Sub New()
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()
        ' CenterParent takes effect because Show passes the parent as the owner of ShowDialog.
        Me.StartPosition = FormStartPosition.CenterParent

        AddHandler m_YesBtn.Click, AddressOf HandleYes
        AddHandler m_NoBtn.Click, AddressOf HandleNo
        AddHandler m_OKBtn.Click, AddressOf HandleOK
        AddHandler m_CancelBtn.Click, AddressOf HandleCancel

        m_YesBtn.Text = "Yes"
        m_NoBtn.Text = "No"
        m_OKBtn.Text = "OK"
        m_CancelBtn.Text = "Cancel"

    End Sub

    ''' <summary>
    ''' Called by each button handler before it sets DialogResult, so later clicks cannot replace
    ''' the first result.
    ''' </summary>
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

    Public Sub SetFrmStyle(ByVal MessageStyle As IxbedorMessageFrmStyle)

        ' The buttons go into fixed columns of row 0: a single OK goes in column 2, and pairs go
        ' in columns 3 and 4.
        Select Case MessageStyle
            Case IxbedorMessageFrmStyle.YESNO
                ButtonPanel.Controls.Add(m_YesBtn, 3, 0)
                m_YesBtn.Dock = DockStyle.Top
                ButtonPanel.Controls.Add(m_NoBtn, 4, 0)
                m_NoBtn.Dock = DockStyle.Top
            Case IxbedorMessageFrmStyle.OKONLY
                ButtonPanel.Controls.Add(m_OKBtn, 2, 0)
                m_OKBtn.Dock = DockStyle.Top
            Case IxbedorMessageFrmStyle.OKCANCEL
                ButtonPanel.Controls.Add(m_OKBtn, 3, 0)
                m_OKBtn.Dock = DockStyle.Top
                ButtonPanel.Controls.Add(m_CancelBtn, 4, 0)
                m_CancelBtn.Dock = DockStyle.Top
            Case IxbedorMessageFrmStyle.YESNOCANCEL
        End Select

    End Sub

    ''' <summary>
    ''' Delegates with the NONE icon. Any exception is logged and reported as Ignore.
    ''' </summary>
    Public Shared Function Show(ByVal Parent As Form, ByVal Title As String, ByVal Message As String, ByVal Buttons As IxbedorMessageFrmStyle, Optional ByVal MessageKey As Integer = 0) As DialogResult

        Try

            Return Show(Parent, Title, Message, Buttons, IxbedorMessageIconStyle.NONE, MessageKey)

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return DialogResult.Ignore
        End Try

    End Function

    Public Shared Function Show(ByVal Parent As Form, ByVal Title As String, ByVal Message As String, ByVal Buttons As IxbedorMessageFrmStyle, ByVal IconType As IxbedorMessageIconStyle, Optional ByVal MessageKey As Integer = 0) As DialogResult

        Try

            Dim IxbedorMessageBox As New IxbedorMessageFrm
            IxbedorMessageBox.SetTitle(Title)
            IxbedorMessageBox.SetLabel(Message)
            ' NONE selects the plain image, and any other value selects the red one.
            If IconType = IxbedorMessageIconStyle.NONE Then
                IxbedorMessageBox.pictureBox1.Image = My.Resources.IxbedorMessage
            Else
                IxbedorMessageBox.pictureBox1.Image = My.Resources.IxbedorMessageRed
            End If
            Dim g As Graphics = IxbedorMessageBox.CreateGraphics
            Dim measureFont As New Font("Century Gothic", 9)
            ' Passing the label width makes MeasureString wrap the text, so the result is the
            ' height the message needs in the label. For example, if it needs 52 px, the label is
            ' 30 px and the label grows with the form, the form grows three times, to label
            ' heights of 40, 50 and 60.
            Dim stringSize As SizeF = g.MeasureString(Message,
                                                      measureFont, IxbedorMessageBox.label1.Size.Width)
            measureFont.Dispose()

            Do While stringSize.Height > IxbedorMessageBox.label1.Height

                Dim previousHeight As Integer = IxbedorMessageBox.Height
                IxbedorMessageBox.Height += 10
                ' If the form's height is clamped, it stops changing, and this exit keeps the loop
                ' from running forever.
                If IxbedorMessageBox.Height = previousHeight Then Exit Do

            Loop
            'Dispose the graphics object if you are done
            'with measuring strings.
            g.Dispose()
            IxbedorMessageBox.SetFrmStyle(Buttons)
            ' The key and parent are set before ShowDialog, so lookups can see them while the box
            ' is open.
            IxbedorMessageBox.m_Key = MessageKey
            IxbedorMessageBox.m_CreatedBy = Parent
            Dim result As DialogResult = IxbedorMessageBox.ShowDialog(Parent)
            ' The result is saved first, and the image and form are disposed only after the modal
            ' loop returns.
            IxbedorMessageBox.pictureBox1.Image.Dispose()
            IxbedorMessageBox.Dispose()
            Return result

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return DialogResult.Ignore
        End Try

    End Function

    ''' <summary>
    ''' Matches the parent by reference and then the key. It closes only the first match, by setting
    ''' DialogResult on the modal form, and returns False if none matches.
    ''' </summary>
    Public Shared Function CloseMessageBox(ByVal MessageKey As Integer, ByVal Parent As Object) As Boolean

        For Each iForm As Form In Application.OpenForms
            If TypeOf iForm Is IxbedorMessageFrm Then
                If Parent Is CType(iForm, IxbedorMessageFrm).CreatedBy Then
                    ' When an Integer is used as a condition, a nonzero value counts as True, so a
                    ' key of 0 never matches here.
                    If CType(iForm, IxbedorMessageFrm).MessageKey Then
                        If CType(iForm, IxbedorMessageFrm).MessageKey = MessageKey Then
                            iForm.DialogResult = DialogResult.Ignore
                            Return True
                        End If
                    End If
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Unlike CloseMessageBox, this ignores which parent opened the box.
    ''' </summary>
    Public Shared Function MessageBoxShown(ByVal MessageKey As Integer) As Boolean

        For Each iForm As Form In Application.OpenForms
            If TypeOf iForm Is IxbedorMessageFrm Then
                If CType(iForm, IxbedorMessageFrm).MessageKey Then
                    If CType(iForm, IxbedorMessageFrm).MessageKey = MessageKey Then
                        Return True
                    End If
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Setting DialogResult on a form shown with ShowDialog closes it and becomes the return value
    ''' of Show.
    ''' </summary>
    Private Sub HandleOK(ByVal sender As Object, ByVal e As EventArgs)

        UnHook()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub HandleYes(ByVal sender As Object, ByVal e As EventArgs)

        UnHook()
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub HandleNo(ByVal sender As Object, ByVal e As EventArgs)

        UnHook()
        Me.DialogResult = System.Windows.Forms.DialogResult.No
    End Sub

    Private Sub HandleCancel(ByVal sender As Object, ByVal e As EventArgs)

        UnHook()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Public ReadOnly Property MessageKey As Integer
        Get
            Return m_Key
        End Get
    End Property

    ''' <summary>
    ''' Compared by reference in CloseMessageBox, so callers must pass the same object they gave to
    ''' Show.
    ''' </summary>
    Public ReadOnly Property CreatedBy As Object
        Get
            Return m_CreatedBy
        End Get
    End Property

End Class
