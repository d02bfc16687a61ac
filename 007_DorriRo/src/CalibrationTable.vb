' Shows one or two calibration curves, each an 11-column, 2-row interpolation grid (MainTable and
' CompTable) linked by CtlName to an Input in the owning ConfigReader's FlashCfg.m_Inputs, and
' plots each curve on its own chart. Grid events and context-menu items share one pattern: resolve
' the target grid from the control Name or the menu item's Tag, find the Input whose Name matches,
' change that Input, then call FlashCfg.UpdateConfig(True) and usually ReloadChart. ReloadChart
' also places a live point on the main chart, computed from the input's RawData, and a timer calls
' it repeatedly to keep that point current. Menu items built in the Shown handler are kept in
' fields so FormClosing can detach their handlers and dispose them. Owner must be a ConfigReader
' whose FlashCfg is set by the time Shown runs.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization
Imports ZenroZa
Imports ZalviRio
Imports ZalviRio.Cloning
Imports ConfigText

''' <summary>
''' Holds no curve data of its own: every handler reads or writes Input objects in the owner's
''' FlashCfg, and the grids show whatever is assigned to their Values property.
''' </summary>
Public Class CalibrationTable
    ''' <summary>
    ''' Raw (unscaled) reading of MainTable's input, recorded on each ReloadChart of MainTable;
    ''' pressing "s" in MainTable writes it into the highlighted top-row cell.
    ''' </summary>
    Dim SetValue As Double
    ''' <summary>
    ''' Exposes the MainTable control; because MainTable appears in Handles clauses it is a
    ''' WithEvents field, so assigning a new table here moves the DPsChanged, DataChanged and
    ''' KeyPress handlers onto it.
    ''' </summary>
    Public Property CalTable() As InterpTable
        Get
            Return MainTable
        End Get
        Set(ByVal value As InterpTable)
            MainTable = value
        End Set
    End Property
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' In this class only CompCombo_SelectedIndexChanged sets formats, and only for CompTable,
        ' so MainTable keeps these whole-number formats; with "F0", ReloadChart shows the raw X
        ' reading unscaled.
        MainTable.yFormat = "F0"
        MainTable.xFormat = "F0"
        MainTable.FullSize = True

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Runs when a grid's decimal places change: e.Numeric is a count of places that becomes the
    ''' input's Divider, after which the grid is refilled from the input, the configuration is
    ''' rebuilt, the owner's CAN output handler runs again and the chart is redrawn.
    ''' </summary>
    Public Sub InterpTableDPsChanged(ByVal sender As Object, ByVal e As InterpChangedEventArgs) Handles MainTable.DPsChanged, CompTable.DPsChanged
        Dim TargetTable As InterpTable = Nothing
        Dim TargetChart As Charting.Chart = Nothing
        ' Only the two grids named in the Handles clause raise this event, so the Name is always
        ' one of the two cases.
        Select Case DirectCast(sender, InterpTable).Name
            Case "MainTable"
                TargetTable = MainTable
                TargetChart = MainChart
            Case "CompTable"
                TargetTable = CompTable
                TargetChart = CompChart
        End Select
        ' An empty CtlName means the grid is not linked to any input, so nothing is written and
        ' the chart is left as it is.
        If TargetTable.CtlName <> "" Then
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If i.Name = TargetTable.CtlName Then
                    ' Example: Numeric 2 gives Divider 100, so a stored bottom-row integer of 1234
                    ' becomes 12.34 when the other handlers divide by Divider; counts above 3 or
                    ' below 0 fall back to 1.
                    Select Case e.Numeric
                        Case 0
                            i.Divider = 1
                        Case 1
                            i.Divider = 10
                        Case 2
                            i.Divider = 100
                        Case 3
                            i.Divider = 1000
                        Case Else
                            i.Divider = 1
                    End Select
                    ' Refills the grid from the input after the Divider change so it shows the
                    ' input's values at the new scale.
                    TargetTable.Values = i.Values
                    DirectCast(Owner, ConfigReader).FlashCfg.CheckInputLinkGains(i)
                    ' Only the first input with a matching name is changed.
                    Exit For
                End If
            Next
            ' Runs even when no input matched, so the configuration is rebuilt after every
            ' decimal-place change on a linked grid.
            DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)
            ' The grid is passed as sender with empty EventArgs; the owner's handler is called
            ' only so its CAN output state is refreshed after the scale change.
            DirectCast(Owner, ConfigReader).CANOutputSelectedIndexChanged(sender, New EventArgs)
            ReloadChart(TargetTable, TargetChart)
        End If
    End Sub
    ''' <summary>
    ''' Runs when a grid cell is edited: every grid cell is flattened into one comma-separated
    ''' string and handed to the linked input's UpdateValues, then the configuration is rebuilt and
    ''' the chart redrawn.
    ''' </summary>
    Public Sub InterpTableDataChanged(ByVal sender As Object, ByVal e As InterpChangedEventArgs) Handles MainTable.DataChanged, CompTable.DataChanged
        Dim TargetTable As InterpTable = Nothing
        Dim TargetChart As Charting.Chart = Nothing
        Select Case DirectCast(sender, InterpTable).Name
            Case "MainTable"
                TargetTable = MainTable
                TargetChart = MainChart
            Case "CompTable"
                TargetTable = CompTable
                TargetChart = CompChart
        End Select
        'If value changed then update flash cfg 
        If TargetTable.CtlName <> "" Then
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If i.Name = TargetTable.CtlName Then
                    Dim ConfigStr As String = ""
                    ' e.Value is indexed (column, row), and the row is the outer loop, so the
                    ' whole top row is written before the bottom row. Example: a 2-by-2 grid with
                    ' top 0, 100 and bottom 5, 10 gives "0,100,5,10".
                    For y As Integer = 0 To e.Value.GetLength(1) - 1
                        For x As Integer = 0 To e.Value.GetLength(0) - 1
                            ConfigStr &= e.Value(x, y) & ","c
                        Next
                    Next
                    ' Removes the trailing comma; this assumes at least one cell was written,
                    ' since an empty string would make the length negative.
                    ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                    i.UpdateValues(ConfigStr)

                    Exit For
                End If
            Next

            ' The configuration is rebuilt before the chart is redrawn, so ReloadChart reads the
            ' values just stored.
            DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)

            ReloadChart(TargetTable, TargetChart)
        End If
    End Sub


    ''' <summary>
    ''' Redraws one chart from its linked input. Series 0 holds the 11 curve points, each crossed by
    ''' a grey vertical and horizontal line, and the axes are fitted to the data. For MainTable it
    ''' also sets the labels, computes the live output y from RawData and plots it on series 1.
    ''' Finally it writes a red message when the grid's top row is not monotonic or the y range does
    ''' not fit a 16-bit CAN value.
    ''' </summary>
    Public Sub ReloadChart(ByVal oTable As InterpTable, ByVal oChart As Charting.Chart)
        ' If no input matches, OutDivider stays 0, so both CAN bounds below compute as 0 and only
        ' the monotonic message can appear.
        Dim OutDivider As Integer
        Dim Msg As String = ""
        ' These start at the opposite extremes so that the first point sets both the minimum and
        ' the maximum.
        Dim minY As Double = Double.MaxValue
        Dim maxY As Double = Double.MinValue
        Dim minX As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        ' Clearing is needed because every call adds new points and annotations; the timer calls
        ' this repeatedly, so without clearing they would pile up.
        oChart.Series(0).Points.Clear()
        oChart.Series(1).Points.Clear()
        oChart.Annotations.Clear()

        ' Without a FlashCfg the chart stays empty and no message is drawn.
        If DirectCast(Owner, ConfigReader).FlashCfg IsNot Nothing Then
            For Each inp As ZenroZa.Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If inp.Name = oTable.CtlName Then
                    If oTable.Name = "MainTable" Then
                        ' Builds the caption from the name plus the alias in parentheses when the
                        ' alias is not empty, e.g. "In 1 (Oil)".
                        CalTableLbl.Text = inp.Name & CStr(IIf(inp.AliasName <> "", " (" & inp.AliasName & ")", ""))
                    End If
                    OutDivider = inp.Divider
                    ' Values is indexed (column, row), with a fixed 11 columns: row 0 is the X
                    ' (top) line and row 1 is the output (bottom) line.
                    For i As Integer = 0 To 10
                        oChart.Series(0).Points.AddXY(CDbl(inp.Values(i, 0)), CDbl(inp.Values(i, 1)))
                        Dim va As New Charting.VerticalLineAnnotation
                        ' Infinite lines span the whole chart area through each point, and
                        ' clipping keeps them inside chart area 0, which draws a grid through the
                        ' calibration points.
                        va.IsInfinitive = True
                        va.ClipToChartArea = oChart.ChartAreas(0).Name
                        va.LineColor = Color.Gray
                        va.LineDashStyle = Charting.ChartDashStyle.Solid
                        va.AxisX = oChart.ChartAreas(0).AxisX
                        va.X = inp.Values(i, 0)
                        va.Width = 1
                        oChart.Annotations.Add(va)
                        Dim ha As New Charting.HorizontalLineAnnotation
                        ha.IsInfinitive = True
                        ha.ClipToChartArea = oChart.ChartAreas(0).Name
                        ha.LineColor = Color.Gray
                        ha.LineDashStyle = Charting.ChartDashStyle.Solid
                        ha.AxisY = oChart.ChartAreas(0).AxisY
                        ha.Y = inp.Values(i, 1)
                        ha.Width = 1
                        oChart.Annotations.Add(ha)

                        ' Running extremes of both rows, used later to fit the axes.
                        If (minX > inp.Values(i, 0)) Then
                            minX = inp.Values(i, 0)
                        End If
                        If (maxX < inp.Values(i, 0)) Then
                            maxX = inp.Values(i, 0)
                        End If
                        If (minY > inp.Values(i, 1)) Then
                            minY = inp.Values(i, 1)
                        End If
                        If (maxY < inp.Values(i, 1)) Then
                            maxY = inp.Values(i, 1)
                        End If

                    Next
                    ' The raw reading is compared with the integer CalTable, while its scaled form
                    ' is compared with Values.
                    Dim RawValue As Double = inp.RawData
                    ' The raw reading is an integer, and XType gives the top row's decimal places.
                    ' Scaling puts it in the same units as Values, for interpolating and for the
                    ' live point: with "F1", raw 1234 becomes 123.4. Any other XType leaves it
                    ' unscaled.
                    Dim ScaledValue As Double = RawValue
                    Select Case inp.XType
                        Case "F0"
                        Case "F1"
                            ScaledValue = RawValue / 10.0
                        Case "F2"
                            ScaledValue = RawValue / 100.0
                        Case "F3"
                            ScaledValue = RawValue / 1000.0
                    End Select
                    ' y stays 0 if no segment claims the reading, which happens only when the loop
                    ' ends without hitting any Exit For.
                    Dim y As Double
                    For i As Integer = 0 To 10
                        ' CalTable is flat, holding the top row followed by the bottom row, so
                        ' Length/2 - 1 is the last top-row column (10 for 22 entries). A reading
                        ' not matched by any earlier segment therefore takes the last point's
                        ' output.
                        If i = inp.m_Input.CalTable.Length / 2 - 1 Then
                            y = inp.Values(i, 1)
                            Exit For
                        End If
                        ' In a rising segment, a reading inside [CalTable(i), CalTable(i+1)) is
                        ' interpolated, and a reading below CalTable(i) takes column i's output;
                        ' at i = 0 this holds readings under the first point. Equal neighbours
                        ' match neither branch, so the loop moves on.
                        If inp.m_Input.CalTable(i) < inp.m_Input.CalTable(i + 1) Then

                            ' The bracket test uses raw integers against CalTable, but the formula
                            ' uses the scaled reading against Values; the two agree when the top
                            ' row of Values is CalTable scaled by the same XType.
                            If (RawValue >= inp.m_Input.CalTable(i) AndAlso RawValue < inp.m_Input.CalTable(i + 1)) Then
                                ' This is straight-line interpolation between columns i and i+1.
                                ' With (100, 0) and (200, 50) and ScaledValue 150, y = (150 - 100)
                                ' * 50 / 100 + 0 = 25.
                                y = ((ScaledValue - inp.Values(i, 0)) * (inp.Values(i + 1, 1) - inp.Values(i, 1)) / (inp.Values(i + 1, 0) - inp.Values(i, 0))) + inp.Values(i, 1)
                                Exit For
                            ElseIf RawValue < inp.m_Input.CalTable(i) Then
                                'beyond last point
                                y = inp.Values(i, 1)
                                Exit For
                            End If
                        ElseIf inp.m_Input.CalTable(i) > inp.m_Input.CalTable(i + 1) Then
                            If RawValue > inp.m_Input.CalTable(i) Then
                                y = inp.Values(i, 1)
                                Exit For
                            ElseIf RawValue <= inp.m_Input.CalTable(i) AndAlso RawValue > inp.m_Input.CalTable(i + 1) Then
                                y = ((ScaledValue - inp.Values(i, 0)) * (inp.Values(i + 1, 1) - inp.Values(i, 1)) / (inp.Values(i + 1, 0) - inp.Values(i, 0))) + inp.Values(i, 1)
                                Exit For
                            End If
                        End If
                    Next
                    ' Keeps each axis span positive. If all X values are 0, maxX becomes 1 and
                    ' minX stays 0; if all are 5, maxX stays 5 and minX becomes 4.
                    If maxX = 0 Then
                        maxX = 1
                    End If
                    If minX >= maxX Then
                        minX = maxX - 1
                    End If
                    If maxY = 0 Then
                        maxY = 1
                    End If
                    If minY >= maxY Then
                        minY = maxY - 1
                    End If
                    ' The axis bounds come straight from the data, so the curve fills the chart
                    ' area.
                    oChart.ChartAreas(0).AxisX.Minimum = minX
                    oChart.ChartAreas(0).AxisX.Maximum = maxX
                    oChart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
                    oChart.ChartAreas(0).AxisX.MinorGrid.Enabled = False
                    oChart.ChartAreas(0).AxisX.LabelStyle.Angle = -45
                    oChart.ChartAreas(0).AxisY.Minimum = minY
                    oChart.ChartAreas(0).AxisY.Maximum = maxY
                    oChart.ChartAreas(0).AxisY.MajorGrid.Enabled = False
                    oChart.ChartAreas(0).AxisY.MinorGrid.Enabled = False
                    oChart.ChartAreas(0).AxisY.LabelStyle.Angle = 0
                    ' The chart background follows the form's colour.
                    oChart.BackColor = Me.BackColor
                    oChart.ChartAreas(0).AxisX.LabelStyle.IsStaggered = False
                    ' Only MainTable gets the value labels, the live point and SetValue; the
                    ' CompTable chart shows just the curve and its grid lines.
                    If oTable.Name = "MainTable" Then
                        ' This label is scaled by MainTable.xFormat, whereas the live point uses
                        ' inp.XType. Example: raw 1234 with "F2" shows "12.34" followed by the X
                        ' label. A format outside the four cases leaves the label text unchanged.
                        Select Case MainTable.xFormat
                            Case "F0"
                                ValueXLbl.Text = RawValue.ToString(MainTable.xFormat) & " " & MainTable.XLabel
                            Case "F1"
                                ValueXLbl.Text = (RawValue / 10.0).ToString(MainTable.xFormat) & " " & MainTable.XLabel
                            Case "F2"
                                ValueXLbl.Text = (RawValue / 100.0).ToString(MainTable.xFormat) & " " & MainTable.XLabel
                            Case "F3"
                                ValueXLbl.Text = (RawValue / 1000.0).ToString(MainTable.xFormat) & " " & MainTable.XLabel
                        End Select
                        With ValueYLbl
                            ' The number of decimals follows the divider: 1, 10, 100 and 1000 give
                            ' 0 to 3 places, so with Divider 100, y = 12.345 shows as "12.35"
                            ' followed by the units.
                            Select Case inp.Divider
                                Case 1
                                    ValueYLbl.Text = y.ToString("F0")
                                Case 10
                                    ValueYLbl.Text = y.ToString("F1")
                                Case 100
                                    ValueYLbl.Text = y.ToString("F2")
                                Case 1000
                                    ValueYLbl.Text = y.ToString("F3")
                            End Select
                            .Text = .Text & " " & inp.Units
                            ' The live point sits at the scaled reading and the interpolated
                            ' output, so it lies on the plotted curve when the two scalings agree.
                            oChart.Series(1).Points.AddXY(ScaledValue, y)
                            SetValue = RawValue
                        End With
                    End If
                End If
            Next

            ' This checks the grid's own top row, not the input's, so it reflects what the grid
            ' currently shows; a range failure below replaces this message.
            If CheckMonotonic(oTable) = False Then
                Msg = "Top line is not monotonic"
            Else
                Msg = ""
            End If

            Dim RangeOK As Boolean = True
            Dim Negative As Boolean = False
            ' The output range times the divider gives the integers sent on CAN. Example: Divider
            ' 10 with y from -5 to 4000 gives -50 and 40000; the minimum is negative, so the
            ' signed limit 32767 applies and the range fails. Products beyond the Integer range
            ' make CInt throw OverflowException.
            Dim minCanX As Integer = CInt(minY * OutDivider)
            Dim maxCanX As Integer = CInt(maxY * OutDivider)

            ' A negative minimum selects the signed 16-bit range; otherwise the unsigned limit of
            ' 65535 applies.
            If minCanX < 0 Then
                Negative = True
                If minCanX < -32768 Then
                    RangeOK = False
                End If
                If maxCanX > 32767 Then
                    RangeOK = False
                End If
            ElseIf maxCanX > 65535 Then
                RangeOK = False
            End If
            ' A divider other than 1, 10, 100 or 1000 matches no case, leaving Msg as set above.
            If Not RangeOK Then
                If Negative Then
                    Select Case OutDivider
                        Case 1
                            Msg = "Values must be between -32768 and 32767 for CAN Tx"
                        Case 10
                            Msg = "Values must be between -3276.8 and 3276.7 for CAN Tx"
                        Case 100
                            Msg = "Values must be between -327.68 and 327.67 for CAN Tx"
                        Case 1000
                            Msg = "Values must be between -32.768 and 32.767 for CAN Tx"
                    End Select
                Else
                    Select Case OutDivider
                        Case 1
                            Msg = "Values must be between 0 and 65535 for CAN Tx"
                        Case 10
                            Msg = "Values must be between 0 and 6553.5 for CAN Tx"
                        Case 100
                            Msg = "Values must be between 0 and 655.35 for CAN Tx"
                        Case 1000
                            Msg = "Values must be between 0 and 65.535 for CAN Tx"
                    End Select
                End If
            End If
            ' The message annotation is added even when Msg is empty, which keeps a single, blank
            ' annotation on a valid chart.
            Dim ra As New Charting.RectangleAnnotation
            ra.ForeColor = Color.Red
            ra.LineWidth = 0
            ra.BackColor = Color.Transparent
            oChart.Annotations.Add(ra)
            ' Unanchored annotation positions are percentages of the chart, so Y = 2 puts the text
            ' near the top.
            ra.Y = 2
            ra.Text = Msg
            Dim g As Graphics = oChart.CreateGraphics()
            Dim size As SizeF = g.MeasureString(Msg, oChart.Font)
            g.Dispose()
            ' Right-aligns the text. Example: text 150 px wide on a 600 px chart gives 150 * 100 /
            ' 600 = 25, so X = 75.
            ra.X = 100 - CInt((size.Width * 100 / oChart.Width))
        End If
    End Sub

    ''' <summary>
    ''' Draws the main chart once and then extends both grids' context menus with copy and invert
    ''' entries; running it a second time would add the entries again. It reads FlashCfg without a
    ''' null check, so the owner must have it set.
    ''' </summary>
    Public Sub CalibrationTableShown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ReloadChart(MainTable, MainChart)

        MainTable.ContextMenuStrip.Items.Add(New ToolStripSeparator)
        CompTable.ContextMenuStrip.Items.Add(New ToolStripSeparator)

        ' Items.Add(String) creates a ToolStripMenuItem, which is why the code later casts to it
        ' to reach DropDownItems. Tag names the grid, so the shared handlers can tell which grid
        ' was used.
        m_CpyTo_Main = MainTable.ContextMenuStrip.Items.Add("Copy To")
        m_CpyTo_Main.Tag = "MainTable"
        m_CpyFrom_Main = MainTable.ContextMenuStrip.Items.Add("Copy Frm")
        m_CpyTo_Main.Tag = "MainTable"
        'add individual items
        MainTable.ContextMenuStrip.Items.Add(New ToolStripSeparator)
        m_InvTop_Main = MainTable.ContextMenuStrip.Items.Add("Invert Top Line")
        m_InvTop_Main.Tag = "MainTable"
        MainTable.ContextMenuStrip.Items.Add(New ToolStripSeparator)
        m_InvBot_Main = MainTable.ContextMenuStrip.Items.Add("Invert Bottom Line")
        m_InvBot_Main.Tag = "MainTable"
        ' Adds one copy-from and one copy-to sub-item for every other input, each showing the
        ' input's name; the handlers match that text against m_Inputs. The list is fixed at the
        ' moment Shown runs.
        For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
            If i.Name <> MainTable.CtlName Then
                Dim copyFromItem As ToolStripItem
                Dim copyToItem As ToolStripItem
                copyFromItem = DirectCast(m_CpyFrom_Main, ToolStripMenuItem).DropDownItems.Add(i.Name)
                copyFromItem.Tag = "MainTable"
                AddHandler copyFromItem.Click, AddressOf Me.HandleCopyFrom
                copyToItem = DirectCast(m_CpyTo_Main, ToolStripMenuItem).DropDownItems.Add(i.Name)
                copyToItem.Tag = "MainTable"

                AddHandler copyToItem.Click, AddressOf Me.HandleCopyTo
            End If
        Next
        ' These handlers are removed again in FormClosing through the stored fields.
        AddHandler m_InvTop_Main.Click, AddressOf Me.HandleInvTop
        AddHandler m_InvBot_Main.Click, AddressOf Me.HandleInvBot

        m_CpyTo_Comp = CompTable.ContextMenuStrip.Items.Add("Copy To")
        m_CpyTo_Comp.Tag = "CompTable"
        m_CpyFrom_Comp = CompTable.ContextMenuStrip.Items.Add("Copy Frm")
        m_CpyTo_Comp.Tag = "CompTable"
        'add individual items
        CompTable.ContextMenuStrip.Items.Add(New ToolStripSeparator)
        m_InvTop_Comp = CompTable.ContextMenuStrip.Items.Add("Invert Top Line")
        m_InvTop_Comp.Tag = "CompTable"
        CompTable.ContextMenuStrip.Items.Add(New ToolStripSeparator)
        m_InvBot_Comp = CompTable.ContextMenuStrip.Items.Add("Invert Bottom Line")
        m_InvBot_Comp.Tag = "CompTable"
        ' Excludes whichever input CompTable is linked to when the form is shown.
        For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
            If i.Name <> CompTable.CtlName Then
                Dim copyFromItem As ToolStripItem
                Dim copyToItem As ToolStripItem
                copyFromItem = DirectCast(m_CpyFrom_Comp, ToolStripMenuItem).DropDownItems.Add(i.Name)
                copyFromItem.Tag = "CompTable"
                AddHandler copyFromItem.Click, AddressOf Me.HandleCopyFrom
                copyToItem = DirectCast(m_CpyTo_Comp, ToolStripMenuItem).DropDownItems.Add(i.Name)
                copyToItem.Tag = "CompTable"

                AddHandler copyToItem.Click, AddressOf Me.HandleCopyTo
            End If
        Next
        AddHandler m_InvTop_Comp.Click, AddressOf Me.HandleInvTop
        AddHandler m_InvBot_Comp.Click, AddressOf Me.HandleInvBot
    End Sub

    ''' <summary>
    ''' Copies Divider and Table from the grid's linked input into the input named by the clicked
    ''' sub-item, then rebuilds the configuration. Neither grid is reassigned here; the charts pick
    ''' up the change on the next timer tick.
    ''' </summary>
    Public Sub HandleCopyTo(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TargetTable As InterpTable = Nothing
        Dim TargetChart As Charting.Chart
        Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
            Case "MainTable"
                TargetTable = MainTable
                TargetChart = MainChart
            Case "CompTable"
                TargetTable = CompTable
                TargetChart = CompChart
        End Select
        If TargetTable.CtlName <> "" Then
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                ' The sub-item's text is the target input's name, while its Tag names the grid
                ' whose input is the source.
                If i.Name = DirectCast(sender, ToolStripDropDownItem).Text Then
                    For Each t As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                        If t.Name = TargetTable.CtlName Then
                            i.Divider = DeepClone(t.Divider)
                            i.Table = DeepClone(t.Table)
                            DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Does the reverse of HandleCopyTo: the clicked input's Divider and Table go into the grid's
    ''' linked input, and the grid is refilled with the source's Values so it shows the copied curve
    ''' immediately.
    ''' </summary>
    Public Sub HandleCopyFrom(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TargetTable As InterpTable = Nothing
        Dim TargetChart As Charting.Chart
        Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
            Case "MainTable"
                TargetTable = MainTable
                TargetChart = MainChart
            Case "CompTable"
                TargetTable = CompTable
                TargetChart = CompChart
        End Select
        If TargetTable.CtlName <> "" Then
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If i.Name = DirectCast(sender, ToolStripDropDownItem).Text Then
                    For Each t As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                        If t.Name = TargetTable.CtlName Then
                            t.Divider = DeepClone(i.Divider)
                            t.Table = DeepClone(i.Table)
                            TargetTable.Values = DeepClone(i.Values)
                            DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reverses the order of the top row (CalTable indexes 0 to 10), re-feeds both rows to the
    ''' input through UpdateValues, refills the grid and redraws. Example: 0, 100, ..., 1000 becomes
    ''' 1000, ..., 100, 0, so a rising curve becomes a falling one.
    ''' </summary>
    Public Sub HandleInvTop(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TargetTable As InterpTable = Nothing
        Dim TargetChart As Charting.Chart = Nothing
        Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
            Case "MainTable"
                TargetTable = MainTable
                TargetChart = MainChart
            Case "CompTable"
                TargetTable = CompTable
                TargetChart = CompChart
        End Select


        If TargetTable.CtlName <> "" Then
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If i.Name = TargetTable.CtlName Then
                    ' t keeps the original order while CalTable is overwritten; reversing in place
                    ' without it would read entries already replaced.
                    Dim t As Integer() = DeepClone(i.m_Input.CalTable)
                    For k As Integer = 0 To 10
                        i.m_Input.CalTable(k) = t(10 - k)
                    Next
                    Dim ConfigStr As String = ""
                    ' Index y * 11 + x assumes 22 entries, the top row first. The top row is
                    ' written as raw integers and the bottom row is divided by Divider, e.g. 1234
                    ' with Divider 10 is written as "123.4".
                    For y As Integer = 0 To 1
                        For x As Integer = 0 To 10
                            If y = 1 Then
                                ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                            Else
                                ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                            End If
                        Next
                    Next
                    ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                    i.UpdateValues(ConfigStr)
                    TargetTable.Values = i.Values
                End If
            Next
            DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)
            ReloadChart(TargetTable, TargetChart)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as HandleInvTop, but reverses the bottom row (indexes 11 to 21): index 11 takes
    ''' the old 21 and index 21 takes the old 11.
    ''' </summary>
    Public Sub HandleInvBot(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TargetTable As InterpTable = Nothing
        Dim TargetChart As Charting.Chart = Nothing
        Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
            Case "MainTable"
                TargetTable = MainTable
                TargetChart = MainChart
            Case "CompTable"
                TargetTable = CompTable
                TargetChart = CompChart
        End Select
        If TargetTable.CtlName <> "" Then
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If i.Name = TargetTable.CtlName Then
                    Dim t As Integer() = DeepClone(i.m_Input.CalTable)
                    For k As Integer = 11 To 21
                        i.m_Input.CalTable(k) = t(21 - (k - 11))
                    Next
                    Dim ConfigStr As String = ""
                    For y As Integer = 0 To 1
                        For x As Integer = 0 To 10
                            If y = 1 Then
                                ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                            Else
                                ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                            End If
                        Next
                    Next
                    ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                    i.UpdateValues(ConfigStr)
                    TargetTable.Values = i.Values
                End If
            Next
            DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)
            ReloadChart(TargetTable, TargetChart)
        End If


    End Sub
    ''' <summary>
    ''' Mirrors the left half of the bottom row onto the right half in place. Writes to indexes 21
    ''' down to 16 finish before indexes 17 to 21 are read back, so the left half is kept. Example:
    ''' 1 to 11 becomes 1,2,3,4,5,6,5,4,3,2,1. Errors are logged, and the configuration is not
    ''' rebuilt here.
    ''' </summary>
    Public Sub HandleMirrBotLR(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim TargetTable As InterpTable = Nothing
            Dim TargetChart As Charting.Chart = Nothing
            Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
                Case "MainTable"
                    TargetTable = MainTable
                    TargetChart = MainChart
                Case "CompTable"
                    TargetTable = CompTable
                    TargetChart = CompChart
            End Select
            If TargetTable.CtlName <> "" Then
                For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                    If i.Name = TargetTable.CtlName Then

                        For k As Integer = 11 To 21
                            i.m_Input.CalTable(21 - k + 11) = i.m_Input.CalTable(k)
                        Next
                        Dim ConfigStr As String = ""
                        For y As Integer = 0 To 1
                            For x As Integer = 0 To 10
                                If y = 1 Then
                                    ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                                Else
                                    ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                                End If
                            Next
                        Next
                        ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                        i.UpdateValues(ConfigStr)
                        TargetTable.Values = i.Values
                    End If
                Next

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Running downward mirrors the right half onto the left half instead. Example: 1 to 11 becomes
    ''' 11,10,9,8,7,6,7,8,9,10,11.
    ''' </summary>
    Public Sub HandleMirrBotRL(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim TargetTable As InterpTable = Nothing
            Dim TargetChart As Charting.Chart = Nothing
            Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
                Case "MainTable"
                    TargetTable = MainTable
                    TargetChart = MainChart
                Case "CompTable"
                    TargetTable = CompTable
                    TargetChart = CompChart
            End Select
            If TargetTable.CtlName <> "" Then
                For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                    If i.Name = TargetTable.CtlName Then

                        For k As Integer = 21 To 11 Step -1
                            i.m_Input.CalTable(21 - k + 11) = i.m_Input.CalTable(k)
                        Next
                        Dim ConfigStr As String = ""
                        For y As Integer = 0 To 1
                            For x As Integer = 0 To 10
                                If y = 1 Then
                                    ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                                Else
                                    ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                                End If
                            Next
                        Next
                        ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                        i.UpdateValues(ConfigStr)
                        TargetTable.Values = i.Values
                    End If
                Next

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the right half to the left half with the sign flipped; the middle entry (index 16) is
    ''' negated by its own step. Example: 1 to 11 becomes -11,-10,-9,-8,-7,-6,7,8,9,10,11. Errors
    ''' are logged.
    ''' </summary>
    Public Sub HandleMirrSignInvBotRL(ByVal senders As Object, ByVal e As System.EventArgs)
        Try
            Dim TargetTable As InterpTable = Nothing
            Dim TargetChart As Charting.Chart = Nothing
            Select Case DirectCast(senders, ToolStripMenuItem).Tag.ToString
                Case "MainTable"
                    TargetTable = MainTable
                    TargetChart = MainChart
                Case "CompTable"
                    TargetTable = CompTable
                    TargetChart = CompChart
            End Select
            If TargetTable.CtlName <> "" Then
                For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                    If i.Name = TargetTable.CtlName Then

                        For k As Integer = 21 To 11 Step -1
                            i.m_Input.CalTable(21 - k + 11) = -i.m_Input.CalTable(k)
                        Next
                        Dim ConfigStr As String = ""
                        For y As Integer = 0 To 1
                            For x As Integer = 0 To 10
                                If y = 1 Then
                                    ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                                Else
                                    ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                                End If
                            Next
                        Next
                        ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                        i.UpdateValues(ConfigStr)
                        TargetTable.Values = i.Values
                    End If
                Next

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the right half from the negated left half, and the middle entry is again negated.
    ''' Example: 1 to 11 becomes 1,2,3,4,5,-6,-5,-4,-3,-2,-1.
    ''' </summary>
    Public Sub HandleMirrSignInvBotLR(ByVal senders As Object, ByVal e As System.EventArgs)
        Try
            Dim TargetTable As InterpTable = Nothing
            Dim TargetChart As Charting.Chart = Nothing
            Select Case DirectCast(senders, ToolStripMenuItem).Tag.ToString
                Case "MainTable"
                    TargetTable = MainTable
                    TargetChart = MainChart
                Case "CompTable"
                    TargetTable = CompTable
                    TargetChart = CompChart
            End Select
            If TargetTable.CtlName <> "" Then
                For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                    If i.Name = TargetTable.CtlName Then

                        For k As Integer = 21 To 11 Step -1
                            i.m_Input.CalTable(k) = -i.m_Input.CalTable(21 - k + 11)
                        Next
                        Dim ConfigStr As String = ""
                        For y As Integer = 0 To 1
                            For x As Integer = 0 To 10
                                If y = 1 Then
                                    ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                                Else
                                    ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                                End If
                            Next
                        Next
                        ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                        i.UpdateValues(ConfigStr)
                        TargetTable.Values = i.Values
                    End If
                Next

            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Works only on the top row, writing column 10 - k as 5000 minus column k while k runs
    ''' downward, so columns 6 to 10 are kept. Example: 0, 100, ..., 1000 gives 4000, 4100, 4200,
    ''' 4300, 4400, 4500, 600, 700, 800, 900, 1000.
    ''' </summary>
    Public Sub HandleCopyCurve(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim TargetTable As InterpTable = Nothing
            Dim TargetChart As Charting.Chart = Nothing
            Select Case DirectCast(sender, ToolStripMenuItem).Tag.ToString
                Case "MainTable"
                    TargetTable = MainTable
                    TargetChart = MainChart
                Case "CompTable"
                    TargetTable = CompTable
                    TargetChart = CompChart
            End Select
            If TargetTable.CtlName <> "" Then
                For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                    If i.Name = TargetTable.CtlName Then

                        For k As Integer = 10 To 0 Step -1
                            i.m_Input.CalTable(10 - k) = 5000 - i.m_Input.CalTable(k)
                        Next
                        Dim ConfigStr As String = ""
                        For y As Integer = 0 To 1
                            For x As Integer = 0 To 10
                                If y = 1 Then
                                    ConfigStr &= CStr(CDbl(i.m_Input.CalTable(y * 11 + x)) / i.Divider) & ","c
                                Else
                                    ConfigStr &= i.m_Input.CalTable(y * 11 + x) & ","c
                                End If
                            Next
                        Next

                        ConfigStr = ConfigStr.Substring(0, ConfigStr.Length - 1)
                        i.UpdateValues(ConfigStr)
                        TargetTable.Values = i.Values
                    End If
                Next
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Menu items created in the Shown handler, kept so FormClosing can detach their handlers and
    ''' dispose them; they stay Nothing if Shown never ran.
    ''' </summary>
    Private m_CpyTo_Main As ToolStripItem
    Private m_CpyFrom_Main As ToolStripItem
    Private m_InvTop_Main As ToolStripItem
    Private m_InvBot_Main As ToolStripItem
    Private m_CpyTo_Comp As ToolStripItem
    Private m_CpyFrom_Comp As ToolStripItem
    Private m_InvTop_Comp As ToolStripItem
    Private m_InvBot_Comp As ToolStripItem
    ''' <summary>
    ''' Redraws the main chart on every tick so the live point follows RawData. The comparison chart
    ''' and its menu appear only once CompTable is linked to an input.
    ''' </summary>
    Public Sub Timer1Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer1.Tick
        ReloadChart(MainTable, MainChart)
        If CompTable.CtlName <> "" Then
            ReloadChart(CompTable, CompChart)
            CompChart.Visible = True
            CompTable.AllowMenu = True
        Else
            CompChart.Visible = False
            CompTable.AllowMenu = False
        End If
    End Sub
    Public Sub OKCmdClick(ByVal sender As Object, ByVal e As EventArgs) Handles OKCmd.Click
        ' Closing raises FormClosing, which releases the menu items and the timer.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies XType, Divider and Table from MainTable's linked input into the input whose name,
    ''' lower-cased, is "user 2", then rebuilds the configuration.
    ''' </summary>
    Public Sub Button1Click(ByVal sender As Object, ByVal e As EventArgs)
        For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
            If i.Name.ToLower = "user 2" Then
                For Each t As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                    If t.Name = MainTable.CtlName Then
                        i.XType = t.XType
                        i.Divider = t.Divider
                        i.Table = t.Table
                        DirectCast(Owner, ConfigReader).FlashCfg.UpdateConfig(True)
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks that the grid's top row only rises or only falls. Equal values at the start are
    ''' skipped until the first change fixes the direction, after which every later step must
    ''' continue strictly in that direction. Examples: 0, 0, 10, 20 passes; 0, 10, 10 fails; a row
    ''' of all-equal values passes.
    ''' </summary>
    Private Function CheckMonotonic(ByVal oTable As InterpTable) As Boolean


        Dim direction As Integer = 0 ' 0 eq, 1 less, 2 great
        For x As Integer = 0 To 9
            If direction = 0 Then
                If CDbl(oTable.Values(x, 0)) <> CDbl(oTable.Values(x + 1, 0)) Then
                    If CDbl(oTable.Values(x, 0)) < CDbl(oTable.Values(x + 1, 0)) Then
                        direction = 1
                    Else
                        direction = 2
                    End If
                End If
            Else
                If direction = 1 Then
                    If Not (CDbl(oTable.Values(x, 0)) < CDbl(oTable.Values(x + 1, 0))) Then
                        CheckMonotonic = False
                        Exit Function
                    End If
                Else
                    If Not (CDbl(oTable.Values(x, 0)) > CDbl(oTable.Values(x + 1, 0))) Then
                        CheckMonotonic = False
                        Exit Function
                    End If
                End If
            End If
        Next
        CheckMonotonic = True

    End Function

    ''' <summary>
    ''' Pressing lowercase "s" in MainTable writes the last raw reading into the highlighted top-row
    ''' cell, which captures the current input as a calibration point.
    ''' </summary>
    Public Sub IntTblKeyPress(ByVal sender As Object, ByVal e As Windows.Forms.KeyPressEventArgs) Handles MainTable.KeyPress, CompTable.KeyPress
        If DirectCast(sender, InterpTable).Name = "MainTable" AndAlso e.KeyChar = "s"c Then
            MainTable.SetTopValueAtHighlight(SetValue.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Switches the form between its two widths, refilling the comparison list with every input
    ''' name when it widens; any width other than the narrow one is treated as wide and is narrowed.
    ''' </summary>
    Private Sub CompExpand_Click(sender As Object, e As System.EventArgs) Handles CompExpand.Click
        If Me.Width = 461 Then
            Me.Width = 915
            Me.CompExpand.Text = "<<"
            Me.CompCombo.Items.Clear()
            For Each i As Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                Me.CompCombo.Items.Add(i.Name)
            Next
        Else
            Me.Width = 461
            Me.CompExpand.Text = ">>"
        End If
    End Sub

    ''' <summary>
    ''' Links CompTable to the chosen input by setting CtlName, plots that input the same way
    ''' ReloadChart does (without the live point or the checks), and picks the grid formats. Its
    ''' XType choice also sets how ReloadChart scales that input's raw reading.
    ''' </summary>
    Private Sub CompCombo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CompCombo.SelectedIndexChanged
        Dim RefGain As Single
        Dim minY As Double = Double.MaxValue
        Dim maxY As Double = Double.MinValue
        Dim minX As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        CompChart.Series(0).Points.Clear()
        CompChart.Series(1).Points.Clear()
        CompChart.Annotations.Clear()

        If DirectCast(Owner, ConfigReader).FlashCfg IsNot Nothing Then
            For Each inp As ZenroZa.Input In DirectCast(Owner, ConfigReader).FlashCfg.m_Inputs
                If inp.Name = Me.CompCombo.Text Then
                    ' Once CtlName is set, the next timer tick shows CompChart and redraws it
                    ' through ReloadChart.
                    Me.CompTable.CtlName = Me.CompCombo.Text
                    For i As Integer = 0 To 10
                        CompChart.Series(0).Points.AddXY(CDbl(inp.Values(i, 0)), CDbl(inp.Values(i, 1)))
                        Dim va As New Charting.VerticalLineAnnotation
                        va.IsInfinitive = True
                        va.ClipToChartArea = CompChart.ChartAreas(0).Name
                        va.LineColor = Color.Gray
                        va.LineDashStyle = Charting.ChartDashStyle.Solid
                        va.AxisX = CompChart.ChartAreas(0).AxisX
                        va.X = inp.Values(i, 0)
                        va.Width = 1
                        CompChart.Annotations.Add(va)
                        Dim ha As New Charting.HorizontalLineAnnotation
                        ha.IsInfinitive = True
                        ha.ClipToChartArea = CompChart.ChartAreas(0).Name
                        ha.LineColor = Color.Gray
                        ha.LineDashStyle = Charting.ChartDashStyle.Solid
                        ha.AxisY = CompChart.ChartAreas(0).AxisY
                        ha.Y = inp.Values(i, 1)
                        ha.Width = 1
                        CompChart.Annotations.Add(ha)

                        If (minX > inp.Values(i, 0)) Then
                            minX = inp.Values(i, 0)
                        End If
                        If (maxX < inp.Values(i, 0)) Then
                            maxX = inp.Values(i, 0)
                        End If
                        If (minY > inp.Values(i, 1)) Then
                            minY = inp.Values(i, 1)
                        End If
                        If (maxY < inp.Values(i, 1)) Then
                            maxY = inp.Values(i, 1)
                        End If

                    Next
                    ' The X label is the unit of the input's source, looked up from the source
                    ' address by name.
                    CompTable.XLabel = DirectCast(Owner, ConfigReader).FlashCfg.GetSourceUnit(DirectCast(Owner, ConfigReader).FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    CompTable.YLabel = inp.Units

                    ' The grid dimensions are set to 11 by 2 before Values is assigned, matching
                    ' the 11-column layout used everywhere here.
                    CompTable.xDimension = 11
                    CompTable.yDimension = 2
                    RefGain = DirectCast(Owner, ConfigReader).FlashCfg.GetSourceGain(DirectCast(Owner, ConfigReader).FlashCfg.GetSourceNameFromAddress(inp.Source), False)
                    ' Derives the X decimals from the source gain: [0.2, 1.0] gives F0, below that
                    ' down to 0.099 gives F1, down to 0.0099 gives F2, and anything smaller gives
                    ' F3. A gain above 1.0 fails the first test and lands in F1; e.g. 2.0 gives
                    ' F1.
                    If RefGain <= 1.0 AndAlso RefGain >= 0.2 Then
                        CompTable.xFormat = "F0"
                        inp.XType = "F0"
                    ElseIf RefGain >= 0.099 Then
                        CompTable.xFormat = "F1"
                        inp.XType = "F1"
                    ElseIf RefGain >= 0.0099 Then
                        CompTable.xFormat = "F2"
                        inp.XType = "F2"
                    Else
                        CompTable.xFormat = "F3"
                        inp.XType = "F3"
                    End If
                    ' Derives the Y decimals from the divider: up to 1 gives F0, up to 99 F1, up
                    ' to 999 F2, up to 9999 F3; above 9999 the format is left unchanged.
                    If inp.Divider <= 1 Then
                        CompTable.yFormat = "F0"
                    ElseIf inp.Divider <= 99 Then
                        CompTable.yFormat = "F1"
                    ElseIf inp.Divider <= 999 Then
                        CompTable.yFormat = "F2"
                    ElseIf inp.Divider <= 9999 Then
                        CompTable.yFormat = "F3"
                    End If
                    CompTable.Values = inp.Values

                End If
            Next
            ' Applies the same axis-span guards as ReloadChart.
            If maxX = 0 Then
                maxX = 1
            End If
            If minX >= maxX Then
                minX = maxX - 1
            End If
            If maxY = 0 Then
                maxY = 1
            End If
            If minY >= maxY Then
                minY = maxY - 1
            End If
            CompChart.ChartAreas(0).AxisX.Minimum = minX
            CompChart.ChartAreas(0).AxisX.Maximum = maxX
            CompChart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
            CompChart.ChartAreas(0).AxisX.MinorGrid.Enabled = False
            CompChart.ChartAreas(0).AxisX.LabelStyle.Angle = -45
            CompChart.ChartAreas(0).AxisY.Minimum = minY
            CompChart.ChartAreas(0).AxisY.Maximum = maxY
            CompChart.ChartAreas(0).AxisY.MajorGrid.Enabled = False
            CompChart.ChartAreas(0).AxisY.MinorGrid.Enabled = False
            CompChart.ChartAreas(0).AxisY.LabelStyle.Angle = 0
            CompChart.BackColor = Me.BackColor
            CompChart.ChartAreas(0).AxisX.LabelStyle.IsStaggered = False
        End If
    End Sub

    ''' <summary>
    ''' Detaches and disposes every stored menu item, clearing each drop-down after its handlers are
    ''' removed. The IsNot Nothing checks let this run even if Shown never built the items.
    ''' </summary>
    Private Sub CalibrationTable_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_CpyFrom_Main IsNot Nothing Then
            ' Only strings were added to these drop-downs, so every entry is a ToolStripMenuItem,
            ' as this loop requires.
            For Each tbtn As ToolStripMenuItem In DirectCast(m_CpyFrom_Main, ToolStripMenuItem).DropDownItems
                RemoveHandler tbtn.Click, AddressOf Me.HandleCopyFrom
            Next
            DirectCast(m_CpyFrom_Main, ToolStripMenuItem).DropDownItems.Clear()

            m_CpyFrom_Main.Dispose()
            m_CpyFrom_Main = Nothing
        End If
        If m_CpyTo_Main IsNot Nothing Then
            For Each tbtn As ToolStripMenuItem In DirectCast(m_CpyTo_Main, ToolStripMenuItem).DropDownItems
                RemoveHandler tbtn.Click, AddressOf Me.HandleCopyTo
            Next
            DirectCast(m_CpyTo_Main, ToolStripMenuItem).DropDownItems.Clear()

            m_CpyTo_Main.Dispose()
            m_CpyTo_Main = Nothing
        End If
        If m_InvTop_Main IsNot Nothing Then
            RemoveHandler m_InvTop_Main.Click, AddressOf Me.HandleInvTop
            m_InvTop_Main.Dispose()
            m_InvTop_Main = Nothing
        End If
        If m_InvBot_Main IsNot Nothing Then
            RemoveHandler m_InvBot_Main.Click, AddressOf Me.HandleInvBot
            m_InvBot_Main.Dispose()
            m_InvBot_Main = Nothing
        End If
        If m_CpyFrom_Comp IsNot Nothing Then
            For Each tbtn As ToolStripMenuItem In DirectCast(m_CpyFrom_Comp, ToolStripMenuItem).DropDownItems
                RemoveHandler tbtn.Click, AddressOf Me.HandleCopyFrom
            Next
            DirectCast(m_CpyFrom_Comp, ToolStripMenuItem).DropDownItems.Clear()

            m_CpyFrom_Comp.Dispose()
            m_CpyFrom_Comp = Nothing
        End If
        If m_CpyTo_Comp IsNot Nothing Then
            For Each tbtn As ToolStripMenuItem In DirectCast(m_CpyTo_Comp, ToolStripMenuItem).DropDownItems
                RemoveHandler tbtn.Click, AddressOf Me.HandleCopyTo
            Next
            DirectCast(m_CpyTo_Comp, ToolStripMenuItem).DropDownItems.Clear()

            m_CpyTo_Comp.Dispose()
            m_CpyTo_Comp = Nothing
        End If
        If m_InvTop_Comp IsNot Nothing Then
            RemoveHandler m_InvTop_Comp.Click, AddressOf Me.HandleInvTop
            m_InvTop_Comp.Dispose()
            m_InvTop_Comp = Nothing
        End If
        If m_InvBot_Comp IsNot Nothing Then
            RemoveHandler m_InvBot_Comp.Click, AddressOf Me.HandleInvBot
            m_InvBot_Comp.Dispose()
            m_InvBot_Comp = Nothing
        End If

        ' The timer is stopped and disposed so that no tick redraws a chart on a form that is
        ' closing.
        If timer1 IsNot Nothing Then
            timer1.Enabled = False
            timer1.Dispose()
            timer1 = Nothing
        End If

    End Sub
End Class
