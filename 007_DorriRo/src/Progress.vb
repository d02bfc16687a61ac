' Shows progress in two ways. The Progress form stores a maximum, a label and a value, and copies
' each one straight to neroBar1 or StatusLbl as it is set. MyPB is a ProgressBar whose native
' handle is created with visual styles switched off. ToolStripPB places a MyPB in a tool strip and
' passes Value, Maximum and ForeColor through to it.
Imports JCS.Components

Public Class Progress

    Private m_SetMax As Integer
    Private m_SetLabel As String
    Private m_SetValue As Integer

    Public Property SetMax() As Integer
        Get
            Return m_SetMax
        End Get
        Set(ByVal Value As Integer)
            ' Each getter returns the stored field, not a value read back from the control, so it
            ' reports the last value assigned.
            m_SetMax = Value
            neroBar1.MaxValue = Value
        End Set
    End Property

    Public Property SetLabel() As String
        Get
            Return m_SetLabel
        End Get
        Set(ByVal Value As String)
            m_SetLabel = Value
            StatusLbl.Text = Value
        End Set
    End Property

    Public Property SetValue() As Integer
        Get
            Return m_SetValue
        End Get
        Set(ByVal value As Integer)
            m_SetValue = value
            neroBar1.Value = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class

Public Class MyPB
    Inherits ProgressBar

    Protected Overrides Sub CreateHandle()
        If Application.RenderWithVisualStyles Then
            ' Application.VisualStyleState applies to the whole process, so it is saved here and
            ' restored after MyBase.CreateHandle; only this native control is created without
            ' visual styles.
            Dim PrevStyleState = Application.VisualStyleState

            Application.VisualStyleState =
               VisualStyles.VisualStyleState.NoneEnabled
            MyBase.CreateHandle()
            Application.VisualStyleState = PrevStyleState
        Else
            MyBase.CreateHandle()
        End If
    End Sub

End Class


Public Class ToolStripPB
    Inherits ToolStripControlHost

    Public Sub New()
        ' The hosted control must be a MyPB, because PB casts Me.Control to that type with
        ' DirectCast.
        MyBase.New(New MyPB)
    End Sub

    Public ReadOnly Property PB As MyPB
        Get
            Return DirectCast(Me.Control, MyPB)
        End Get
    End Property

    Public Property Value() As Integer
        Get
            Return PB.Value
        End Get
        Set(ByVal Value As Integer)
            ' ProgressBar.Value throws ArgumentOutOfRangeException for values outside
            ' Minimum..Maximum, so set Maximum before Value.
            PB.Value = Value
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return PB.Maximum
        End Get
        Set(ByVal Value As Integer)
            PB.Maximum = Value
        End Set
    End Property

    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return PB.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            PB.ForeColor = Value
        End Set
    End Property

End Class
