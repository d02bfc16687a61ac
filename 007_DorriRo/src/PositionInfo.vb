Namespace Global.PositionInfo

    ''' <summary>
    ''' The strip above DataView's lanes: the bar spans the loaded trace from Minimum to Maximum,
    ''' and the band marks the X range the lanes show now, from BandMin to BandMax; those two values
    ''' are written at the left and right ends.
    ''' </summary>
    Public Class PositionInfo
        Inherits Control

        Private m_Minimum As Double
        Private m_Maximum As Double = 1000.0
        Private m_BandMin As Double
        Private m_BandMax As Double = 1000.0
        Private m_BarColour As Color = Color.DarkGray
        Private m_BandColour As Color = Color.SteelBlue

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Minimum() As Double
            Get
                Return m_Minimum
            End Get
            Set(ByVal value As Double)
                m_Minimum = value
                Invalidate()
            End Set
        End Property

        Public Property Maximum() As Double
            Get
                Return m_Maximum
            End Get
            Set(ByVal value As Double)
                m_Maximum = value
                Invalidate()
            End Set
        End Property

        Public Property BandMin() As Double
            Get
                Return m_BandMin
            End Get
            Set(ByVal value As Double)
                m_BandMin = value
                Invalidate()
            End Set
        End Property

        Public Property BandMax() As Double
            Get
                Return m_BandMax
            End Get
            Set(ByVal value As Double)
                m_BandMax = value
                Invalidate()
            End Set
        End Property

        Public Property BarColour() As Color
            Get
                Return m_BarColour
            End Get
            Set(ByVal value As Color)
                m_BarColour = value
                Invalidate()
            End Set
        End Property

        Public Property BandColour() As Color
            Get
                Return m_BandColour
            End Get
            Set(ByVal value As Color)
                m_BandColour = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The X pixel of a value on the bar, kept inside the control. For example, with Minimum 0,
        ''' Maximum 100 and a 200 pixel wide bar, 25 is at pixel 50.
        ''' </summary>
        Private Function ToPixel(ByVal value As Double) As Integer
            If m_Maximum <= m_Minimum Then Return 0
            Return CInt(Math.Max(0, Math.Min(Width, (value - m_Minimum) / (m_Maximum - m_Minimum) * Width)))
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(m_BarColour)
            Dim x1 As Integer = ToPixel(Math.Min(m_BandMin, m_BandMax))
            Dim x2 As Integer = ToPixel(Math.Max(m_BandMin, m_BandMax))
            Using b As New SolidBrush(m_BandColour)
                ' A band narrower than a pixel is still drawn one pixel wide.
                e.Graphics.FillRectangle(b, x1, 0, Math.Max(1, x2 - x1), Height)
            End Using
            TextRenderer.DrawText(e.Graphics, m_BandMin.ToString("0.###"), Font, New Rectangle(0, 0, Width \ 2, Height), ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            TextRenderer.DrawText(e.Graphics, m_BandMax.ToString("0.###"), Font, New Rectangle(Width \ 2, 0, Width - Width \ 2, Height), ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            MyBase.OnPaint(e)
        End Sub

    End Class

End Namespace
