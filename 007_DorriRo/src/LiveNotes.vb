Namespace Global.LiveNotes

    ''' <summary>
    ''' A note on a dashboard tab: a text box with scroll bars. TabForm saves a control by its full
    ''' type name, LiveNotes.LiveNotes, and the public properties declared here, and restores it
    ''' through the String ones, so Location and Dimensions are text as on SimpleTxtCtrl.
    ''' </summary>
    Public Class LiveNotes
        Inherits UserControl

        Private NotesTxt As New TextBox

        Public Sub New()
            NotesTxt.Multiline = True
            NotesTxt.AcceptsReturn = True
            NotesTxt.AcceptsTab = True
            NotesTxt.ScrollBars = ScrollBars.Both
            NotesTxt.WordWrap = False
            NotesTxt.Dock = DockStyle.Fill
            Controls.Add(NotesTxt)
        End Sub

        ''' <summary>
        ''' Mono gives a docked multi-line TextBox a single line's height when its handle is made
        ''' after the note was sized, so the note's height is handed on again here.
        ''' </summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            NotesTxt.Height = ClientSize.Height
        End Sub

        Public Property Notes() As String
            Get
                Return NotesTxt.Text
            End Get
            Set(ByVal value As String)
                NotesTxt.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Reads "x,y" as TabForm writes it for a new note, or the "{X=10,Y=20}" of Point.ToString
        ''' that is saved and read back.
        ''' </summary>
        Public Shadows Property Location() As String
            Get
                Return MyBase.Location.ToString
            End Get
            Set(ByVal value As String)
                Dim values() As String = value.Replace("{", "").Replace("}", "").Replace("X=", "").Replace("Y=", "").Split(","c)
                MyBase.Location = New Point(Integer.Parse(values(0)), Integer.Parse(values(1)))
            End Set
        End Property

        ''' <summary>
        ''' The size as Size.ToString gives it, e.g. "{Width=160, Height=60}".
        ''' </summary>
        Public Property Dimensions() As String
            Get
                Return Me.Size.ToString
            End Get
            Set(ByVal value As String)
                Dim values() As String = value.Replace("{", "").Replace("}", "").Replace("Width=", "").Replace("Height=", "").Split(","c)
                Me.Size = New Size(Integer.Parse(values(0)), Integer.Parse(values(1)))
            End Set
        End Property

    End Class

End Namespace
