''' <summary>
''' Holds one named chart series: its ZedGraph points, line colour, a live value, and a Y range that
''' is either computed from the points or set by hand. CalculateScale fills the computed range, and
''' Min and Max report it while AutoScale is on. Assigning either Min or Max switches AutoScale off,
''' so both getters then return the stored manual values.
''' </summary>
Public Class DataViewType
	Private m_Points As New ZedGraph.PointPairList
	<System.ComponentModel.Browsable(False)> _
	Public Property Points() As ZedGraph.PointPairList
		Get
			Return m_Points
		End Get
		Set(ByVal value As ZedGraph.PointPairList)
			m_Points = value
		End Set
	End Property

	Private m_Name As String
	<System.ComponentModel.Browsable(False)> _
	Public ReadOnly Property Name() As String
		Get
			Return m_Name
		End Get
	End Property
	Private m_LineColor As Drawing.Color
	Public Property LineColor() As Drawing.Color
		Get
			Return m_LineColor
		End Get
		Set(ByVal value As Drawing.Color)
			m_LineColor = value
		End Set
	End Property

	Private m_Min, m_Max As Double
    Private m_AutoScale As Boolean = True
    Private m_LiveValue As Double = 0.0
	Private m_AutoMin, m_AutoMax As Double
	Private m_calcOnce As Boolean
    ''' <summary>
    ''' Setting Min or Max turns AutoScale off as a side effect, so both getters then read the
    ''' manual fields.
    ''' </summary>
    Public Property Min() As Double
        Get
            If AutoScale Then
                Return m_AutoMin
            Else
                Return m_Min
            End If
        End Get
        Set(value As Double)
            m_Min = value
            AutoScale = False
        End Set
    End Property
    Public Property Max() As Double
        Get
            If AutoScale Then
                Return m_AutoMax
            Else
                Return m_Max
            End If
        End Get
        Set(value As Double)
            m_Max = value
            AutoScale = False
        End Set
    End Property
    Public Property AutoScale() As Boolean
        Get
            Return m_AutoScale
        End Get
        Set(value As Boolean)
            m_AutoScale = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
	Public Property LiveValue() As Double
		Get
			Return m_LiveValue
		End Get
        Set(value As Double)
            m_LiveValue = value
        End Set
	End Property

    Public Sub New(Name As String)
        m_Name = Name
    End Sub
    ''' <summary>
    ''' Works only on the first call because m_calcOnce latches, so points added later never move
    ''' the range. It also copies the result into the manual fields, so turning AutoScale off keeps
    ''' the computed range until Min or Max is assigned. With no points the loop never runs, and the
    ''' range stays at Double.MaxValue to Double.MinValue.
    ''' </summary>
    Public Sub CalculateScale()
        If Not m_calcOnce Then
            Dim minVal As Double = Double.MaxValue
            Dim maxVal As Double = Double.MinValue
            For Each item As ZedGraph.PointPair In Me.Points
                If item.Y < minVal Then minVal = item.Y
                If item.Y > maxVal Then maxVal = item.Y
            Next
            ' A flat series widens to a one-unit range: if every Y is 3, Min becomes 3 and Max
            ' becomes 4.
            If minVal = maxVal Then maxVal = minVal + 1
            m_AutoMin = minVal
            m_Min = minVal
            m_AutoMax = maxVal
            m_Max = maxVal
            m_calcOnce = True
        End If
    End Sub

    Public Sub RandomColor()
        Dim alpha As Integer = 255
        Dim red, blue, green As Integer
        Const diff As Integer = 50
        ' Each channel comes out 0 to 254. A draw is repeated while all three channels lie within
        ' 50 of 169, so at least one channel always ends 50 or more away from it.
        Do
            red = Int(Rnd() * 255)
            green = Int(Rnd() * 255)
            blue = Int(Rnd() * 255)
        Loop While Math.Abs(red - 169) < diff AndAlso _
         Math.Abs(green - 169) < diff AndAlso
         Math.Abs(blue - 169) < diff

        Me.LineColor = Color.FromArgb(alpha, red, green, blue)
    End Sub

End Class
