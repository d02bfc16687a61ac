Namespace Global.CANBitMap

    ''' <summary>
    ''' The bit map on CANMessageDescribe: the eight data bytes of a frame as rows of bits 7 to 0,
    ''' with the bits of the signal (StartBit, Length) in HighlightColour and those of its
    ''' multiplexer field (MUXStartBit, MUXLength) in MultiplexColour. Bits are counted as CalnoLin's
    ''' CANParameter decodes them: little endian from bit 0 of byte 0 upwards, big endian from bit
    ''' 7 of byte 0 downwards. Bytes past DLC are greyed; with no Data the grid is empty.
    ''' </summary>
    Public Class CANBitDisplay
        Inherits Control

        Private m_Data As Byte()
        Private m_DLC As Integer
        Private m_StartBit As Integer
        Private m_Length As Integer
        Private m_BigEndian As Boolean
        Private m_MUXEnable As Boolean
        Private m_MUXStartBit As Integer
        Private m_MUXLength As Integer
        Private m_MUXValue As Integer
        Private m_HighlightColour As Color = Color.SkyBlue
        Private m_MultiplexColour As Color = Color.SteelBlue

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Data() As Byte()
            Get
                Return m_Data
            End Get
            Set(ByVal value As Byte())
                m_Data = value
                Invalidate()
            End Set
        End Property

        Public Property DLC() As Integer
            Get
                Return m_DLC
            End Get
            Set(ByVal value As Integer)
                m_DLC = value
                Invalidate()
            End Set
        End Property

        Public Property StartBit() As Integer
            Get
                Return m_StartBit
            End Get
            Set(ByVal value As Integer)
                m_StartBit = value
                Invalidate()
            End Set
        End Property

        Public Property Length() As Integer
            Get
                Return m_Length
            End Get
            Set(ByVal value As Integer)
                m_Length = value
                Invalidate()
            End Set
        End Property

        Public Property BigEndian() As Boolean
            Get
                Return m_BigEndian
            End Get
            Set(ByVal value As Boolean)
                m_BigEndian = value
                Invalidate()
            End Set
        End Property

        Public Property MUXEnable() As Boolean
            Get
                Return m_MUXEnable
            End Get
            Set(ByVal value As Boolean)
                m_MUXEnable = value
                Invalidate()
            End Set
        End Property

        Public Property MUXStartBit() As Integer
            Get
                Return m_MUXStartBit
            End Get
            Set(ByVal value As Integer)
                m_MUXStartBit = value
                Invalidate()
            End Set
        End Property

        Public Property MUXLength() As Integer
            Get
                Return m_MUXLength
            End Get
            Set(ByVal value As Integer)
                m_MUXLength = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The multiplexer value at which the frame carries the signal.
        ''' </summary>
        Public Property MUXValue() As Integer
            Get
                Return m_MUXValue
            End Get
            Set(ByVal value As Integer)
                m_MUXValue = value
                Invalidate()
            End Set
        End Property

        Public Property HighlightColour() As Color
            Get
                Return m_HighlightColour
            End Get
            Set(ByVal value As Color)
                m_HighlightColour = value
                Invalidate()
            End Set
        End Property

        Public Property MultiplexColour() As Color
            Get
                Return m_MultiplexColour
            End Get
            Set(ByVal value As Color)
                m_MultiplexColour = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The field bit number of bit Bit (7 = most significant) of byte Row. For example, bit 0 of
        ''' byte 1 is field bit 8 little endian and 15 big endian.
        ''' </summary>
        Private Function FieldBit(ByVal Row As Integer, ByVal Bit As Integer) As Integer
            If m_BigEndian Then Return Row * 8 + 7 - Bit
            Return Row * 8 + Bit
        End Function

        ''' <summary>
        ''' The value of Len bits from field bit Start, read as CANParameter reads it: big endian
        ''' with Start as its most significant bit, little endian with Start as its least.
        ''' </summary>
        Private Function FieldValue(ByVal Start As Integer, ByVal Len As Integer) As ULong
            Dim value As ULong = 0
            For i As Integer = 0 To Len - 1
                Dim pos As Integer = If(m_BigEndian, Start + i, Start + Len - 1 - i)
                Dim row As Integer = pos \ 8
                Dim bit As Integer = If(m_BigEndian, 7 - pos Mod 8, pos Mod 8)
                value <<= 1
                If pos >= 0 AndAlso row < m_Data.Length AndAlso ((m_Data(row) >> bit) And 1) <> 0 Then value = value Or 1UL
            Next
            Return value
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            ' One label column and eight bit columns; a header row, eight byte rows and a footer.
            Dim cellW As Integer = Width \ 9
            Dim cellH As Integer = Height \ 10
            Dim centre As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter
            For bit As Integer = 7 To 0 Step -1
                TextRenderer.DrawText(g, bit.ToString, Font, New Rectangle((8 - bit) * cellW, 0, cellW, cellH), ForeColor, centre)
            Next
            Using highlight As New SolidBrush(m_HighlightColour), mux As New SolidBrush(m_MultiplexColour), unused As New SolidBrush(SystemColors.ControlDark)
                For row As Integer = 0 To 7
                    TextRenderer.DrawText(g, "B" & row.ToString, Font, New Rectangle(0, (row + 1) * cellH, cellW, cellH), ForeColor, centre)
                    For bit As Integer = 7 To 0 Step -1
                        Dim cell As New Rectangle((8 - bit) * cellW, (row + 1) * cellH, cellW, cellH)
                        Dim pos As Integer = FieldBit(row, bit)
                        Dim inFrame As Boolean = m_Data IsNot Nothing AndAlso row < Math.Min(m_DLC, m_Data.Length)
                        If m_Data IsNot Nothing AndAlso Not inFrame Then
                            g.FillRectangle(unused, cell)
                        ElseIf pos >= m_StartBit AndAlso pos < m_StartBit + m_Length Then
                            g.FillRectangle(highlight, cell)
                        ElseIf m_MUXEnable AndAlso pos >= m_MUXStartBit AndAlso pos < m_MUXStartBit + m_MUXLength Then
                            g.FillRectangle(mux, cell)
                        End If
                        g.DrawRectangle(SystemPens.ControlDarkDark, cell)
                        If inFrame Then
                            TextRenderer.DrawText(g, ((m_Data(row) >> bit) And 1).ToString, Font, cell, ForeColor, centre)
                        End If
                    Next
                Next
            End Using
            ' The footer gives the signal's raw value and, when multiplexed, the multiplexer value
            ' in the frame beside the one the signal needs.
            If m_Data IsNot Nothing Then
                Dim footer As String = "Raw " & FieldValue(m_StartBit, m_Length).ToString
                If m_MUXEnable Then footer &= "   MUX " & FieldValue(m_MUXStartBit, m_MUXLength).ToString & " (signal at " & m_MUXValue.ToString & ")"
                TextRenderer.DrawText(g, footer, Font, New Rectangle(0, 9 * cellH, Width, cellH), ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
            MyBase.OnPaint(e)
        End Sub

    End Class

End Namespace
