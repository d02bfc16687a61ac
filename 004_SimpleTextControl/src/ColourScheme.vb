' Holds one instance's set of colours and a font for gauge and text controls, exposing each as a
' read-write property that a property grid groups and describes through the System.ComponentModel
' attributes.
Imports System.ComponentModel

Public Class ColourScheme

    ''' <summary>
    ''' Each backing field's initializer is the default a new instance starts with, and the
    ''' properties only read and write these fields.
    ''' </summary>
    Private m_ErrorColour As Color = Color.Red
    Private m_DialColour As Color = Color.Yellow
    ''' <summary>
    ''' Every instance builds its own Font, but the getter returns this same object, so callers
    ''' holding it share it with the scheme.
    ''' </summary>
    Private m_Font As Font = New Font("Century Gothic", 10, FontStyle.Regular)
    ''' <summary>
    ''' With no initializer this stays Color.Empty until BackColour is set, unlike the other
    ''' colours, which start with named colours.
    ''' </summary>
    Private m_BackColour As Color
    Private m_FontColour As Color = Color.Black
    Private m_BarColour1 As Color = Color.Green
    Private m_BarColour2 As Color = Color.Red
    Private m_PeakColour As Color = Color.Black

    ''' <summary>
    ''' Category groups the property under a heading in a property grid, and Description supplies
    ''' the help text shown when the property is selected.
    ''' </summary>
    <CategoryAttribute("Global Settings"),
    DescriptionAttribute("Sets the error colour for all controls")>
    Public Property ErrorColour As Color
        Get
            Return m_ErrorColour
        End Get
        Set(value As Color)
            ' Setters store the value without validation or change events, so nothing is redrawn
            ' by this class when a colour changes.
            m_ErrorColour = value
        End Set
    End Property

    <CategoryAttribute("Dial Gauge Settings"),
    DescriptionAttribute("Sets the display colour for the dial gauge")>
    Public Property DialColour As Color
        Get
            Return m_DialColour
        End Get
        Set(value As Color)
            m_DialColour = value
        End Set
    End Property

    <CategoryAttribute("Global Settings"),
    DescriptionAttribute("Sets the font for all controls")>
    Public Property Font As Font
        Get
            Return m_Font
        End Get
        Set(value As Font)
            m_Font = value
        End Set
    End Property

    <CategoryAttribute("Global Settings"),
    DescriptionAttribute("Sets the back colour for all controls")>
    Public Property BackColour As Color
        Get
            Return m_BackColour
        End Get
        Set(value As Color)
            m_BackColour = value
        End Set
    End Property

    <CategoryAttribute("Global Settings"),
    DescriptionAttribute("Sets the font colour for all controls")>
    Public Property FontColour As Color
        Get
            Return m_FontColour
        End Get
        Set(value As Color)
            m_FontColour = value
        End Set
    End Property

    <CategoryAttribute("Bar Gauge Settings"),
    DescriptionAttribute("Sets the first colour for the bar graph display")>
    Public Property BarColour1 As Color
        Get
            Return m_BarColour1
        End Get
        Set(value As Color)
            m_BarColour1 = value
        End Set
    End Property

    ''' <summary>
    ''' The bar pair starts as green for the first colour and red for the second.
    ''' </summary>
    <CategoryAttribute("Bar Gauge Settings"),
    DescriptionAttribute("Sets the first colour for the bar graph display")>
    Public Property BarColour2 As Color
        Get
            Return m_BarColour2
        End Get
        Set(value As Color)
            m_BarColour2 = value
        End Set
    End Property

    <CategoryAttribute("Dial Gauge Settings"),
    DescriptionAttribute("Sets the peak colour for the dial gauge")>
    Public Property PeakColour As Color
        Get
            Return m_PeakColour
        End Get
        Set(value As Color)
            ' Values are kept per instance, so changing one scheme never alters another.
            m_PeakColour = value
        End Set
    End Property

End Class
