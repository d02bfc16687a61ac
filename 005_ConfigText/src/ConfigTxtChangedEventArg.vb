''' <summary>
''' Generic event to be used by pDashConfig, getting a value and its name
''' </summary>
Public Class InterpChangedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Kind of interpolation the event describes; STD unless a constructor supplies one.
    ''' </summary>
    Enum InterpType_t
        STD
        GEAR_MAP
        MAP_2D
    End Enum

    Private m_Value(,) As String

    Private m_ParamName As String

    Private m_Numeric As Integer

    Private m_InterpType As InterpType_t = InterpType_t.STD

    ''' <summary>
    ''' Constructors come in pairs, one taking a string table and one taking an integer, each with
    ''' an optional type. The table forms leave Numeric at 0, and the integer forms leave Value as
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal InValues(,) As String, ByVal InParamName As String)
        m_Value = InValues
        m_ParamName = InParamName
    End Sub

    Public Sub New(ByVal InValues(,) As String, ByVal InParamName As String, ByVal InterpType As InterpType_t)
        m_Value = InValues
        m_ParamName = InParamName
        m_InterpType = InterpType
    End Sub

    Public Sub New(ByVal InValue As Integer, ByVal InParamName As String)
        m_Numeric = InValue
        m_ParamName = InParamName
    End Sub

    Public Sub New(ByVal InValue As Integer, ByVal InParamName As String, ByVal InterpType As InterpType_t)
        m_Numeric = InValue
        m_ParamName = InParamName
        m_InterpType = InterpType
    End Sub

    Public ReadOnly Property Value() As String(,)
        Get
            Return m_Value
        End Get
    End Property

    Public ReadOnly Property ParamName() As String
        Get
            Return m_ParamName
        End Get
    End Property

    Public ReadOnly Property Numeric() As Integer
        Get
            Return m_Numeric
        End Get
    End Property

    Public ReadOnly Property InterpType() As InterpType_t
        Get
            Return m_InterpType
        End Get
    End Property
End Class

''' <summary>
''' Payload for ConfigTxt's DataChanged event: the parameter name plus a value that is the text, the
''' selected index, the comma-joined cells, or "0"/"1" depending on the display mode.
''' </summary>
Public Class CfgTxtChangedEventArgs
    Inherits EventArgs

    Private m_Value As String

    Private m_ParamName As String

    Public Sub New(ByVal InValue As String, ByVal InParamName As String)
        m_Value = InValue
        m_ParamName = InParamName
    End Sub

    Public ReadOnly Property Value() As String
        Get
            Return m_Value
        End Get
    End Property

    Public ReadOnly Property ParamName() As String
        Get
            Return m_ParamName
        End Get
    End Property
End Class
