' Draws an editable grid of numeric text cells on a user control and handles the user's work on
' it. The user selects cells by mouse or arrow keys, types a replacement value, interpolates
' linearly across a selection, scales or offsets it from menu text boxes, copies and pastes the
' whole grid, and views a line chart. Cell text lives in the shared Values array indexed (column,
' row), while a parallel grid of InterpBox objects holds each cell's position, highlight and edit
' state. Handlers change highlights or Values, call Invalidate to repaint, and raise DataChanged
' with the updated array. Assigning xDimension and yDimension sizes the control and builds the box
' grid that every handler indexes.
Imports System.Windows.Forms.DataVisualization.Charting
''' <summary>
''' A table whose yDimension is above 2 is treated as full 2D. Row 0 and column 0 hold axis values,
''' the top-left cell stays blank and body cells start at (1, 1). Any other table is 1D, whose row 0
''' and row 1 the chart reads as x and y for each column.
''' </summary>
Public Class InterpTable
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    ''' <summary>
    ''' Cached by the yDimension setter and set nowhere else; paint, selection, interpolation, copy
    ''' and the menu all read it to choose between the 1D and 2D rules.
    ''' </summary>
    Private m_IsFull2D As Boolean = False
    ''' <summary>
    ''' Pixel size of one cell. FullSize overwrites both values, and CheckBoxes, the size formulas
    ''' and label placement all multiply by them, so a change only takes effect in layout once
    ''' xDimension or yDimension is assigned again.
    ''' </summary>
    Private m_BoxWidth As Integer = 38
    Private m_BoxHeight As Integer = 15
    Private m_xDimension As Integer
    Private m_yDimension As Integer
    ''' <summary>
    ''' Cell text indexed (column, row). It may be Nothing or smaller than the box grid; paint then
    ''' shows "NA" for the missing cells. The Values setter and paste replace the whole array.
    ''' </summary>
    Private m_Values(,) As String
    ''' <summary>
    ''' Numeric format strings passed to Double.ToString whenever computed values are written back;
    ''' which of the three applies depends on the cell's row and column in each method.
    ''' </summary>
    Private m_xFormat As String
    Private m_zFormat As String
    Private m_yFormat As String
    Private m_CtlName As String
    Private m_XLabel As String
    Private m_YLabel As String
    ''' <summary>
    ''' Only decides which context menu items are shown when the menu opens.
    ''' </summary>
    Private m_AllowMenu As Boolean
    ''' <summary>
    ''' When True, row 0 cannot be selected by click, drag or the Up arrow, and the keyboard anchor
    ''' starts at (0, 1). Edits from typing and interpolation then report GEAR_MAP.
    ''' </summary>
    Private m_FixedTopAxis As Boolean
    ''' <summary>
    ''' When True, columns 1 and 2 of a 2D table, or columns 0 and 1 of a 1D table, are drawn
    ''' disabled and cannot be selected with the mouse.
    ''' </summary>
    Private m_ProtectFirst2 As Boolean
    ''' <summary>
    ''' When True, the last column is drawn disabled and cannot be selected with the mouse.
    ''' </summary>
    Private m_ProtectTop As Boolean
    Private m_NoHighlightTop As Boolean = True
    ''' <summary>
    ''' Chooses the layout. In the full layout the grid sits at x 0 below a 20-pixel strip. In the
    ''' compact layout the grid is shifted 100 pixels right, leaving a left margin for the name and
    ''' Y label.
    ''' </summary>
    Private m_FullSize As Boolean
    Private m_Enabled As Boolean

    ''' <summary>
    ''' One InterpBox per cell, with the same (column, row) indexing as m_Values; CheckBoxes builds
    ''' it from the two dimensions.
    ''' </summary>
    Private m_Boxes(,) As InterpBox
    ''' <summary>
    ''' Where the last press landed; MouseMove uses it as the fixed corner of a drag selection.
    ''' </summary>
    Private m_MouseDownPoint As Point
    Private m_MouseDown As Boolean = False
    ''' <summary>
    ''' While m_isEdit is True, paint shows m_EditTxt in every highlighted box in place of its
    ''' value. The text only reaches m_Values when Enter accepts it.
    ''' </summary>
    Private m_isEdit As Boolean = False
    Private m_EditTxt As String = ""

#End Region

#Region "Properties"

    Public ReadOnly Property IsFull2D() As Boolean
        Get
            Return m_IsFull2D
        End Get
    End Property

    ''' <summary>
    ''' Plain storage with no repaint; the layout only picks it up when a dimension setter or
    ''' FullSize runs.
    ''' </summary>
    Public Property BoxWidth() As Integer
        Get
            Return m_BoxWidth
        End Get
        Set(ByVal value As Integer)
            m_BoxWidth = value
        End Set
    End Property

    Public Property BoxHeight() As Integer
        Get
            Return m_BoxHeight
        End Get
        Set(ByVal value As Integer)
            m_BoxHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Number of columns; assigning it resizes the control's width and rebuilds the boxes, so
    ''' BoxWidth and FullSize should already hold their final values.
    ''' </summary>
    Public Property xDimension() As Integer
        Get
            Return m_xDimension
        End Get
        Set(ByVal value As Integer)
            m_xDimension = value
            ' Width is columns times BoxWidth plus 41 in the full layout, or plus 141 in the
            ' compact one, where 100 of the extra pixels is the label margin. For example, 8
            ' columns of 35 pixels in compact mode give 8 * 35 + 141 = 421.
            If FullSize = True Then
                If Me.Width <> xDimension * BoxWidth + 41 Then
                    Me.Width = xDimension * BoxWidth + 41
                End If
            Else
                If Me.Width <> xDimension * BoxWidth + 141 Then
                    Me.Width = xDimension * BoxWidth + 141
                End If
            End If

            ' Runs after the new count is stored, because CheckBoxes sizes the grid from
            ' xDimension; while yDimension is still 0 the grid has no rows.
            CheckBoxes()
            Invalidate()
        End Set
    End Property

    Public Property yDimension() As Integer
        Get
            Return m_yDimension
        End Get
        Set(ByVal value As Integer)
            ' A count above 2 rows marks the table full 2D, so a 2-row table is still 1D, with x
            ' values in row 0 and y values in row 1.
            m_yDimension = value

            '
            ' Caches 2D Interp Table status for quick reference
            '
            If m_yDimension > 2 Then
                m_IsFull2D = True
            Else
                m_IsFull2D = False
            End If

            CheckBoxes()
            ' Height is rows times BoxHeight plus 21 in the full layout (the 20-pixel name strip
            ' plus 1), or plus 4 in compact. For example, 2 rows of 18 pixels in compact mode give
            ' 2 * 18 + 4 = 40.
            If FullSize = True Then
                If Me.Height <> yDimension * BoxHeight + 21 Then
                    Me.Height = yDimension * BoxHeight + 21
                End If
            Else
                If Me.Height <> yDimension * BoxHeight + 4 Then
                    Me.Height = yDimension * BoxHeight + 4
                End If
            End If

            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Hidden from designer serialization, so the Windows Forms designer writes no code for the
    ''' array and it has to be assigned at run time. The setter keeps the array reference it is
    ''' given, so edits made by the control change that same array.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Values() As String(,)
        Get
            Return m_Values
        End Get
        Set(ByVal value As String(,))
            m_Values = value
            Invalidate()
        End Set
    End Property


    Public Property xFormat() As String
        Get
            Return m_xFormat
        End Get
        Set(ByVal value As String)
            m_xFormat = value
        End Set
    End Property

    Public Property zFormat() As String
        Get
            Return m_zFormat
        End Get
        Set(ByVal value As String)
            m_zFormat = value
        End Set
    End Property

    Public Property yFormat() As String
        Get
            Return m_yFormat
        End Get
        Set(ByVal value As String)
            m_yFormat = value
            ' The four decimal-place menu items act as one radio group: all are unchecked, then
            ' the one matching F0 to F3 in any letter case is checked. Any other format leaves
            ' none checked. The value must not be Nothing, since ToUpper is called on it.
            decimalPlacesToolStripMenuItem.Checked = False
            decimalPlaceToolStripMenuItem.Checked = False
            decimalPlacesToolStripMenuItem1.Checked = False
            decimalPlacesToolStripMenuItem2.Checked = False
            Select Case m_yFormat.ToUpper
                Case "F0"
                    decimalPlacesToolStripMenuItem.Checked = True
                Case "F1"
                    decimalPlaceToolStripMenuItem.Checked = True
                Case "F2"
                    decimalPlacesToolStripMenuItem1.Checked = True
                Case "F3"
                    decimalPlacesToolStripMenuItem2.Checked = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Drawn at the top left on every paint and used as the chart title and as the name carried by
    ''' every event.
    ''' </summary>
    Public Property CtlName() As String
        Get
            Return m_CtlName
        End Get
        Set(ByVal value As String)
            m_CtlName = value
            Invalidate()
        End Set
    End Property

    Public Property XLabel() As String
        Get
            Return m_XLabel
        End Get
        Set(ByVal value As String)
            m_XLabel = value
            Invalidate()
        End Set
    End Property

    Public Property YLabel() As String
        Get
            Return m_YLabel
        End Get
        Set(ByVal value As String)
            m_YLabel = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Read only by CtxMenuOpening.
    ''' </summary>
    Public Property AllowMenu() As Boolean
        Get
            Return m_AllowMenu
        End Get
        Set(ByVal value As Boolean)
            m_AllowMenu = value
        End Set
    End Property

    Public Property FixedTopAxis() As Boolean
        Get
            Return m_FixedTopAxis
        End Get
        Set(ByVal value As Boolean)
            m_FixedTopAxis = value
        End Set
    End Property

    Public Property ProtectFirst2() As Boolean
        Get
            Return m_ProtectFirst2
        End Get
        Set(ByVal value As Boolean)
            m_ProtectFirst2 = value
        End Set
    End Property

    Public Property ProtectTop() As Boolean
        Get
            Return m_ProtectTop
        End Get
        Set(ByVal value As Boolean)
            m_ProtectTop = value
        End Set
    End Property

    Public Property NoHighlightTop() As Boolean
        Get
            Return m_NoHighlightTop
        End Get
        Set(ByVal value As Boolean)
            m_NoHighlightTop = value
        End Set
    End Property
    Public Property FullSize() As Boolean
        Get
            Return m_FullSize
        End Get
        Set(ByVal value As Boolean)
            ' The full layout uses 35 by 25 pixel cells and the compact layout 35 by 18, replacing
            ' whatever BoxWidth and BoxHeight held before.
            If value = True Then
                BoxHeight = 25
                BoxWidth = 35
            Else
                BoxHeight = 18
                BoxWidth = 35
            End If
            ' m_FullSize must be stored before the self-assignments below, because the dimension
            ' setters read FullSize to choose their size formula. Assigning each dimension to
            ' itself just reruns its setter, so width, height and box positions follow the new
            ' cell size.
            m_FullSize = value
            yDimension = yDimension
            xDimension = xDimension
            CheckBoxes()
            Me.Invalidate()

        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property

#End Region

#Region "Custom Events"
    ''' <summary>
    ''' Carries the whole Values array, the control name and a table type: GEAR_MAP when
    ''' FixedTopAxis is set, else MAP_2D for a full 2D table, else STD. Menu gain, offset and paste
    ''' always send STD.
    ''' </summary>
    Public Event DataChanged(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
    ''' <summary>
    ''' Raised only from the decimal-place menu items and carries the chosen number of places.
    ''' </summary>
    Public Event DPsChanged(ByVal sender As Object, ByVal e As InterpChangedEventArgs)
#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' When it rebuilds, every cell gets a fresh InterpBox, so highlight and edit state do not
    ''' survive. The full layout places cell (i, j) at (i * BoxWidth, j * BoxHeight + 20) and the
    ''' compact layout at (i * BoxWidth + 100, j * BoxHeight). For example, compact 35 by 18 cells
    ''' put (2, 1) at (170, 18).
    ''' </summary>
    Private Sub CheckBoxes()
        Dim i As Integer
        Dim j As Integer

        If Not (m_Boxes Is Nothing) Then
            If (m_Boxes.GetUpperBound(0) <> xDimension) _
                Or (m_Boxes.GetUpperBound(1) <> yDimension) Then

                ' ReDim without Preserve throws away the old boxes, and each new one gets the
                ' current BoxWidth by BoxHeight size.
                ReDim m_Boxes(xDimension - 1, yDimension - 1)
                For i = 0 To xDimension - 1
                    For j = 0 To yDimension - 1
                        m_Boxes(i, j) = New InterpBox
                        If FullSize = True Then
                            m_Boxes(i, j).Position = New Point(i * BoxWidth, (j * BoxHeight) + 20)
                        Else
                            m_Boxes(i, j).Position = New Point((i * BoxWidth) + 100, j * BoxHeight)
                        End If
                        m_Boxes(i, j).Size = New Size(BoxWidth, BoxHeight)
                    Next
                Next

                Exit Sub

            End If
        Else
            ' First call: the grid does not exist yet, so it is built the same way as a rebuild.
            ReDim m_Boxes(xDimension - 1, yDimension - 1)
            For i = 0 To xDimension - 1
                For j = 0 To yDimension - 1
                    m_Boxes(i, j) = New InterpBox
                    If FullSize = True Then
                        m_Boxes(i, j).Position = New Point(i * BoxWidth, (j * BoxHeight) + 20)
                    Else
                        m_Boxes(i, j).Position = New Point((i * BoxWidth) + 100, j * BoxHeight)
                    End If
                    m_Boxes(i, j).Size = New Size(BoxWidth, BoxHeight)
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Works in two passes over the grid: the first copies display text into each box, and the
    ''' second draws each box enabled or disabled under the protection flags.
    ''' </summary>
    Private Sub PaintBoxes(ByVal g As Graphics)
        Dim Size As SizeF
        Dim i As Integer
        Dim j As Integer
        Dim TextSize As Integer = 9
        Dim MinTxtSZ As Integer

        If Not (m_Boxes Is Nothing) Then
            For i = 0 To xDimension - 1
                For j = 0 To yDimension - 1
                    ' In a full 2D table, cell (0, 0) is neither given text nor drawn, so the
                    ' top-left corner stays blank.
                    If IsFull2D = True And i = 0 And j = 0 Then
                        'Top Left Corner Empty
                        Continue For
                    End If

                    ' The text source is chosen in order. It is "NA" when there is no array or the
                    ' cell lies outside it. Otherwise it is the edit buffer for a highlighted box
                    ' while editing, and else the stored value.
                    If m_Values Is Nothing Then
                        'No Values for this interptable
                        m_Boxes(i, j).Text = "NA"
                    Else
                        If i > m_Values.GetUpperBound(0) Or j > m_Values.GetUpperBound(1) Then
                            'There is no cell at the specified point, must be un-used
                            m_Boxes(i, j).Text = "NA"
                        ElseIf (m_isEdit = True) AndAlso (m_Boxes(i, j).Highlighted = True) Then
                            m_Boxes(i, j).Text = m_EditTxt
                        Else
                            m_Boxes(i, j).Text = m_Values(i, j)

                        End If
                        MinTxtSZ = 9
                        Do
                            MinTxtSZ = MinTxtSZ - 1
                            Size = g.MeasureString(m_Boxes(i, j).Text, New Font("Century Gothic", MinTxtSZ))
                        Loop While Size.Width > (BoxWidth - 4) AndAlso Size.Height > (BoxHeight - 10)
                        If TextSize > MinTxtSZ Then
                            TextSize = MinTxtSZ
                        End If
                    End If
                Next
            Next

            For i = 0 To xDimension - 1
                For j = 0 To yDimension - 1
                    If IsFull2D = True And i = 0 And j = 0 Then
                        'Top Left Corner Empty
                        Continue For
                    End If

                    ' Every box is drawn with an 8-point font. A box's own TextSize starts at 0,
                    ' which Font does not accept, so this must be set before DrawInterpBox or
                    ' DrawInterpBoxDisabled runs.
                    m_Boxes(i, j).TextSize = 8
                    ' A box is drawn disabled when ProtectTop is set and it is in the last column.
                    ' It is also disabled when ProtectFirst2 is set and it is in columns 1 to 2 of
                    ' a 2D table or 0 to 1 of a 1D one. MouseDown and MouseMove repeat these tests
                    ' to keep such boxes unhighlighted. For example, a 6-column 2D table with both
                    ' flags set leaves columns 0, 3 and 4 editable.
                    If m_ProtectTop = True Then
                        If i < xDimension - 1 Then
                            If m_ProtectFirst2 = True Then
                                If Me.IsFull2D = True Then
                                    If i = 0 Or i >= 3 Then
                                        m_Boxes(i, j).DrawInterpBox(g)
                                    Else
                                        m_Boxes(i, j).DrawInterpBoxDisabled(g)
                                    End If
                                Else
                                    If i >= 2 Then
                                        m_Boxes(i, j).DrawInterpBox(g)
                                    Else
                                        m_Boxes(i, j).DrawInterpBoxDisabled(g)
                                    End If
                                End If
                            Else
                                m_Boxes(i, j).DrawInterpBox(g)
                            End If
                        Else
                            m_Boxes(i, j).DrawInterpBoxDisabled(g)
                        End If
                    Else
                        If m_ProtectFirst2 = True Then
                            If Me.IsFull2D = True Then
                                If i = 0 Or i >= 3 Then
                                    m_Boxes(i, j).DrawInterpBox(g)
                                Else
                                    m_Boxes(i, j).DrawInterpBoxDisabled(g)
                                End If
                            Else
                                If i >= 2 Then
                                    m_Boxes(i, j).DrawInterpBox(g)
                                Else
                                    m_Boxes(i, j).DrawInterpBoxDisabled(g)
                                End If
                            End If
                        Else
                            m_Boxes(i, j).DrawInterpBox(g)
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    Private Sub PaintLabels(ByVal g As Graphics)


        Dim Size As SizeF = g.MeasureString(XLabel, New Font("Century Gothic", 10))
        ' The full layout puts XLabel right of the grid beside the first row (rows start at y 20),
        ' and YLabel beside the second row, at the far left for 2D tables. The compact layout puts
        ' XLabel right of the grid at the top.
        If FullSize = True Then
            g.DrawString(XLabel, New Font("Century Gothic", 8), New SolidBrush(Color.Black), xDimension * BoxWidth + 5, 21)
            Size = g.MeasureString(YLabel, New Font("Century Gothic", 10))
            If Me.m_IsFull2D = True Then
                g.DrawString(YLabel, New Font("Century Gothic", 8), New SolidBrush(Color.Black), 2, BoxHeight + 21)
            Else
                g.DrawString(YLabel, New Font("Century Gothic", 8), New SolidBrush(Color.Black), (xDimension * BoxWidth) + 5, BoxHeight + 21)
            End If
        Else

            g.DrawString(XLabel, New Font("Century Gothic", 8), New SolidBrush(Color.Black), xDimension * BoxWidth + 105, 0)
            Size = g.MeasureString(YLabel, New Font("Century Gothic", 10))
            If Me.m_IsFull2D = True Then
                ' The 2D YLabel is right-aligned against x = 105 in the left margin. It is
                ' measured at 10 points but drawn at 8, so the text ends a little short of 105.
                g.DrawString(YLabel, New Font("Century Gothic", 8), New SolidBrush(Color.Black), 105 - Size.Width, BoxHeight)
            Else
                g.DrawString(YLabel, New Font("Century Gothic", 8), New SolidBrush(Color.Black), (xDimension * BoxWidth) + 105, BoxHeight)
            End If
        End If

    End Sub
#End Region

#Region "Form Handlers"
    Public Sub InterpTablePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics

        ' Nothing is drawn while either dimension is 0, which also keeps PaintBoxes off an empty
        ' grid.
        If (xDimension = 0 Or yDimension = 0) Then Exit Sub

        g = e.Graphics
        ' The name goes first at (2, 2), in the top strip of the full layout or the left margin of
        ' the compact one; boxes and labels are drawn after it.
        g.DrawString(m_CtlName, New Font("Century Gothic", 8), New SolidBrush(Color.Black), 2, 2)
        PaintBoxes(g)
        PaintLabels(g)

    End Sub

    Public Sub InterpTableMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim i As Integer
        Dim j As Integer

        ' The point is stored before the right-button exit, so a right click leaves the highlight
        ' and any edit in place for the context menu to act on.
        m_MouseDownPoint = e.Location
        If (e.Button = MouseButtons.Right) Then Exit Sub

        m_MouseDown = True

        ' TableClearEdit only resets boxes that are still highlighted, so it must run before the
        ' loop below drops every highlight.
        If m_isEdit = True Then
            TableClearEdit()
        End If
        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                m_Boxes(i, j).Highlighted = False
            Next
        Next

        'Logic to only highlight editable boxes
        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                ' Only the box under the press can become highlighted. HitTest uses strict bounds,
                ' so a press exactly on a grid line selects nothing.
                If m_Boxes(i, j).HitTest(m_MouseDownPoint) Then
                    If m_ProtectTop = True Then
                        If i < xDimension - 1 Then
                            If m_ProtectFirst2 = True Then
                                If Me.IsFull2D = True Then
                                    If i = 0 Or i >= 3 Then
                                        m_Boxes(i, j).Highlighted = True
                                    Else
                                        m_Boxes(i, j).Highlighted = False
                                    End If
                                Else
                                    If i >= 2 Then
                                        m_Boxes(i, j).Highlighted = True
                                    Else
                                        m_Boxes(i, j).Highlighted = False
                                    End If
                                End If
                            Else
                                m_Boxes(i, j).Highlighted = True
                            End If
                        Else
                            m_Boxes(i, j).Highlighted = False
                        End If
                    Else
                        If m_ProtectFirst2 = True Then
                            If Me.IsFull2D = True Then
                                If i = 0 Or i >= 3 Then
                                    m_Boxes(i, j).Highlighted = True
                                Else
                                    m_Boxes(i, j).Highlighted = False
                                End If
                            Else
                                If i >= 2 Then
                                    m_Boxes(i, j).Highlighted = True
                                Else
                                    m_Boxes(i, j).Highlighted = False
                                End If
                            End If
                        Else
                            m_Boxes(i, j).Highlighted = True
                        End If
                    End If

                    ' Applied after the protection rules, so FixedTopAxis keeps row 0 unselected
                    ' whatever the other flags allow.
                    If m_FixedTopAxis = True AndAlso j = 0 Then m_Boxes(i, j).Highlighted = False
                Else
                    m_Boxes(i, j).Highlighted = False
                End If
            Next
        Next

        ' Editing ends here but m_EditTxt is kept; the next typed digit replaces it, because
        ' m_isEdit is now False.
        m_isEdit = False
        Invalidate()

    End Sub

    Public Sub InterpTableMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Stops MouseMove from extending the selection; the highlight it built stays.
        m_MouseDown = False
    End Sub

    Public Sub InterpTableMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim i As Integer
        Dim j As Integer

        Dim MinX As Integer
        Dim MinY As Integer
        Dim MaxX As Integer
        Dim MaxY As Integer

        Dim UpperLeft As Point
        Dim LowerRight As Point

        If m_MouseDown = False Then Exit Sub

        ' The two corners are normalized per axis so the drag works in any direction. For example,
        ' dragging from inside box (3, 4) back to inside box (1, 2) gives MinX 1, MinY 2, MaxX 3
        ' and MaxY 4, and highlights that 3 by 3 block minus protected columns.
        MinX = 16
        MaxX = 0
        MinY = 16
        MaxY = 0
        If m_MouseDownPoint.X < e.Location.X Then
            UpperLeft.X = m_MouseDownPoint.X
            LowerRight.X = e.Location.X
        Else
            UpperLeft.X = e.Location.X
            LowerRight.X = m_MouseDownPoint.X
        End If
        If m_MouseDownPoint.Y < e.Location.Y Then
            UpperLeft.Y = m_MouseDownPoint.Y
            LowerRight.Y = e.Location.Y
        Else
            UpperLeft.Y = e.Location.Y
            LowerRight.Y = m_MouseDownPoint.Y
        End If

        'Get rid of Highlight
        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                m_Boxes(i, j).Highlighted = False
            Next
        Next


        ' With FixedTopAxis set, a corner landing in row 0 is ignored, so the selection bounds
        ' never come from row 0.
        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If (m_Boxes(i, j).HitTest(UpperLeft) = True) Then
                    If m_FixedTopAxis = False OrElse j <> 0 Then
                        If (i < MinX) Then MinX = i
                        If (j < MinY) Then MinY = j
                    End If
                End If
            Next
        Next

        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If (m_FixedTopAxis = False) OrElse (j <> 0) Then
                    If (m_Boxes(i, j).HitTest(LowerRight) = True) Then
                        If (i > MaxX) Then MaxX = i
                        If (j > MaxY) Then MaxY = j
                    End If
                End If
            Next
        Next

        ' The rectangle is filled under the same protection rules as PaintBoxes and MouseDown, so
        ' protected columns inside the drag stay unhighlighted.
        For i = MinX To MaxX
            For j = MinY To MaxY
                If m_ProtectTop = True Then
                    If i < xDimension - 1 Then
                        If m_ProtectFirst2 = True Then
                            If Me.IsFull2D = True Then
                                If i = 0 Or i >= 3 Then
                                    m_Boxes(i, j).Highlighted = True
                                Else
                                    m_Boxes(i, j).Highlighted = False
                                End If
                            Else
                                If i >= 2 Then
                                    m_Boxes(i, j).Highlighted = True
                                Else
                                    m_Boxes(i, j).Highlighted = False
                                End If
                            End If
                        Else
                            m_Boxes(i, j).Highlighted = True
                        End If
                    Else
                        m_Boxes(i, j).Highlighted = False
                    End If
                Else
                    If m_ProtectFirst2 = True Then
                        If Me.IsFull2D = True Then
                            If i = 0 Or i >= 3 Then
                                m_Boxes(i, j).Highlighted = True
                            Else
                                m_Boxes(i, j).Highlighted = False
                            End If
                        Else
                            If i >= 2 Then
                                m_Boxes(i, j).Highlighted = True
                            Else
                                m_Boxes(i, j).Highlighted = False
                            End If
                        End If
                    Else
                        m_Boxes(i, j).Highlighted = True
                    End If
                End If
            Next
        Next
        Invalidate()

    End Sub

    Public Sub InterpTableKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim Counter As Integer
        Dim ValueCount As Integer = 0
        Dim LineCount As Integer = 0
        Dim HoriLine As Boolean = False
        Dim VertLine As Boolean = False
        Dim LineFound As Boolean
        Dim LineType As InterpChangedEventArgs.InterpType_t = InterpChangedEventArgs.InterpType_t.STD
        If e.KeyChar = "i"c OrElse e.KeyChar = "I"c Then
            'Interpolate

            'Determine new value line type
            If m_IsFull2D = True Then
                'Vertical Line
                For i = 1 To yDimension - 1
                    ' A highlighted column-0 box below the corner marks a y-axis line, and a
                    ' highlighted row-0 box right of the corner marks an x-axis line.
                    If m_Boxes(0, i).Highlighted = True Then
                        VertLine = True
                        Exit For
                    End If
                Next
                'Horizontal Line
                For j = 1 To xDimension - 1
                    If m_Boxes(j, 0).Highlighted = True Then
                        HoriLine = True
                        Exit For
                    End If
                Next

                'Check for a multiline, rectangular entry
                Counter = 0
                ' ValueCount becomes the number of rows with at least one highlighted body cell,
                ' and LineCount the largest number of highlighted body cells in any one row. For a
                ' block 2 columns wide over rows 1 to 3 they are 3 and 2.
                For i = 1 To yDimension - 1
                    LineFound = False
                    For j = 1 To xDimension - 1
                        If m_Boxes(j, i).Highlighted = True Then
                            'Try to enforce one line entry
                            If LineFound = False Then
                                ValueCount += 1
                                LineFound = True
                            End If
                            Counter += 1
                        End If
                    Next
                    'Count the highlighted boxes for this line
                    If Counter > LineCount Then
                        LineCount = Counter
                    End If
                    Counter = 0
                Next
                'Check that only 1 line has been changed
                If VertLine = True And LineCount > 1 Then
                    ' A y-axis interpolation refuses a selection with more than one body cell in
                    ' any row. The beep is the only feedback, and nothing changes.
                    Beep()
                    Exit Sub
                End If

                ' The y-axis case is checked first, so it wins when both axis lines hold
                ' highlights. Column 0 is filled from row 1 down with yFormat, DataChanged is
                ' raised, and body cells are left as they were.
                If VertLine = True Then
                    'Vertical Lerp
                    VertLineLerp(Values, 0, m_yFormat)
                    LineType = InterpChangedEventArgs.InterpType_t.STD
                    If m_FixedTopAxis = True Then
                        LineType = InterpChangedEventArgs.InterpType_t.GEAR_MAP
                    Else
                        If m_IsFull2D = True Then
                            LineType = InterpChangedEventArgs.InterpType_t.MAP_2D
                        End If
                    End If
                    OnInterpChanged(New InterpChangedEventArgs(m_Values, CtlName, LineType))
                    Exit Sub
                End If
                'Check that only 1 line has been changed
                If HoriLine = True And ValueCount > 1 Then
                    ' For the x-axis case, the body highlight may cover at most one row.
                    Beep()
                    Exit Sub
                End If

                ' Row 0 is filled from column 0 across with xFormat.
                If HoriLine = True Then
                    'Horizontal Lerp
                    HorizLineLerp(Values, 0, m_xFormat)
                    LineType = InterpChangedEventArgs.InterpType_t.STD
                    If m_FixedTopAxis = True Then
                        LineType = InterpChangedEventArgs.InterpType_t.GEAR_MAP
                    Else
                        If m_IsFull2D = True Then
                            LineType = InterpChangedEventArgs.InterpType_t.MAP_2D
                        End If
                    End If
                    OnInterpChanged(New InterpChangedEventArgs(m_Values, CtlName, LineType))
                    Exit Sub
                End If

            End If

            ' A 2D body selection is filled by its bounding box over the highlighted body cells.
            If m_IsFull2D = True Then
                Dim xMin As Integer = Integer.MaxValue
                Dim xMax As Integer = 0
                Dim yMin As Integer = Integer.MaxValue
                Dim yMax As Integer = 0

                For j = 1 To yDimension - 1
                    For i = 1 To xDimension - 1
                        If m_Boxes(i, j).Highlighted = True Then
                            If (xMin > i) Then xMin = i
                            If (xMax < i) Then xMax = i
                            If (yMin > j) Then yMin = j
                            If (yMax < j) Then yMax = j
                        End If
                    Next
                Next

                ' xMin stays above xMax only when no body cell is highlighted. Otherwise the left
                ' and right edge columns are filled first, then each row across, so the row passes
                ' use the new edge values. With corners (2, 3) = 0, (4, 3) = 20, (2, 5) = 10 and
                ' (4, 5) = 30 of a fully highlighted block, column 2 becomes 0, 5, 10, column 4
                ' becomes 20, 25, 30, and row 4 becomes 5, 15, 25.
                If xMin <= xMax Then
                    VertLineLerp(Values, xMin, m_zFormat)
                    VertLineLerp(Values, xMax, m_zFormat)

                    For j = yMin To yMax
                        HorizLineLerp(Values, j, m_zFormat)
                    Next
                End If

            Else
                'Existing Horizontal Line Types
                Dim VL As Double = Double.MaxValue
                Dim VH As Double = 0
                Dim IH As Integer = 0
                Dim IL As Integer = 16
                Dim SV As Double
                Dim Chg As Double
                Dim Counter2 As Integer
                ' The end values are parsed from each box's displayed Text, which paint filled
                ' from m_Values, so every highlighted cell must hold a number. Row 1 is written
                ' with yFormat and every other row with xFormat.
                For j = 0 To yDimension - 1
                    For i = 0 To xDimension - 1
                        If m_Boxes(i, j).Highlighted = True Then
                            SV = Double.Parse(m_Boxes(i, j).Text)
                            If IL >= i Then
                                IL = i
                                VL = SV
                            End If
                            IH = i
                            VH = SV
                        End If
                    Next

                    If IH <> IL Then
                        ' With ends of 10 at column 2 and 40 at column 5, Chg = (40 - 10) / 3 =
                        ' 10, so highlighted cells 2 to 5 become 10, 20, 30, 40.
                        Chg = (VH - VL) / (IH - IL)
                        Counter2 = 0


                        For Counter = IL To IH
                            If m_Boxes(Counter, j).Highlighted = True Then
                                If j = 1 Then
                                    m_Values(Counter, j) = (VL + (Chg * Counter2)).ToString(m_yFormat)
                                Else
                                    m_Values(Counter, j) = (VL + (Chg * Counter2)).ToString(m_xFormat)
                                End If
                                Counter2 += 1
                            End If
                        Next
                    End If

                Next
            End If
            LineType = InterpChangedEventArgs.InterpType_t.STD
            If m_FixedTopAxis = True Then
                LineType = InterpChangedEventArgs.InterpType_t.GEAR_MAP
            Else
                If m_IsFull2D = True Then
                    LineType = InterpChangedEventArgs.InterpType_t.MAP_2D
                End If
            End If
            OnInterpChanged(New InterpChangedEventArgs(m_Values, CtlName, LineType))
        Else
            ' Counts the rows that hold any highlight. A 1D table ignores typed keys while more
            ' than one row is highlighted, but a 2D table lets one value go to a selection
            ' spanning several rows.
            For j = 0 To yDimension - 1
                For i = 0 To xDimension - 1
                    If m_Boxes(i, j).Highlighted = True Then
                        ValueCount += 1
                        Exit For
                    End If
                Next
            Next
            If IsFull2D = False Then
                If ValueCount > 1 Then Exit Sub
            End If
            ' Enter writes the typed text unchanged to every highlighted cell. A buffer that is
            ' not a number, such as "", "-" or ".", just ends editing.
            If e.KeyChar = ChrW(13) Then
                ' TableSetClearEdit ends editing on the same highlighted boxes it writes, so the
                ' highlight stays in place for a following edit or interpolation.
                If Double.TryParse(m_EditTxt, Nothing) Then
                    'Accept
                    TableSetClearEdit(m_EditTxt)
                    m_isEdit = False
                    LineType = InterpChangedEventArgs.InterpType_t.STD
                    If m_FixedTopAxis = True Then
                        LineType = InterpChangedEventArgs.InterpType_t.GEAR_MAP
                    Else
                        If m_IsFull2D = True Then
                            LineType = InterpChangedEventArgs.InterpType_t.MAP_2D
                        End If
                    End If

                    OnInterpChanged(New InterpChangedEventArgs(m_Values, CtlName, LineType))
                Else
                    TableClearEdit()
                    m_isEdit = False
                End If
                ' The buffer is emptied on Enter whether or not it was accepted. Escape leaves it,
                ' and the next digit restarts it anyway.
                m_EditTxt = ""
            ElseIf e.KeyChar = ChrW(27) Then
                'Escape from edit
                TableClearEdit()

                m_isEdit = False

            ElseIf e.KeyChar = ChrW(8) Then
                'Backspace
                If m_EditTxt.Length > 0 Then m_EditTxt = m_EditTxt.Substring(0, m_EditTxt.Length - 1)

            ElseIf (e.KeyChar >= ChrW(48) AndAlso e.KeyChar <= ChrW(57)) Or _
                e.KeyChar = ChrW(45) Or e.KeyChar = ChrW(46) Then

                ' Only digits, minus and period start or extend the buffer, so it can hold text
                ' such as "1-2", which the Enter check then rejects.
                If m_isEdit = True Then
                    'Add additional input to existing value
                    m_EditTxt &= e.KeyChar.ToString()
                Else
                    'Start editing current value with entered value
                    m_EditTxt = e.KeyChar.ToString()
                    m_isEdit = True

                    ' The first keystroke replaces the shown value rather than appending to it.
                    ' TableSetEdit marks every highlighted box as editing so they paint green.
                    TableSetEdit()
                End If

            End If
        End If
        ' The repaint shows the changed buffer or values in the highlighted boxes.
        Invalidate()

    End Sub

    ''' <summary>
    ''' Fills the highlighted cells of one row linearly between the leftmost and rightmost
    ''' highlighted values, formatted with Format. The array is passed ByVal, but arrays are
    ''' reference types, so element writes land in the caller's array. A row with one highlighted
    ''' cell has IH equal to IL and is left alone. A row with none leaves IL at 16, above IH, so the
    ''' fill loop does not run.
    ''' </summary>
    Private Sub HorizLineLerp(ByVal Values(,) As String, ByVal Row As Integer, ByVal Format As String)
        Dim i As Integer
        Dim VH As Double
        Dim VL As Double = Double.MaxValue
        Dim IL As Integer = 16
        Dim IH As Integer
        Dim SV As Double
        Dim Chg As Double
        Dim Counter2 As Integer


        For i = 0 To xDimension - 1
            If m_Boxes(i, Row).Highlighted = True Then
                SV = Double.Parse(Values(i, Row))
                If IL >= i Then
                    IL = i
                    VL = SV
                End If
                IH = i
                VH = SV
            End If
        Next

        If IH <> IL Then
            Chg = (VH - VL) / (IH - IL)
            Counter2 = 0

            ' Counter2 counts only highlighted cells, so for a contiguous highlight it equals i -
            ' IL, and the last cell gets back exactly VH.
            For i = IL To IH
                If m_Boxes(i, Row).Highlighted = True Then
                    Values(i, Row) = (VL + (Chg * Counter2)).ToString(Format)
                    Counter2 += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The same fill as HorizLineLerp, down one column, but rows start at 1, so row 0 of the column
    ''' is never read or written.
    ''' </summary>
    Private Sub VertLineLerp(ByRef Values(,) As String, ByVal Col As Integer, ByVal Format As String)
        Dim i As Integer
        Dim VH As Double
        Dim VL As Double = Double.MaxValue
        Dim IL As Integer = 16
        Dim IH As Integer
        Dim SV As Double
        Dim Chg As Double
        Dim Counter2 As Integer


        For i = 1 To yDimension - 1
            If m_Boxes(Col, i).Highlighted = True Then
                SV = Double.Parse(Values(Col, i))
                If IL >= i Then
                    IL = i
                    VL = SV
                End If
                IH = i
                VH = SV
            End If
        Next

        If IH <> IL Then
            Chg = (VH - VL) / (IH - IL)
            Counter2 = 0


            For i = IL To IH
                If m_Boxes(Col, i).Highlighted = True Then
                    Values(Col, i) = (VL + (Chg * Counter2)).ToString(Format)
                    Counter2 += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reverses TableSetEdit for the boxes that are still highlighted; it never changes highlight
    ''' or values.
    ''' </summary>
    Private Sub TableClearEdit()
        Dim i As Integer
        Dim j As Integer

        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If m_Boxes(i, j).Highlighted = True Then m_Boxes(i, j).IsEditing = False
            Next
        Next


    End Sub
    Private Sub TableSetEdit()
        Dim i As Integer
        Dim j As Integer

        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If m_Boxes(i, j).Highlighted = True Then m_Boxes(i, j).IsEditing = True
            Next
        Next

    End Sub
    ''' <summary>
    ''' Writes SetValue into m_Values at every highlighted cell and ends editing there. m_Values is
    ''' indexed by box position, so it must be at least as large as the box grid.
    ''' </summary>
    Private Sub TableSetClearEdit(ByVal SetValue As String)
        Dim i As Integer
        Dim j As Integer

        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If m_Boxes(i, j).Highlighted = True Then
                    m_Values(i, j) = SetValue
                    m_Boxes(i, j).IsEditing = False
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Number of highlighted boxes. KeyDown uses it to choose between placing the anchor and moving
    ''' a single cursor.
    ''' </summary>
    Private Function TableGetHighlightCount() As Integer
        Dim i As Integer
        Dim j As Integer
        Dim HCount As Integer = 0

        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If m_Boxes(i, j).Highlighted = True Then HCount += 1
            Next
        Next

        Return HCount

    End Function

    ''' <summary>
    ''' Highlights the keyboard anchor: (0, 1) under FixedTopAxis so row 0 stays unselected, else
    ''' (0, 0). No other highlight is cleared, and with FixedTopAxis the grid needs at least 2 rows.
    ''' </summary>
    Private Sub TableSetCursorHightlight()
        If m_FixedTopAxis = True Then
            m_Boxes(0, 1).Highlighted = True
        Else
            m_Boxes(0, 0).Highlighted = True
        End If

    End Sub
    Private Sub TableMoveHighlightCursor(ByVal KeyData As Keys)
        Dim i As Integer
        Dim j As Integer

        Select Case KeyData
            ' Shift+Up and Shift+Down match these empty cases and change nothing; only Shift+Right
            ' and Shift+Left reach the scan, which adds one neighbour of the first highlighted box
            ' and stops.
            Case Keys.Shift Or Keys.Up
            Case Keys.Shift Or Keys.Down
            Case Else

                If KeyData = (Keys.Shift Or Keys.Right) OrElse KeyData = (Keys.Shift Or Keys.Left) Then
                    For i = 0 To xDimension - 1
                        For j = 0 To yDimension - 1
                            If m_Boxes(i, j).Highlighted = True Then
                                If KeyData = Keys.Left Then
                                    If i <> 0 Then
                                        m_Boxes(i - 1, j).Highlighted = True
                                    End If
                                Else
                                    If i <> xDimension - 1 Then
                                        m_Boxes(i + 1, j).Highlighted = True
                                    End If
                                End If

                                Invalidate()
                                Exit Sub
                            End If
                        Next
                    Next
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Moves the first highlighted box found, scanning column by column, one cell in the arrow's
    ''' direction, then stops. At a grid edge, or on Up under FixedTopAxis, nothing moves.
    ''' </summary>
    Private Sub TableMoveCursor(ByVal keyData As Keys)
        Dim i As Integer
        Dim j As Integer

        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                If m_Boxes(i, j).Highlighted = True Then
                    If keyData = Keys.Up Then
                        If m_FixedTopAxis = False Then
                            If j <> 0 Then
                                m_Boxes(i, j).Highlighted = False
                                m_Boxes(i, j - 1).Highlighted = True
                            End If
                        End If
                    ElseIf keyData = Keys.Down Then
                        If j <> yDimension - 1 Then
                            m_Boxes(i, j).Highlighted = False
                            m_Boxes(i, j + 1).Highlighted = True
                        End If
                    ElseIf keyData = Keys.Right Then
                        If i <> xDimension - 1 Then
                            m_Boxes(i, j).Highlighted = False
                            m_Boxes(i + 1, j).Highlighted = True
                        End If
                    ElseIf keyData = Keys.Left Then
                        If i <> 0 Then
                            m_Boxes(i, j).Highlighted = False
                            m_Boxes(i - 1, j).Highlighted = True
                        End If
                    End If
                    Exit Sub
                End If
            Next
        Next

    End Sub

    Public Sub InterpTableKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' KeyData includes modifier bits, so this only matches bare arrow keys. No highlight
        ' places the anchor, several highlights add the anchor without clearing the rest, and
        ' exactly one highlight is moved.
        If e.KeyData = Keys.Left Or _
            e.KeyData = Keys.Right Or _
            e.KeyData = Keys.Up Or _
            e.KeyData = Keys.Down Then
            If TableGetHighlightCount() > 0 Then
                If TableGetHighlightCount() > 1 Then
                    TableSetCursorHightlight()
                Else
                    If e.Modifiers <> Keys.Shift Then
                        TableMoveCursor(e.KeyData)
                    End If
                End If
            Else
                TableSetCursorHightlight()
            End If
            Invalidate()

            ' Handled is set only for arrow keys; other keys pass on to KeyPress untouched.
            e.Handled = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Every edit path raises DataChanged through this method, so a derived control can override it
    ''' to act on each change.
    ''' </summary>
    Protected Overridable Sub OnInterpChanged(ByVal e As InterpChangedEventArgs)
        RaiseEvent DataChanged(Me, e)
    End Sub
    Protected Overridable Sub onDPsChanged(ByVal e As InterpChangedEventArgs)
        RaiseEvent DPsChanged(Me, e)
    End Sub


    Public Sub InterpTableLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim j As Integer

        ' Leaving the control drops every highlight and edit flag, and any typed text Enter had
        ' not accepted never reaches m_Values.
        m_MouseDown = False
        m_isEdit = False
        For i = 0 To xDimension - 1
            For j = 0 To yDimension - 1
                m_Boxes(i, j).IsEditing = False
                m_Boxes(i, j).Highlighted = False
            Next
        Next

        Invalidate()
    End Sub

    Public Sub CtxMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim i As Integer
        Dim MinXValue As Double = Double.MaxValue
        Dim MaxXValue As Double = Double.MinValue
        Dim MinYValue As Double = Double.MaxValue
        Dim MaxYValue As Double = Double.MinValue
        Dim chart1 As Chart
        Dim ctr As ChartArea
        Dim sr As Series
        Dim ctlHost1 As ToolStripControlHost

        ' With no Values, the handler returns at once and leaves the items as the last opening set
        ' them.
        If m_Values Is Nothing Then Exit Sub
        If AllowMenu = False Then
            decimalPlacesToolStripMenuItem.Visible = False
            decimalPlacesToolStripMenuItem1.Visible = False
            decimalPlacesToolStripMenuItem2.Visible = False
            decimalPlaceToolStripMenuItem.Visible = False
            CopySep.Visible = False
        Else
            ' The clipboard format name joins the dimensions and FullSize with no comma before the
            ' flag, e.g. "Interp,8,2True" for 8 columns, 2 rows and the full layout. Paste is
            ' enabled only when data exists under that exact name, so a grid of another shape or
            ' layout cannot be pasted.
            If Clipboard.GetData("Interp," + Me.xDimension.ToString + "," + Me.yDimension.ToString + Me.FullSize.ToString) Is Nothing Then
                pasteToolStripMenuItem.Enabled = False
            Else
                pasteToolStripMenuItem.Enabled = True
            End If

            graphToolStripMenuItem.Visible = False

            Clipboard.GetText()
        End If

        If Clipboard.GetData("Interp," + Me.xDimension.ToString + "," + Me.yDimension.ToString + Me.FullSize.ToString) Is Nothing Then
            pasteToolStripMenuItem.Enabled = False
        Else
            pasteToolStripMenuItem.Enabled = True
        End If
        ' The previous chart is dropped here and disposed on closing, so each opening builds
        ' exactly one fresh chart.
        graphToolStripMenuItem.DropDownItems.Clear()

        If IsFull2D = True Then
            graphToolStripMenuItem.Visible = False
        Else
            ' For 1D tables only, row 0 gives x and row 1 gives y for each column. They are drawn
            ' as one line with a gray vertical and horizontal guide line through every point, and
            ' each cell is converted with CDbl, so every cell read must be numeric.
            chart1 = New Chart()
            ctr = New ChartArea()
            sr = New Series()
            ctr.BackGradientStyle = GradientStyle.TopBottom
            ctr.BackImageAlignment = ChartImageAlignmentStyle.Top
            ctr.BackSecondaryColor = Color.Silver

            ' Fixes the plot area as percentages of the chart, leaving room on the left and bottom
            ' for the rotated axis labels and titles.
            ctr.InnerPlotPosition.Height = 78.18086!
            ctr.InnerPlotPosition.Width = 88.2525!
            ctr.InnerPlotPosition.X = 10.07196!
            ctr.InnerPlotPosition.Y = 10.0!
            ctr.Name = "ChartArea1"
            chart1.ChartAreas.Add(ctr)
            chart1.Location = New Point(13, 137)
            chart1.Name = "chart1"

            sr.BorderWidth = 3
            sr.ChartArea = "ChartArea1"
            sr.ChartType = SeriesChartType.Line
            sr.Color = Color.FromArgb(255, 128, 0)
            sr.Legend = "Legend1"
            sr.Name = "Calibration"
            sr.XValueType = ChartValueType.Double
            sr.YValueType = ChartValueType.Double
            chart1.Series.Add(sr)

            ' A fixed 500 by 350 chart; the hosting menu item takes its size from it.
            chart1.Size = New Size(500, 350)
            chart1.TabIndex = 1
            chart1.Text = "chart1"
            chart1.ChartAreas(0).AxisX2.Enabled = AxisEnabled.False


            chart1.Series(0).Points.Clear()
            chart1.Annotations.Clear()
            chart1.Titles.Clear()

            ' The chart title is the control name, and the axis titles below are XLabel and
            ' YLabel.
            Dim chartTitle As New Title()
            chartTitle.Text = m_CtlName
            chart1.Titles.Add(chartTitle)


            chart1.ChartAreas(0).AxisX.MajorGrid.Enabled = False
            chart1.ChartAreas(0).AxisX.MinorGrid.Enabled = False
            chart1.ChartAreas(0).AxisX.LabelStyle.Angle = -45
            chart1.ChartAreas(0).AxisX.IsLabelAutoFit = True
            chart1.ChartAreas(0).AxisX.IsLogarithmic = False
            chart1.ChartAreas(0).AxisX.IntervalAutoMode = IntervalAutoMode.VariableCount
            chart1.ChartAreas(0).AxisX.Title = XLabel


            chart1.ChartAreas(0).AxisY.MajorGrid.Enabled = False
            chart1.ChartAreas(0).AxisY.MinorGrid.Enabled = False
            chart1.ChartAreas(0).AxisY.LabelStyle.Angle = 0
            chart1.ChartAreas(0).AxisY.IsLabelAutoFit = True
            chart1.ChartAreas(0).AxisY.IsLogarithmic = False
            chart1.ChartAreas(0).AxisY.IntervalAutoMode = IntervalAutoMode.VariableCount
            chart1.ChartAreas(0).AxisY.Title = YLabel

            For i = 0 To xDimension - 1
                ' When cell (0, 0) holds "R", x positions are column indexes rather than row-0
                ' values, the first two points are labelled "R" and "N", and later points are
                ' labelled with their row-0 value.
                If m_Values(0, 0) = "R" Then
                    chart1.Series(0).Points.AddXY(CDbl(i), CDbl(m_Values(i, 1)))
                Else
                    chart1.Series(0).Points.AddXY(CDbl(m_Values(i, 0)), CDbl(m_Values(i, 1)))
                End If

                Dim annotationLineVert As New VerticalLineAnnotation
                annotationLineVert.IsInfinitive = True
                annotationLineVert.ClipToChartArea = chart1.ChartAreas(0).Name
                annotationLineVert.LineColor = Color.Gray
                annotationLineVert.LineDashStyle = ChartDashStyle.Solid
                annotationLineVert.AxisX = chart1.ChartAreas(0).AxisX
                If m_Values(0, 0) = "R" Then
                    annotationLineVert.X = CDbl(i)
                Else
                    annotationLineVert.X = CDbl(m_Values(i, 0))
                End If

                annotationLineVert.Width = 1
                chart1.Annotations.Add(annotationLineVert)

                Dim annotationLineHori As New HorizontalLineAnnotation
                annotationLineHori.IsInfinitive = True
                annotationLineHori.ClipToChartArea = chart1.ChartAreas(0).Name
                annotationLineHori.LineColor = Color.Gray
                annotationLineHori.LineDashStyle = ChartDashStyle.Solid
                annotationLineHori.AxisY = chart1.ChartAreas(0).AxisY
                annotationLineHori.Y = CDbl(m_Values(i, 1))
                annotationLineHori.Width = 1
                chart1.Annotations.Add(annotationLineHori)

                ' In "R" mode only the y range is gathered here, because the x range is set from
                ' the point count after the loop.
                If m_Values(0, 0) = "R" Then
                    If MinYValue > CDbl(m_Values(i, 1)) Then
                        MinYValue = CDbl(m_Values(i, 1))
                    End If
                    If MaxYValue < CDbl(m_Values(i, 1)) Then
                        MaxYValue = CDbl(m_Values(i, 1))
                    End If
                Else
                    If MinXValue > CDbl(m_Values(i, 0)) Then
                        MinXValue = CDbl(m_Values(i, 0))
                    End If

                    If MaxXValue < CDbl(m_Values(i, 0)) Then
                        MaxXValue = CDbl(m_Values(i, 0))
                    End If

                    If MinYValue > CDbl(m_Values(i, 1)) Then
                        MinYValue = CDbl(m_Values(i, 1))
                    End If

                    If MaxYValue < CDbl(m_Values(i, 1)) Then
                        MaxYValue = CDbl(m_Values(i, 1))
                    End If

                End If

                If m_Values(0, 0) = "R" Then
                    If i = 0 Then
                        chart1.Series(0).Points(0).AxisLabel = "R"
                    ElseIf i = 1 Then
                        chart1.Series(0).Points(1).AxisLabel = "N"
                    Else
                        chart1.Series(0).Points(i).AxisLabel = CDbl(m_Values(i, 0)).ToString()
                    End If
                Else
                    ' Each custom label spans a band 0.02 wide around its value, so the axes label
                    ' only the exact table values.
                    chart1.ChartAreas(0).AxisX.CustomLabels.Add(New CustomLabel(CDbl(m_Values(i, 0)) - 0.01, CDbl(m_Values(i, 0)) + 0.01, m_Values(i, 0), 1, LabelMarkStyle.None))
                    chart1.ChartAreas(0).AxisY.CustomLabels.Add(New CustomLabel(CDbl(m_Values(i, 1)) - 0.01, CDbl(m_Values(i, 1)) + 0.01, m_Values(i, 1), 0, LabelMarkStyle.None))
                End If

            Next


            ' Index mode runs the x axis from 0 to the last point index; for 8 columns that is 0
            ' to 7.
            If m_Values(0, 0) = "R" Then
                MinXValue = 0
                MaxXValue = chart1.Series(0).Points.Count - 1
            End If

            chart1.ChartAreas(0).AxisX.Interval = 1

            ' These guards keep each axis range non-empty: a zero maximum becomes 1, and a minimum
            ' not below the maximum becomes maximum - 1. If every y is 5, MinY 5 becomes 4. If
            ' every y is 0, MaxY becomes 1 and MinY stays 0.
            If MaxXValue = 0 Then MaxXValue = 1
            If MinXValue >= MaxXValue Then MinXValue = MaxXValue - 1
            If MaxYValue = 0 Then MaxYValue = 1
            If MinYValue >= MaxYValue Then MinYValue = MaxYValue - 1

            chart1.ChartAreas(0).AxisX.Minimum = MinXValue
            chart1.ChartAreas(0).AxisX.Maximum = MaxXValue


            chart1.ChartAreas(0).AxisY.Minimum = MinYValue
            chart1.ChartAreas(0).AxisY.Maximum = MaxYValue

            ' Switched to FixedCount after the range is set, so the grid interval no longer varies
            ' with the data.
            chart1.ChartAreas(0).AxisY.IntervalAutoMode = IntervalAutoMode.FixedCount
            chart1.ChartAreas(0).AxisX.IntervalAutoMode = IntervalAutoMode.FixedCount

            chart1.BackColor = Me.BackColor
            ' The chart is hosted as the only entry of the graph submenu; CtxMenuClosing disposes
            ' it.
            ctlHost1 = New ToolStripControlHost(chart1)
            graphToolStripMenuItem.DropDownItems.Add(ctlHost1)
        End If
    End Sub

    ''' <summary>
    ''' Applies gain or offset to every highlighted cell when Enter is pressed in either tool box.
    ''' The sender is told apart by its Name, so renaming "Multiply" or "Offset" breaks this. Each
    ''' highlighted cell must convert with CDbl. Body cells of a full 2D table are formatted with
    ''' zFormat, row 0 with xFormat, and row 1 of a 1D table or column 0 of a 2D one with yFormat.
    ''' </summary>
    Public Sub HandleEnterKey(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar = ChrW(13) Then
            Dim dTmp As Double

            ' Input that is not a number beeps and returns, leaving the values and the open menu
            ' as they were.
            If Double.TryParse(DirectCast(sender, ToolStripTextBox).Text, dTmp) = False Then
                Beep()
                Exit Sub
            End If

            Dim i As Integer
            Dim j As Integer

            If DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Name = "Multiply" Then
                For j = 0 To yDimension - 1
                    For i = 0 To xDimension - 1
                        If m_Boxes(i, j).Highlighted = True Then
                            If m_IsFull2D = True AndAlso i > 0 AndAlso j > 0 Then
                                ' Each highlighted cell is converted with CDbl and multiplied by
                                ' the typed factor.
                                m_Values(i, j) = (CDbl(m_Values(i, j)) * CDbl(DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Text)).ToString(m_zFormat)
                            ElseIf j > 0 Then
                                m_Values(i, j) = (CDbl(m_Values(i, j)) * CDbl(DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Text)).ToString(m_yFormat)
                            Else
                                m_Values(i, j) = (CDbl(m_Values(i, j)) * CDbl(DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Text)).ToString(m_xFormat)
                            End If
                        End If
                    Next
                Next
            ElseIf DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Name = "Offset" Then
                For j = 0 To yDimension - 1
                    For i = 0 To xDimension - 1
                        If m_Boxes(i, j).Highlighted = True Then
                            If m_IsFull2D = True AndAlso i > 0 AndAlso j > 0 Then
                                ' Each highlighted cell is converted with CDbl and the typed
                                ' amount is added.
                                m_Values(i, j) = (CDbl(m_Values(i, j)) + CDbl(DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Text)).ToString(m_zFormat)
                            ElseIf j > 0 Then
                                m_Values(i, j) = (CDbl(m_Values(i, j)) + CDbl(DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Text)).ToString(m_yFormat)
                            Else
                                m_Values(i, j) = (CDbl(m_Values(i, j)) + CDbl(DirectCast(sender, System.Windows.Forms.ToolStripTextBox).Text)).ToString(m_xFormat)
                            End If
                        End If
                    Next
                Next
            End If

            ' Raised with STD regardless of FixedTopAxis or table shape, then the repaint and menu
            ' close follow.
            OnInterpChanged(New InterpChangedEventArgs(m_Values, CtlName, InterpChangedEventArgs.InterpType_t.STD))
            Invalidate()
            CtxMenu.Close()
        End If
    End Sub

    Public Sub DpsChangedClck(ByVal sender As Object, ByVal e As EventArgs)
        ' The number of places comes from the first character of the clicked item's text, so each
        ' decimal-place item's text must begin with a digit. For example, text starting "2"
        ' selects F2. A non-digit first character makes Integer.Parse throw, and the digits 4 to 9
        ' fall to F0.
        Dim iDps As Integer = Integer.Parse(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Text.Substring(0, 1))
        For Each tsItem As ToolStripItem In CtxMenu.Items
            ' GetType is compared exactly, so only items whose type is exactly ToolStripMenuItem
            ' are unchecked; separators and other types are left as they are.
            Select Case tsItem.GetType()
                Case GetType(ToolStripMenuItem)
                    DirectCast(tsItem, ToolStripMenuItem).Checked = False
                Case GetType(ToolStripSeparator)
                Case GetType(ToolStripDropDownItem)
            End Select
        Next
        DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Checked = True
        Select Case iDps
            Case 0
                yFormat = "F0"
            Case 1
                yFormat = "F1"
            Case 2
                yFormat = "F2"
            Case 3
                yFormat = "F3"
            Case Else
                yFormat = "F0"
        End Select
        ' DPsChanged carries the count, not the format string; the new yFormat is used the next
        ' time a y value is written.
        onDPsChanged(New InterpChangedEventArgs(iDps, CtlName))
        Invalidate()

    End Sub

#End Region

#Region "Public Methods"

    'SetTopValueAtHighlight selects the topmost of the current highlight and starts editing there
    Public Sub SetTopValueAtHighlight(ByVal Value As String)
        Dim i As Integer
        Dim j As Integer

        ' Scans row by row and acts only on the first highlighted box found: that box's highlight
        ' moves to row 0 of the same column, and Value goes into the edit buffer. Any other
        ' highlighted boxes stay highlighted, and TableSetEdit marks them editing too, so they
        ' also show Value.
        For j = 0 To yDimension - 1
            For i = 0 To xDimension - 1
                If m_Boxes(i, j).Highlighted = True Then
                    m_Boxes(i, j).Highlighted = False
                    m_Boxes(i, 0).Highlighted = True
                    m_EditTxt = Value
                    m_isEdit = True
                    TableSetEdit()
                    Exit Sub
                End If
            Next
        Next
    End Sub

    Public Sub CopyToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dobj As New DataObject
        Dim dtxt As String = ""
        ' Puts two formats on the clipboard. One is the array itself, under the same
        ' shape-and-layout name that paste and the menu check. The other is tab-separated text
        ' with one line per row, each ending in CR LF.
        dobj.SetData("Interp," + Me.xDimension.ToString + "," + Me.yDimension.ToString + Me.FullSize.ToString, m_Values)

        ' The loops follow m_Values' own bounds, row by row. A 1D table of 3 columns and 2 rows
        ' gives two lines of three tab-separated fields.
        For j As Integer = 0 To m_Values.GetUpperBound(1)
            For i As Integer = 0 To m_Values.GetUpperBound(0)
                ' A 2D table's first line starts with an empty field for the blank corner, so the
                ' axis values line up with their columns in a spreadsheet.
                If IsFull2D = True AndAlso j = 0 And i = 0 Then
                    dtxt &= ChrW(9)
                Else
                    dtxt &= m_Values(i, j).ToString() & ChrW(9)
                End If
            Next
            dtxt = dtxt.Substring(0, dtxt.Length - 1)
            dtxt &= ChrW(13) & ChrW(10)
        Next
        dobj.SetText(dtxt, TextDataFormat.Text)

        Clipboard.SetDataObject(dobj)
    End Sub

    Public Sub PasteToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only a String(,) stored under the name for this exact shape and layout is accepted, and
        ' it replaces m_Values whole. Anything else beeps and leaves the grid unchanged.
        If TypeOf Clipboard.GetData("Interp," + Me.xDimension.ToString + "," + Me.yDimension.ToString + Me.FullSize.ToString) Is String(,) Then
            m_Values = DirectCast(Clipboard.GetData("Interp," + Me.xDimension.ToString + "," + Me.yDimension.ToString + Me.FullSize.ToString), String(,))
            Invalidate()
            OnInterpChanged(New InterpChangedEventArgs(m_Values, CtlName, InterpChangedEventArgs.InterpType_t.STD))
        Else
            Beep()
        End If
    End Sub

    Public Sub CtxMenuClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs)
        ' Disposes the chart built at opening and clears the gain and offset boxes, so the next
        ' opening starts with both empty.
        If Me.graphToolStripMenuItem.DropDownItems.Count <> 0 Then
            Me.graphToolStripMenuItem.DropDownItems.Item(0).Dispose()
            Me.graphToolStripMenuItem.DropDownItems.Clear()
        End If
        Me.Multiply.Text = ""
        Me.Offset.Text = ""
    End Sub
#End Region

    ''' <summary>
    ''' Holds one cell's screen rectangle, display text and highlight and edit flags. It reads
    ''' nothing from the table, so the table copies text, size and font size in before each draw.
    ''' </summary>
    Private Class InterpBox
        Private BoxRect As Rectangle
        Dim m_TxtSize As Integer = 20

        Public Property Position() As Point
            Get
                Return m_Position
            End Get
            Set(ByVal value As Point)
                m_Position = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
            End Set
        End Property

        Public Property TextSize() As Integer
            Get
                Return m_TextSize
            End Get
            Set(ByVal value As Integer)
                m_TextSize = value
            End Set
        End Property

        Public Property Size() As Size
            Get
                Return m_Size
            End Get
            Set(ByVal value As Size)
                m_Size = value
            End Set
        End Property

        Public Property IsEditing() As Boolean
            Get
                Return m_IsEditing
            End Get
            Set(ByVal value As Boolean)
                m_IsEditing = value
            End Set
        End Property

        Public Property Highlighted() As Boolean
            Get
                Return m_Highlighted
            End Get
            Set(ByVal value As Boolean)
                m_Highlighted = value
            End Set
        End Property

        Private m_IsEditing As Boolean
        Private m_Highlighted As Boolean
        Private m_Position As Point
        Private m_Text As String
        Private m_TextSize As Integer
        Private m_Size As Size


        Public Sub DrawInterpBox(ByVal g As Graphics)
            ' Editing (light green) takes precedence over highlight (light blue), and the box is
            ' white otherwise. Text is centered: half the box size by integer division minus half
            ' the measured text. For example, a 35-wide box with 20-wide text starts it 17 - 10 =
            ' 7 pixels in.
            If (Highlighted = True) And (IsEditing = False) Then
                g.FillRectangle(New SolidBrush(Color.LightBlue), New RectangleF(Me.Position.X, Me.Position.Y, Size.Width, Size.Height))
            ElseIf IsEditing = True Then
                g.FillRectangle(New SolidBrush(Color.LightGreen), New RectangleF(Me.Position.X, Me.Position.Y, Size.Width, Size.Height))
            Else
                g.FillRectangle(New SolidBrush(Color.White), New RectangleF(Me.Position.X, Me.Position.Y, Size.Width, Size.Height))
            End If

            g.DrawRectangle(New System.Drawing.Pen(Color.Black), New System.Drawing.Rectangle(Me.Position.X,
                                                            Me.Position.Y,
                                                            Size.Width,
                                                            Size.Height))
            Dim size_ As SizeF = g.MeasureString(Text, New Font("Century Gothic", m_TextSize))
            g.DrawString(Text,
                            New Font("Century Gothic", m_TextSize),
                            New SolidBrush(Color.Black),
                            Me.Position.X + (Me.Size.Width \ 2 - size_.Width / 2),
                            Me.Position.Y + (Me.Size.Height \ 2 - size_.Height / 2))
        End Sub
        ''' <summary>
        ''' The disabled look uses the system control color for the fill and the inactive caption
        ''' color for the text, ignoring the highlight and edit flags.
        ''' </summary>
        Public Sub DrawInterpBoxDisabled(ByVal g As Graphics)
            g.FillRectangle(New SolidBrush(System.Drawing.SystemColors.Control), New RectangleF(Me.Position.X, Me.Position.Y, Size.Width, Size.Height))

            g.DrawRectangle(New System.Drawing.Pen(Color.Black), New System.Drawing.Rectangle(Me.Position.X,
                                                            Me.Position.Y,
                                                            Size.Width,
                                                            Size.Height))
            Dim size_ As SizeF = g.MeasureString(Text, New Font("Century Gothic", m_TextSize))
            g.DrawString(Text,
                            New Font("Century Gothic", m_TextSize),
                            New SolidBrush(System.Drawing.SystemColors.InactiveCaptionText),
                            Me.Position.X + (Me.Size.Width \ 2 - size_.Width / 2),
                            Me.Position.Y + (Me.Size.Height \ 2 - size_.Height / 2))
        End Sub
        Public Function HitTest(ByVal HitPoint As Point) As Boolean
            ' The strict comparisons exclude a box's own edges, so the shared line between
            ' neighbours belongs to neither. A point at x = Position.X + Size.Width misses both
            ' boxes.
            If (HitPoint.X > Position.X) Then
                If (HitPoint.X < (Me.Position.X + Me.Size.Width)) Then
                    If (HitPoint.Y > Position.Y) Then
                        If HitPoint.Y < (Me.Position.Y + Me.Size.Height) Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

    End Class

End Class
