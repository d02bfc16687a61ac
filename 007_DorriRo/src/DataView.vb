Imports WeifenLuo.WinFormsUI.Docking
Imports ZedGraph
Imports BrightIdeasSoftware
Imports System.Drawing.Drawing2D
Imports ZalviRio
Imports System.IO
Imports System.Globalization
Imports System.Collections.Generic
Imports System.Windows.Forms.ListViewItem
Imports System.Windows.Forms.ToolStripMenuItem
Imports System.Windows.Forms.ToolStripSeparator


Public Class DataView
    Inherits DockContent
    Private Const FILE_FILTER As String = "Data View Template (*.dvt)|*.dvt" ' file extension for template files
    ''' <summary>
    ''' One entry per data column of the open file, in file order; the list view and the lanes use
    ''' these same objects.
    ''' </summary>
    Private Curves As New List(Of DataViewType)
    Private RefPos As Double
    ''' <summary>
    ''' RefPos holds a meaningful value only while RefSet is True.
    ''' </summary>
    Private RefSet As Boolean
    Private RightClickPt As Point
    Private m_Rebuild As Boolean
    Private m_StartPos, m_EndPos, m_Delta As Double
    Private m_FileName As String = ""
    Private m_DirtyTemplate As Boolean = False

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Cursor X Position
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private m_lastxPos As Double
    Private m_lastyPos As Double


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Mouse Click List
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private m_ClickList As New ZedGraph.PointPairList()

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Mouse Click Count
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private m_ClickCount As Integer
    ''' <summary>
    ''' Client X of the previous middle-drag move, used to tell the pan direction.
    ''' </summary>
    Private LastX As Integer

    Public Sub New()
        InitializeComponent()
        'add columns and some setup
        Dim Col As OLVColumn
        ' Column 0 has no aspect and is a square colour swatch as wide as a row is high. Columns 1
        ' and 2 bind to the Name and LiveValue properties of DataViewType.
        Col = OLV.GetColumn(OLV.Columns.Add(New OLVColumn("", "")))
        Col.Width = OLV.RowHeight
        Col.RendererDelegate = AddressOf ColourRenderer
        OLV.Columns(OLV.Columns.Add(New OLVColumn("Name", "Name"))).Width = 150
        OLV.Columns(OLV.Columns.Add(New OLVColumn("Value", "LiveValue"))).Width = 150

        OLV.FullRowSelect = True
        ' OwnerDraw must be on for the swatch RendererDelegate to be called.
        OLV.OwnerDraw = True

        SetupGraph()
    End Sub


    ''Persistence Format
    ''
    ''The following string can be returned to the main application to hold and restore the state of this instance. 
    ''  This string will be passed to the form constructor if it exists from last time.
    ''  This string will be stored per Main project
    ''
    ''Dataview,FileName,StartT,EndT,RvsShow1-6,t_x1,y1,y2,y3,y4,y5,y6,t_x2....
    ''Where t_x1 is an int indicating the pane number followed by labels and YAxis settings delimited by ##

    Public Sub New(ByVal Persist As String)
        Me.New()
        ' Any failure is logged and swallowed, so the window still opens with whatever had loaded.
        Try
            Dim Tokens() As String = Persist.Split(",")
            Dim Temp As Double
            If Tokens.Length > 1 Then
                If Tokens(1) <> "" Then
                    If IO.File.Exists(Tokens(1)) Then
                        OpenFile(Tokens(1), True)

                        ' Tokens 4 to 9 are the Rvs1..Rvs6 fillers written by GetPersistString, so
                        ' trace entries start at index 10. Traces load before the saved X range is
                        ' applied, so the range below overrides the one AddNewTraceToPane sets.
                        For x As Integer = 10 To Tokens.Length - 1
                            If Tokens(x) <> "" Then
                                LoadTraces(Tokens(x))
                            End If
                        Next
                        If Double.TryParse(Tokens(2), NumberStyles.Float, CultureInfo.InvariantCulture, Temp) Then
                            PosInf.BandMin = Temp
                            For Each p As GraphPane In ZG1.MasterPane.PaneList
                                p.XAxis.Scale.Min = Temp
                            Next
                        End If
                        If Double.TryParse(Tokens(3), NumberStyles.Float, CultureInfo.InvariantCulture, Temp) Then
                            PosInf.BandMax = Temp

                            For Each p As GraphPane In ZG1.MasterPane.PaneList
                                p.XAxis.Scale.Max = Temp
                            Next

                        End If

                    Else
                        If MessageBox.Show("The file " & Tokens(1) & " cannot be found would you like to browse for it?", "File missing", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Dim opnfile As New OpenFileDialog
                            opnfile.Filter = "Comma Seperated Value Files (*.csv)|*.csv"
                            opnfile.InitialDirectory = IO.Path.GetDirectoryName(Tokens(1))
                            If opnfile.ShowDialog = Windows.Forms.DialogResult.OK Then
                                OpenFile(opnfile.FileName, True)
                                For x As Integer = 10 To Tokens.Length - 1
                                    If Tokens(x) <> "" Then
                                        LoadTraces(Tokens(x))
                                    End If
                                Next
                                If Double.TryParse(Tokens(2), NumberStyles.Float, CultureInfo.InvariantCulture, Temp) Then
                                    PosInf.BandMin = Temp
                                    For Each p As GraphPane In ZG1.MasterPane.PaneList
                                        p.XAxis.Scale.Min = Temp
                                    Next
                                End If
                                If Double.TryParse(Tokens(3), NumberStyles.Float, CultureInfo.InvariantCulture, Temp) Then
                                    PosInf.BandMax = Temp

                                    For Each p As GraphPane In ZG1.MasterPane.PaneList
                                        p.XAxis.Scale.Max = Temp
                                    Next

                                End If

                            End If
                        End If
                    End If

                End If
            End If
            ZG1.AxisChange()
            ZG1.Refresh()
        Catch ex As Exception
            DebugLog.Instance().LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses a string and add the traces to the desired panes
    ''' </summary>
    ''' <param name="TraceLine">string containg the traces: PaneNumber##TraceName##Colour##YMin##YMax,</param>
    ''' <remarks></remarks>
    Public Sub LoadTraces(ByVal TraceLine As String)
        Dim Seps() As String = TraceLine.Split(New String() {"##"}, StringSplitOptions.RemoveEmptyEntries)
        Dim PaneNum As Integer
        Dim TempInt As Integer
        Dim TempDbl As Double
        If Int32.TryParse(Seps(0), PaneNum) Then

            ' Lanes are added until index PaneNum exists. Pane numbers are expected to be 0 to 5,
            ' since TsAddLaneClick adds nothing once six lanes exist.
            While ZG1.MasterPane.PaneList.Count <= PaneNum
                Call TsAddLaneClick(New Object, New System.EventArgs)
            End While

            For Each trace As DataViewType In Curves


                If trace.Name = Seps(1) Then
                    ' Colour and Y limits are applied only when all five fields are present;
                    ' otherwise the trace keeps its current colour and scale. Only the first curve
                    ' with this name is placed, and names not in the open file are skipped.
                    If Seps.Length > 4 Then
                        If Int32.TryParse(Seps(2), TempInt) Then
                            trace.LineColor = System.Drawing.Color.FromArgb(TempInt)
                        End If
                        If Double.TryParse(Seps(3), NumberStyles.Float, CultureInfo.InvariantCulture, TempDbl) Then
                            trace.Min = TempDbl
                        End If
                        If Double.TryParse(Seps(4), NumberStyles.Float, CultureInfo.InvariantCulture, TempDbl) Then
                            trace.Max = TempDbl
                        End If

                    End If
                    AddNewTraceToPane(trace, ZG1.MasterPane.PaneList(PaneNum))
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets the name of the file and creates a template string to be stored for future use.
    ''' </summary>
    ''' <returns>String beginning with dataview, followed by the list of traces and pane numbers followed by the pane they belong to</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetPersistString() As String
        ' The six Rvs fillers keep trace entries at token 10, where the persist constructor reads
        ' them. The X range is taken from the first lane only.
        Return "DataView," & m_FileName & "," & ZG1.GraphPane.XAxis.Scale.Min.ToString(CultureInfo.InvariantCulture) & "," & ZG1.GraphPane.XAxis.Scale.Max.ToString(CultureInfo.InvariantCulture) & ",Rvs1,Rvs2,Rvs3,Rvs4,Rvs5,Rvs6," & GetTracePersistentString()
    End Function

    Private Function GetTracePersistentString() As String
        Dim Out As String = ""
        For i As Integer = 0 To ZG1.MasterPane.PaneList.Count - 1
            For Each C As CurveItem In ZG1.MasterPane.PaneList(i).CurveList
                If C.Label.Text.ToLower <> "cursor" Then
                    ' Each entry is Pane##Name##ARGB##YMin##YMax followed by a comma, e.g.
                    ' "1##RPM##-65536##0##8000," for a red trace in the second lane. Trace names
                    ' must not contain a comma or ##, as these are the separators LoadTraces and
                    ' CheckTraceMatches split on.
                    Out = Out & i.ToString & "##" & C.Label.Text & "##" & C.Color.ToArgb.ToString & "##" & ZG1.MasterPane.PaneList(i).YAxisList(C.YAxisIndex).Scale.Min.ToString(CultureInfo.InvariantCulture) & "##" & ZG1.MasterPane.PaneList(i).YAxisList(C.YAxisIndex).Scale.Max.ToString(CultureInfo.InvariantCulture) & ","

                End If
            Next
        Next
        Return Out
    End Function

    Private Function CheckTraceMatches(ByVal TracesStr As String) As Boolean
        Dim Seps() As String = TracesStr.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
        If TracesStr.Length >= 1 Then
            For X As Integer = 0 To Seps.Length - 1
                For Each dt As DataViewType In Curves
                    ' One matching name anywhere is enough to return True. Each entry needs at
                    ' least two ##-separated fields, or the index (1) raises.
                    If dt.Name = Seps(X).Split(New String() {"##"}, StringSplitOptions.RemoveEmptyEntries)(1) Then
                        Return True
                    End If
                Next
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' changes a cell background to the specified colour
    ''' </summary>
    ''' <param name="e">Event args</param>
    ''' <param name="g">Graphics</param>
    ''' <param name="r">Rect</param>
    ''' <param name="rowObj">Items of the rows</param>
    ''' <returns>void</returns>
    ''' <remarks></remarks>
    Private Function ColourRenderer(ByVal e As EventArgs, ByVal g As Graphics, ByVal r As System.Drawing.Rectangle, ByVal rowObj As Object) As Boolean
        Dim k As DataViewType = rowObj
        Dim b As New SolidBrush(k.LineColor)
        g.FillRectangle(b, r)
        Return True
    End Function

    ''' <summary>
    ''' Sets up the graphs
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupGraph()
        For Each gp As GraphPane In ZG1.MasterPane.PaneList
            SetupGraphPanes(gp)
        Next
        ' Keeps the X axes of all lanes in step when ZedGraph zooms or pans one of them.
        ZG1.IsSynchronizeXAxes = True
        ZG1.MasterPane.InnerPaneGap = 1
        ZG1.BackColor = Color.DarkGray
        AddHandler ZG1.ContextMenuBuilder, New ZedGraphControl.ContextMenuBuilderEventHandler(AddressOf ContextMenuBuilder)
        AddHandler ZG1.ZoomEvent, New ZedGraphControl.ZoomEventHandler(AddressOf MouseZoom)
    End Sub

    ''' <summary>
    ''' Sets the parameters for the specific graph pane
    ''' </summary>
    ''' <param name="ZGP">Graphs pane</param>
    ''' <remarks></remarks>
    Private Sub SetupGraphPanes(ByVal ZGP As GraphPane)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Setup Crosse Hair For Dataview Window
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim CrossHairColour As Integer = Color.White.ToArgb()
        ' Clears the alpha byte and sets it to &H80, so opaque white &HFFFFFFFF becomes
        ' &H80FFFFFF: white at 128 of 255 opacity.
        CrossHairColour = CrossHairColour And Not &HFF000000
        CrossHairColour = CrossHairColour Or &H80000000

        ZGP.Title.Text = "Pane" & ZG1.MasterPane.PaneList.Count
        ZGP.Title.IsVisible = False
        ZGP.Legend.IsHStack = False

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Reduce Legend Font Size
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ZGP.Legend.FontSpec.Size = 7
        ZGP.Legend.Position = LegendPos.InsideTopRight
        ZGP.Legend.IsVisible = False

        'set y axis title
        ZGP.YAxis.Scale.FontSpec.Angle = 180
        ZGP.YAxis.Title.IsVisible = False
        ZGP.YAxis.IsVisible = False
        ZGP.YAxis.MinSpace = 0
        ZGP.YAxis.Scale.Min = 0
        ZGP.YAxis.Scale.Max = 1

        'set minor and major x grids
        ZGP.XAxis.IsVisible = False
        ZGP.XAxis.MajorGrid.IsVisible = True
        ZGP.XAxis.MajorGrid.Color = Color.DarkGray
        ZGP.Chart.Fill.Color = Color.DarkGray
        ZGP.Chart.Fill.Brush = New SolidBrush(Color.DarkGray)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Add Cusror Curve
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim ClickCurve As LineItem
        ' Added first to an empty pane, so the cursor curve is always CurveList(0) and real traces
        ' start at CurveList(1). ZoomOneToOne reads CurveList(1) as the first trace.
        ' Every lane shares m_ClickList, so the click markers appear in all lanes.
        ClickCurve = ZGP.AddCurve("Cursor", m_ClickList, Color.FromArgb(CrossHairColour))
        ClickCurve.Color = Color.FromArgb(CrossHairColour)

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Don't show a symbol in the mouse loc
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ClickCurve.Symbol.Type = SymbolType.None

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Set the w of the line to nothing
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ClickCurve.Line.Fill = New Fill(Color.FromArgb(CrossHairColour))
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Don't show the legend label in fly over
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ClickCurve.Label.IsVisible = False

        ZGP.AxisChange()
        ' New lanes copy the first lane's X range so they line up with the rest.
        ZGP.XAxis.Scale.Min = ZG1.GraphPane.XAxis.Scale.Min
        ZGP.XAxis.Scale.Max = ZG1.GraphPane.XAxis.Scale.Max
    End Sub


    ''' <summary>
    ''' Used to do screen redraw
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub DataViewShown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub CheckTemplateDirty()
        ' A Yes only opens the save dialog; if that is cancelled, the caller carries on without
        ' saving.
        If m_DirtyTemplate Then
            If IxbedorMessageFrm.Show(Me, "Save template", "Would you like to save the changes made to the template?", IxbedorMessageFrm.IxbedorMessageFrmStyle.YESNO, IxbedorMessageFrm.IxbedorMessageIconStyle.NONE, 0) = DialogResult.Yes Then
                tsSaveTemplateCmd_Click(Me, New EventArgs())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attemps to open the file and load the rvs data into channels
    ''' </summary>
    ''' <param name="FileName">filename</param>
    ''' <param name="HasPersistString">True when the window is restored from its persist string, whose own traces the caller loads next, so the last layout is not applied</param>
    ''' <remarks></remarks>
    Public Sub OpenFile(ByVal FileName As String, ByVal HasPersistString As Boolean)
        Try
            Dim HasTimestamp As Boolean = False
            If Curves.Count <> 0 Then
                ' Answering No keeps the current file. On Yes the template prompt runs before
                ' anything is cleared.
                If MessageBox.Show("Close current File?", "Close file", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                Else
                    CheckTemplateDirty()
                End If
            End If

            For Each item As GraphPane In ZG1.MasterPane.PaneList
                ' Stops at index 1 so the cursor curve at index 0 is kept; the panes are then
                ' cleared anyway and TsAddLaneClick adds one fresh lane.
                For i As Integer = item.CurveList.Count - 1 To 1 Step -1
                    item.CurveList.RemoveAt(i)
                Next
            Next
            Curves.Clear()
            ZG1.MasterPane.PaneList.Clear()
            Call TsAddLaneClick(Me, New EventArgs)
            Dim Toks() As String
            Dim Count As Integer
            ' work through the file line by line
            For Each Line As String In File.ReadLines(FileName)
                If Not HasTimestamp Then
                    ' The first line that is not the "Ixbedor iFace" banner and has at least two
                    ' non-empty fields is taken as the header. Column 0 is time, and each later
                    ' column becomes a trace.
                    If Line.StartsWith("Ixbedor iFace") OrElse Line.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).Count < 2 Then
                        Continue For
                    End If
                    Toks = Line.Split(",")
                    For x As Integer = 1 To Toks.Length - 1
                        Dim NewDataView As New DataViewType(Toks(x))
                        NewDataView.RandomColor()
                        Curves.Add(NewDataView)
                    Next
                    HasTimestamp = True
                Else
                    Toks = Line.Split(",")
                    For x As Integer = 1 To Toks.Length - 1
                        ' Empty cells are plotted as 0. A cell that is not numeric, or a row with
                        ' more fields than the header, raises and ends in the general error
                        ' handler below.
                        If Toks(x) = "" Then
                            Toks(x) = "0"
                        End If
                        Curves(x - 1).Points.Add(CDbl(Toks(0)), CDbl(Toks(x)))
                    Next

                End If
                Count += 1
            Next
            For i As Integer = 0 To Curves.Count - 1
                Curves(i).CalculateScale()
            Next

            OLV.SetObjects(Curves)
            OLV.Sort("Name")

            TSFileNameLbl.Text = IO.Path.GetFileNameWithoutExtension(FileName)
            m_FileName = FileName
            ' The last saved layout is reapplied only if it holds traces and at least one of its
            ' names exists in this file, and not when the window restores its own traces.
            Dim Template As String = GetSetting("ZalvaTia", "DataView", "LastLayout", "")
            If Not HasPersistString AndAlso Template.Contains("##") Then
                If CheckTraceMatches(Template) Then
                    LoadTracesFromString(Template)
                End If
            End If
        Catch ex As OutOfMemoryException
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            If Curves.Count <> 0 Then
                Curves.Clear()
            End If

            MessageBox.Show("The file is too large to open in this application", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TSFileNameLbl.Text = ""
            m_FileName = ""
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            If Curves.Count <> 0 Then
                Curves.Clear()
            End If

            MessageBox.Show("An error has occured opeing this file. Please ensure it is in the correct format. Row 1 should have column names followed by csv data", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TSFileNameLbl.Text = ""
            m_FileName = ""


        End Try
    End Sub

    ''' <summary>
    ''' loads the signals into the current channels, sets their names and colours and scales.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub LoadFile(ByVal sender As Object, ByVal e As EventArgs) Handles TsOpenFile.Click
        Dim Dlg As New OpenFileDialog
        Dlg.Filter = "Comma Seperated Value files (*.csv)|*.csv"
        Dlg.InitialDirectory = GetSetting("ZalvaTia", "Directories", "DLogs", "C:\")
        If Dlg.ShowDialog() = DialogResult.OK Then
            OpenFile(Dlg.FileName, False)
            SaveSetting("ZalvaTia", "Directories", "DLogs", IO.Path.GetDirectoryName(Dlg.FileName))
            ' Cleared after OpenFile because reapplying the last layout through AddNewTraceToPane
            ' marks the template dirty. ZoomOneToOne runs even when the dialog is cancelled.
            m_DirtyTemplate = False
        End If
        ZoomOneToOne(sender, e)
    End Sub

    Private Sub LoadTracesFromString(ByVal Traces As String)
        Dim Seps() As String = Traces.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
        If Seps.Length >= 1 Then
            For i As Integer = 0 To Seps.Length - 1
                LoadTraces(Seps(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gets the parameters from the signal selected in list.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub ChannelLVSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Creates a curve object.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks>Only allow the chanels to be dragged over when the data file is loaded.</remarks>
    Public Sub ZG1DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ZG1.DragDrop

        If (e.Data.GetDataPresent(GetType(ListViewItem))) Then

            ' The drop point comes in screen coordinates, the lanes' chart areas in the control's.
            Dim DropPt As Point = ZG1.PointToClient(New Point(e.X, e.Y))
            For Each GP As GraphPane In ZG1.MasterPane.PaneList
                ' The drop lane is the one whose chart area holds the drop point. Only ListViewItem
                ' data is accepted, and it is matched to a trace by its text.
                If (GP.Chart.Rect.Contains(DropPt)) Then
                        For Each DT As DataViewType In Curves
                            Dim LVItem As ListViewItem = CType(e.Data.GetData(GetType(ListViewItem)), ListViewItem)
                            If (DT.Name = LVItem.Text) Then
                                AddNewTraceToPane(DT, GP)

                            End If
                        Next

                End If
            Next

        End If

        ZG1.AxisChange()
        ZG1.Refresh()
        ' Marked dirty even when no trace was added.
        m_DirtyTemplate = True
    End Sub
    ''' <summary>
    ''' Adds a new trace to the pane. If pane is only pane add new axis.
    ''' For existing traces in pane share the same x zoom factors
    ''' Adds the new y axis.
    ''' </summary>
    ''' <param name="Trace">The trace to be added.</param>
    ''' <param name="Pane">The pane that the trace will be added to.</param>
    ''' <remarks></remarks>
    Private Sub AddNewTraceToPane(ByRef Trace As DataViewType, ByRef Pane As GraphPane)

        Dim Yindex As Integer
        ' Every pane already holds the cursor curve, so this branch only runs on a pane without
        ' one. A lane's first real trace gets AddYAxis and index 1, which SetYAxisScheme shows by
        ' default.
        If Pane.CurveList.Count = 0 Then
            Yindex = 0
        Else
            Yindex = Pane.AddYAxis(Trace.Name)
        End If

        Dim Curve As LineItem = Pane.AddCurve(Trace.Name, Trace.Points, Trace.LineColor)
        Curve.Line.StepType = StepType.ForwardStep

        If ZG1.MasterPane.PaneList.Count <> 1 Then
            For Each ZGP As GraphPane In ZG1.MasterPane.PaneList


                If ZGP IsNot Pane Then
                    ' Another lane that already holds a trace sets the X range. Otherwise, when
                    ' this is the pane's first trace (Count 2 counting the cursor curve), the
                    ' range spans the trace's first to last sample. Trace.Points must not be
                    ' empty, since its first and last points are read here and below.
                    If ZGP.CurveList.Count > 1 Then
                        Pane.XAxis.Scale.Min = ZGP.XAxis.Scale.Min
                        Pane.XAxis.Scale.Max = ZGP.XAxis.Scale.Max
                    ElseIf Pane.CurveList.Count = 2 Then
                        Pane.XAxis.Scale.Min = Trace.Points(0).X
                        Pane.XAxis.Scale.Max = Trace.Points(Trace.Points.Count - 1).X
                    End If
                End If
            Next
        ElseIf Pane.CurveList.Count = 2 Then

            Pane.XAxis.Scale.Min = Trace.Points(0).X
            Pane.XAxis.Scale.Max = Trace.Points(Trace.Points.Count - 1).X
        End If

        Curve.Symbol.Type = SymbolType.None
        Curve.Line.IsAntiAlias = True
        PosInf.Maximum = Trace.Points(Trace.Points.Count - 1).X
        PosInf.Minimum = Trace.Points(0).X
        PosInf.BandMax = Pane.XAxis.Scale.Max
        PosInf.BandMin = Pane.XAxis.Scale.Min

        SetYAxisScheme(Yindex, Pane, Trace)

        Curve.YAxisIndex = Yindex

        m_DirtyTemplate = True
    End Sub

    Public Sub SetYAxisScheme(ByRef YAxisIndx As Integer, ByRef Pane As GraphPane, ByRef Trace As DataViewType)
        Pane.YAxisList(YAxisIndx).Color = Trace.LineColor
        Pane.YAxisList(YAxisIndx).MajorGrid.Color = Color.DarkGray


        Pane.YAxisList(YAxisIndx).MajorGrid.IsZeroLine = True

        Pane.YAxisList(YAxisIndx).MajorGrid.IsVisible = True
        Pane.XAxis.MajorGrid.Color = Color.DarkGray
        Pane.XAxis.MajorGrid.IsZeroLine = True
        Pane.XAxis.MajorGrid.IsVisible = True

        Pane.YAxisList(YAxisIndx).Title.IsVisible = False
        Pane.YAxisList(YAxisIndx).Scale.FontSpec.FontColor = Trace.LineColor
        Pane.YAxisList(YAxisIndx).Scale.FontSpec.Angle = 180
        Pane.YAxisList(YAxisIndx).Scale.Min = Trace.Min
        Pane.YAxisList(YAxisIndx).Scale.Max = Trace.Max
        ' The Tag holds the trace name; RemoveTrace uses it to rebind curves to axes after one is
        ' removed.
        Pane.YAxisList(YAxisIndx).Tag = Trace.Name


        ' Axis 1 belongs to a lane's first trace and is the only one shown by default. Later
        ' traces' axes stay hidden until the trace is selected in the list.
        If YAxisIndx = 1 Then
            Pane.YAxisList(YAxisIndx).IsVisible = True
            Pane.YAxisList(YAxisIndx).MajorGrid.IsVisible = True
            Pane.YAxisList(YAxisIndx).MajorGrid.Color = Trace.LineColor
        Else
            Pane.YAxisList(YAxisIndx).IsVisible = False
        End If

    End Sub

    Public Sub UpdateYAxisList(ByVal Pane As GraphPane)

        For Each C As ZedGraph.CurveItem In Pane.CurveList
            Dim Found As Boolean = False
            For Each A As Axis In Pane.YAxisList
                If A.Tag IsNot Nothing AndAlso C.Label.Text = A.Tag.ToString() Then
                    Found = True
                    Exit For
                End If
            Next
            If Not Found Then
                Pane.YAxisList.RemoveAt(C.YAxisIndex)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Must be able to change number of channels that can be opened
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub ChannelLVItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles OLV.ItemDrag
        ' ZG1DragDrop takes a ListViewItem whose text is the trace name.
        OLV.DoDragDrop(New ListViewItem(CType(CType(e.Item, OLVListItem).RowObject, DataViewType).Name), DragDropEffects.Copy)
    End Sub

    ''' <summary>
    ''' Sets effect    
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub ZG1DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ZG1.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Adds a new data pane.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub TsAddLaneClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' At most six lanes; further requests are ignored. SetLayout needs the Graphics to measure
        ' the panes.
        If ZG1.MasterPane.PaneList.Count < 6 Then
            Dim ZGP As New GraphPane()
            Dim g As Graphics = ZG1.CreateGraphics
            ZG1.MasterPane.Add(ZGP)
            SetupGraphPanes(ZGP)
            ZG1.MasterPane.SetLayout(g, PaneLayout.ExplicitRow12)
            ZG1.AxisChange()
            ZG1.Refresh()
            g.Dispose()
            m_DirtyTemplate = True
        End If
    End Sub

    ''' <summary>
    ''' Delete a pane from the dataview retains atleast 1 pane.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub TsRemoveLaneClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g As Graphics = ZG1.CreateGraphics
        ' At least one lane is always kept; the lane removed is the one under the last
        ' right-click.
        If ZG1.MasterPane.PaneList.Count <> 1 Then
            Dim ZGP As GraphPane = ZG1.MasterPane.FindPane(ZG1.PointToClient(RightClickPt))
            ZG1.MasterPane.PaneList.Remove(ZGP)
            ZG1.MasterPane.SetLayout(g, PaneLayout.ExplicitRow12)
            g.Dispose()
            ZG1.Refresh()
            m_DirtyTemplate = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the Y axis colour of the selected trace.
    ''' </summary>
    ''' <param name="s">object sending the event</param>
    ''' <param name="e">Property change event arguments</param>
    ''' <remarks></remarks>
    Public Sub PropGridPropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropGrid.PropertyValueChanged
        For Each DT As DataViewType In Curves
            If DT Is PropGrid.SelectedObject Then
                PropGrid.Refresh()
                ' Change Colour
                For Each GP As GraphPane In ZG1.MasterPane.PaneList
                    For Each Crv As CurveItem In GP.CurveList
                        If (Crv.Label.Text = DT.Name) Then
                            'Cuve Y Axis colour
                            SetYAxisScheme(Crv.YAxisIndex, GP, DT)
                            Crv.Color = DT.LineColor
                        End If
                    Next
                Next
            End If
        Next
        ZG1.AxisChange()
        ZG1.Refresh()
        m_DirtyTemplate = True
    End Sub

    ''' <summary>
    '''  Allows the u to get the coords of the mouse
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Mouse event arguments</param>
    ''' <remarks></remarks>
    Public Sub ZG1MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZG1.MouseMove
        For Each gp As GraphPane In ZG1.MasterPane.PaneList
            Dim xPos As Double
            Dim yPos As Double
            gp.ReverseTransform(e.Location, xPos, yPos)
            ' Only the first lane is transformed, and its X stands for all lanes. Unchanged
            ' positions leave early to skip the per-trace searches.
            If xPos = m_lastxPos AndAlso yPos = m_lastyPos Then
                Exit Sub
            End If
            m_lastxPos = xPos
            m_lastyPos = yPos
            tsTimeLbl.Text = "Time " & MakeTimeString(xPos)
            If RefSet Then
                tsTimeLbl.Text &= "   Delta: " & MakeTimeString(Math.Abs(xPos - RefPos))
            End If
            For Each DT As DataViewType In Curves
                DT.LiveValue = QuickSearch(DT, xPos)
            Next
            Exit For
        Next
        ' The list is not rebuilt here; ValueTmrTick does it at most once per tick.
        m_Rebuild = True ' New live value so rebuild required


    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Quick Search For Data Points
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function QuickSearch(ByVal Trace As DataViewType, ByVal xPos As Double) As Double
        ' Halving search over Points, which must be in ascending X order. With 8 points the probes
        ' are index 4, then 6 or 2, then 7, 5, 3 or 1; the last pass moves by 1 \ 2 = 0. It
        ' returns the Y at the index where the halving stops, not an interpolated value. Any
        ' exception, such as on an empty trace, yields 0.
        Try
            Dim Current As Integer = Trace.Points.Count
            Dim Jump As Integer = Current \ 2
            Current = Jump
            While Jump <> 0
                If xPos > Trace.Points(Current).X Then
                    Current = Current + Jump \ 2
                Else
                    Current = Current - Jump \ 2
                End If
                Jump = Jump \ 2
            End While
            Return Trace.Points(Current).Y
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Compiles the closing menu options
    ''' </summary>
    ''' <param name="ZG">Should be the graphs control</param>
    ''' <param name="cms">Pre-existing Menu items(Removed these as to avoid listing them multiple times)</param>
    ''' <param name="mousept">Point where the mouse was clicked</param>
    ''' <param name="objstate">Type of object clicked on</param>
    ''' <remarks></remarks>
    Private Sub ContextMenuBuilder( _
     ByVal ZG As Control, _
     ByVal cms As ContextMenuStrip, _
     ByVal mousept As Point, _
     ByVal objstate As ZedGraphControl.ContextMenuObjectState)

        ' Stored in screen coordinates when the menu opens, since the item handlers run after the
        ' mouse has moved onto the menu. They convert it back with PointToClient to find the
        ' right-clicked lane.
        RightClickPt = Cursor.Position
        ' Removes ZedGraph's built-in copy and save-as items by their tags; the loop runs
        ' backwards because items are removed while iterating.
        For i As Integer = cms.Items.Count - 1 To 0 Step -1
            If cms.Items(i).Tag.ToString() = "copy" Then
                cms.Items.Remove(cms.Items(i))
            End If
            If cms.Items(i).Tag.ToString() = "save_as" Then
                cms.Items.Remove(cms.Items(i))
            End If
        Next

        cms.Items.Add(New ToolStripSeparator())

        Dim AddTraceMenu As New ToolStripMenuItem()
        AddTraceMenu.Text = "Add Trace"
        cms.Items.Add(AddTraceMenu)

        Dim RemoveTraces As New ToolStripMenuItem()
        RemoveTraces.Text = "Remove Trace"
        cms.Items.Add(RemoveTraces)

        Dim ZGP As GraphPane = ZG1.MasterPane.FindPane(mousept)
        ' Only curves with a visible label are offered for removal, which leaves out the cursor
        ' curve. Outside every lane, such as in the margin, there is none to offer.
        If ZGP IsNot Nothing Then
            For Each crv As CurveItem In ZGP.CurveList
                If crv.Label.IsVisible Then
                    AddHandler RemoveTraces.DropDownItems.Add(crv.Label.Text).Click, AddressOf RemoveTrace
                End If
            Next
        End If

        Dim Found As Boolean
        For Each Dt As DataViewType In Curves
            Found = False
            For Each Item In RemoveTraces.DropDownItems
                If CType(Item, ToolStripMenuItem).Text = Dt.Name Then
                    Found = True
                    Exit For
                End If
            Next
            ' Traces already in this lane are not offered again, so the menu never adds the same
            ' trace twice to one lane. The handlers use the item text as the trace name.
            If Not Found Then
                AddHandler AddTraceMenu.DropDownItems.Add(Dt.Name).Click, AddressOf AddTrace
            End If

        Next

        cms.Items.Add(New ToolStripSeparator())

        Dim AddLaneItem As ToolStripItem = cms.Items.Add("Add Lane")
        AddHandler AddLaneItem.Click, AddressOf TsAddLaneClick

        Dim RemoveLaneItem As ToolStripItem = cms.Items.Add("Remove Lane")
        AddHandler RemoveLaneItem.Click, AddressOf TsRemoveLaneClick

        cms.Items.Add(New ToolStripSeparator())

        Dim OneToOneItem As ToolStripItem = cms.Items.Add("1:1")
        AddHandler OneToOneItem.Click, AddressOf ZoomOneToOne
    End Sub

    ''' <summary>
    ''' Removes the selected trace from the pane.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub RemoveTrace(ByVal sender As Object, ByVal e As EventArgs)
        Dim Pane As GraphPane = ZG1.MasterPane.FindPane(ZG1.PointToClient(RightClickPt))
        Dim VisibleYAxis As Boolean = False

        If Pane IsNot Nothing Then
            For Index As Integer = 0 To Pane.CurveList.Count - 1
                If Pane.CurveList(Index).Label.Text = CType(sender, ToolStripMenuItem).Text Then
                    ' The axis is removed before the curve, while its YAxisIndex can still be
                    ' read.
                    Pane.YAxisList.RemoveAt(Pane.CurveList(Index).YAxisIndex)
                    Pane.CurveList.RemoveAt(Index)
                    Exit For
                End If
            Next

            ' Removing an axis shifts the indices of later axes, so each remaining curve is
            ' rebound to the axis whose Tag holds its name. The loop runs downwards, so the lowest
            ' matching index wins; the cursor curve matches no Tag and keeps its index.
            For Each c As CurveItem In Pane.CurveList
                For AxisIndex As Integer = Pane.YAxisList.Count - 1 To 0 Step -1
                    If Pane.YAxisList(AxisIndex).Tag IsNot Nothing AndAlso Pane.YAxisList(AxisIndex).Tag.ToString = c.Label.Text Then
                        c.YAxisIndex = AxisIndex
                    End If
                Next
            Next
            If Pane.YAxisList.Count > 1 Then
                For Each Axis As Axis In Pane.YAxisList
                    If Axis.IsVisible Then
                        VisibleYAxis = True
                        Exit For
                    End If
                Next
                ' If more than one axis remains and none is visible, axis 1 is shown so the lane
                ' keeps a scale.
                If Not VisibleYAxis Then
                    Pane.YAxisList(1).IsVisible = True
                End If
            End If

            ZG1.AxisChange()
            ZG1.Refresh()
        End If
        m_DirtyTemplate = True
    End Sub

    ''' <summary>
    ''' Adds a trace to the right clicked pane.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub AddTrace(ByVal sender As Object, ByVal e As EventArgs)
        Dim Pane As GraphPane = ZG1.MasterPane.FindPane(ZG1.PointToClient(RightClickPt))

        For Each DT As DataViewType In Curves
            If Pane IsNot Nothing AndAlso DT.Name = CType(sender, ToolStripMenuItem).Text Then
                AddNewTraceToPane(DT, Pane)
                Exit For
            End If
        Next

        ZG1.AxisChange()
        ZG1.Refresh()
        m_DirtyTemplate = True
    End Sub

    ''' <summary>
    ''' Takes the dob time and returns it as a string formatted HH:MM:SS.mmm
    ''' </summary>
    ''' <param name="TimeDbl">double containing time in seconds</param>
    ''' <returns>string in formatted time HH:MM:SS.mmmm</returns>
    ''' <remarks></remarks>
    Private Function MakeTimeString(ByVal TimeDbl As Double) As String
        ' Converts seconds to HH:MM:SS.mmm, e.g. 3725.5 gives 01:02:05.500. Hours come from
        ' TimeSpan.Hours, so whole days are dropped: 90000 s shows as 01:00:00.000.
        Dim m_Time As TimeSpan = TimeSpan.FromMilliseconds(TimeDbl * 1000)
        Return m_Time.Hours.ToString("00") & ":" & m_Time.Minutes.ToString("00") & ":" & m_Time.Seconds.ToString("00") & "." & m_Time.Milliseconds.ToString("000")
    End Function

    ''' <summary>
    ''' Allows the user to move and compare two points if in the graph.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub ZG1KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ZG1.KeyUp
        Dim DblXPos As Double
        Dim DblYPos As Double
        ' R toggles a reference time; while it is set, the status bar also shows the cursor's
        ' distance from it. Keys.Add and Keys.Subtract are the numeric keypad plus and minus.
        If e.KeyData = Keys.R Then
            For Each GP As GraphPane In ZG1.MasterPane.PaneList
                GP.ReverseTransform(ZG1.PointToClient(Cursor.Position), DblXPos, DblYPos)
                Exit For
            Next
            If RefSet Then
                RefSet = False
            Else
                RefPos = DblXPos
                RefSet = True
            End If
        ElseIf e.KeyData = Keys.Add Then
            DoZoom(True)
        ElseIf e.KeyData = Keys.Subtract Then
            DoZoom(False)
        End If
    End Sub

    Private Sub ZoomOneToOne(ByVal sender As Object, ByVal e As EventArgs)

        Dim xmin As Double
        Dim xmax As Double
        Dim found As Boolean
        For Each pane As GraphPane In ZG1.MasterPane.PaneList
            ' The first lane holding a trace sets the range from its first trace's first and last
            ' X. With no trace loaded the band is set to 0 to 0.
            If pane.CurveList.Count > 1 Then
                xmin = pane.CurveList(1).Points(0).X
                xmax = pane.CurveList(1).Points(pane.CurveList(1).Points.Count - 1).X
                found = True
                Exit For
            End If
        Next
        If found Then
            For Each pane As GraphPane In ZG1.MasterPane.PaneList
                pane.XAxis.Scale.Min = xmin
                pane.XAxis.Scale.Max = xmax
            Next
            ZG1.AxisChange()
            ZG1.Refresh()
        End If
        PosInf.BandMax = xmax
        PosInf.BandMin = xmin
    End Sub

    ''' <summary>
    ''' Zooms to a specified location using the mouse.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub ZG1Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZG1.Click
        Dim pane As GraphPane = ZG1.GraphPane
        ' The middle button syncs the position band to the first lane's current X range instead of
        ' placing a marker.
        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Middle Then
            PosInf.BandMax = ZG1.GraphPane.XAxis.Scale.Max
            PosInf.BandMin = ZG1.GraphPane.XAxis.Scale.Min
        Else
            With pane

                Dim m_CurrentX As Double
                Dim m_CurrentY As Double
                m_ClickCount += 1
                .ReverseTransform(ZG1.PointToClient(Cursor.Position), m_CurrentX, m_CurrentY)


                ' Case 1 runs for every lane, so the marker list ends up holding the last lane's Y
                ' limits; cases 2 and 3 leave after the first lane. The click count goes 1, 2, 3
                ' and back to 0: set T1, set T2 and show the delta, clear.
                For Each pane In ZG1.MasterPane.PaneList

                    If pane.CurveList.Count <> 0 Then

                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        '' hide the dataview preferences
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        pane.CurveList(0).Label.IsVisible = False

                        If pane.CurveList.Count <> 0 Then

                            Select Case m_ClickCount
                                Case 1

                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    '' clear them all out
                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    m_ClickList.Clear()
                                    m_ClickList.Add(m_CurrentX, pane.YAxis.Scale.Min)
                                    m_ClickList.Add(m_CurrentX, pane.YAxis.Scale.Max)

                                    m_StartPos = m_CurrentX
                                    DiffLbl.Text = "T1 = " & MakeTimeString(m_StartPos)


                                Case 2

                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    '' plot the second line
                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    m_ClickList.Add(m_CurrentX, pane.YAxis.Scale.Max)
                                    m_ClickList.Add(m_CurrentX, pane.YAxis.Scale.Min)

                                    m_EndPos = m_CurrentX
                                    DiffLbl.Text &= " T2 = " & MakeTimeString(m_EndPos)
                                    m_Delta = Math.Abs(m_EndPos - m_StartPos)
                                    DiffLbl.Text &= " Delta = " & MakeTimeString(m_Delta)
                                    ZG1.Refresh()
                                    Exit Sub

                                Case 3

                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    '' the graph in the original state
                                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                    m_ClickList.Clear()
                                    m_ClickCount = 0
                                    DiffLbl.Text = ""
                                    ZG1.Refresh()
                                    Exit Sub

                            End Select
                        End If
                    End If
                Next

            End With
        End If


        ZG1.Refresh()
    End Sub


    ''' <summary>
    ''' Action after zooming.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="oldState">state before zoom</param>
    ''' <param name="newState">state after zoom</param>
    ''' <remarks></remarks>
    Private Sub MouseZoom(ByVal sender As ZedGraphControl, ByVal oldState As ZoomState, ByVal newState As ZoomState)
    End Sub

    ''' <summary>
    ''' Zooms the specified value into the graph using the mouse wheel.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub MouseWheelZoom(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' Wheel zoom is done here because ZedGraph's own wheel zoom is turned off on ZG1.
        If e.Delta > 0 Then
            DoZoom(True)
        Else
            DoZoom(False)
        End If
    End Sub

    ''' <summary>
    ''' Handles the rebuilding of the list
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub ValueTmrTick(ByVal sender As Object, ByVal e As EventArgs) Handles ValueTmr.Tick
        ' Batches list rebuilds: mouse moves only set m_Rebuild, and each tick (100 ms by the
        ' Timer default, as no Interval is set) rebuilds once.
        If m_Rebuild Then

            OLV.SuspendLayout()
            OLV.BuildList()
            OLV.ResumeLayout()
            m_Rebuild = False
        End If
    End Sub

    Public Sub OLVSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Gets the data from the object list view and uses it to populate the prop grid
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Public Sub OLVSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OLV.SelectionChanged
        If OLV.SelectedItems.Count <> 0 Then
            For Each DT As DataViewType In Curves
                ' SubItems(1) is the Name column; column 0 is the colour swatch.
                If OLV.SelectedItems.Count <> 0 AndAlso (DT.Name = OLV.SelectedItems(0).SubItems(1).Text) Then
                    PropGrid.SelectedObject = DT
                    Exit For
                End If
            Next
            For Each GP As GraphPane In ZG1.MasterPane.PaneList
                For Each Crv As CurveItem In GP.CurveList
                    ' Shows only the selected trace's axis in each lane holding it and tints that
                    ' lane's grid lines with the trace colour. Exit For leaves only the curve
                    ' loop, so every lane is updated.
                    If (Crv.Label.Text = OLV.SelectedItems(0).SubItems(1).Text) Then
                        'Cuve Y Axis colour
                        For Each Ya As YAxis In GP.YAxisList
                            Ya.IsVisible = False
                            Ya.MajorGrid.IsVisible = True
                            Ya.MajorGrid.Color = Crv.Color()
                        Next
                        GP.YAxisList(Crv.YAxisIndex).IsVisible = True
                        Exit For
                    End If
                Next
            Next
            ZG1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' (OVERRIDEN) Moves the trace around when the mouse is moved over the graph
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function ZG1MouseMoveEvent(ByVal sender As ZedGraph.ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles ZG1.MouseMoveEvent
        ' Middle-drag pans. The range is clamped to the first and last sample of the traces, as
        ' the position bar holds them, whichever lane they are in. Returning True tells ZedGraph the
        ' move is handled, which stops its own processing for this event.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            PosInf.BandMax = ZG1.GraphPane.XAxis.Scale.Max
            PosInf.BandMin = ZG1.GraphPane.XAxis.Scale.Min
            ' Compares with the X of the previous move event to tell the drag direction; at or
            ' left of it counts as leftwards.
            If LastX >= ZG1.PointToClient(Cursor.Position).X Then '' dragging to the left
                LastX = ZG1.PointToClient(Cursor.Position).X
                If ZG1.GraphPane.XAxis.Scale.Max > PosInf.Maximum Then
                    ZG1.GraphPane.XAxis.Scale.Max = PosInf.Maximum
                    Return True
                End If
            Else '' dragging to the right
                LastX = ZG1.PointToClient(Cursor.Position).X
                If ZG1.GraphPane.XAxis.Scale.Min < PosInf.Minimum Then
                    ZG1.GraphPane.XAxis.Scale.Min = PosInf.Minimum
                    Return True
                End If
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens an existing template file.
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub tsOpenTemplatecmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOpenTemplatecmd.Click
        Dim Str As String
        Dim OFD As New OpenFileDialog()
        OFD.InitialDirectory = GetSetting("ZalvaTia", "Directories", "Dtemplate", "C:\")
        OFD.Filter = FILE_FILTER
        If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only the first line is read, since a template holds just the trace entries without
            ' file name or X range. It becomes the LastLayout even when none of its names match
            ' the open file.
            Str = (New System.IO.StreamReader(OFD.FileName)).ReadLine
            If CheckTraceMatches(Str) Then
                LoadTracesFromString(Str)
            End If
            SaveSetting("ZalvaTia", "Directories", "Dtemplate", IO.Path.GetDirectoryName(OFD.FileName))
            SaveSetting("ZalvaTia", "Dataview", "LastLayout", Str)
        End If
        ZoomOneToOne(sender, e)
    End Sub

    ''' <summary>
    ''' Used to zoom in and out
    ''' </summary>
    ''' <param name="ZoomIn">wether to zoom in or out</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function DoZoom(ByVal ZoomIn As Boolean) As Boolean

        Try
            Dim DblXPos As Double
            Dim DblYpos As Double
            Dim DblXMin As Double
            Dim DblXMax As Double
            Dim Found As Boolean = False
            Dim ClientLocation As Point = ZG1.PointToClient(Cursor.Position)
            ' Leaves without zooming when the cursor is at or left of X 0, at or above Y 0, or at
            ' or past ZG1.Right or ZG1.Bottom.
            If ClientLocation.X <= 0 Then
                Return False
            End If
            If ClientLocation.Y <= 0 Then
                Return False
            End If
            If ClientLocation.X >= ZG1.Right Then
                Return False
            End If
            If ClientLocation.Y >= ZG1.Bottom Then
                Return False
            End If

            For Each GP As GraphPane In ZG1.MasterPane.PaneList

                ' Every lane holds the cursor curve, so this always takes the first lane's
                ' transform.
                For Each crv As CurveItem In GP.CurveList

                    GP.ReverseTransform(ZG1.PointToClient(Cursor.Position), DblXPos, DblYpos)
                    Found = True
                    Exit For
                Next
                If Found Then
                    Exit For
                End If
            Next

            If Found Then
                DblXMin = ZG1.GraphPane.XAxis.Scale.Min
                DblXMax = ZG1.GraphPane.XAxis.Scale.Max
                If ZoomIn Then
                    ' Zooms about the cursor. With range 0 to 100 and the cursor at 40, zoom in
                    ' gives 40 - 40*0.9 = 4 to 60*0.9 + 40 = 94. Zoom out gives -4 to 106, which
                    ' is then clamped to the traces' first and last sample as the position bar
                    ' holds them; zoom in is not clamped.
                    DblXMin = DblXPos - (DblXPos - DblXMin) * 0.9
                    DblXMax = (DblXMax - DblXPos) * 0.9 + DblXPos
                Else
                    DblXMin = DblXPos - (DblXPos - DblXMin) * 1.1
                    DblXMax = (DblXMax - DblXPos) * 1.1 + DblXPos

                    If DblXMin < PosInf.Minimum Then
                        DblXMin = PosInf.Minimum
                    End If
                    If DblXMax > PosInf.Maximum Then
                        DblXMax = PosInf.Maximum
                    End If
                End If

                For Each GP As GraphPane In ZG1.MasterPane.PaneList
                    GP.XAxis.Scale.Min = DblXMin
                    GP.XAxis.Scale.Max = DblXMax
                Next

                PosInf.BandMax = DblXMax
                PosInf.BandMin = DblXMin
                ZG1.Refresh()
            End If

            Return True
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Saves the current active template as a template file
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub tsSaveTemplateCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSaveTemplateCmd.Click
        Try
            Dim SFD As New SaveFileDialog
            SFD.InitialDirectory = GetSetting("ZalvaTia", "Directories", "Dtemplate", "C:\")
            SFD.Filter = FILE_FILTER
            If SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                SaveSetting("ZalvaTia", "Directories", "Dtemplate", IO.Path.GetDirectoryName(SFD.FileName))
                Dim Writer As New System.IO.StreamWriter(SFD.FileName)
                ' Writes the same trace string that GetPersistString appends, without file name or
                ' range.
                Writer.WriteLine(GetTracePersistentString())
                Writer.Flush()
                Writer.Close()
                Writer.Dispose()
                SaveSetting("ZalvaTia", "Dataview", "LastLayout", GetTracePersistentString())
                ' Only cleared when a file was chosen; a cancelled dialog leaves the template
                ' dirty.
                m_DirtyTemplate = False
            End If
        Catch ex As Exception
            DebugLog.Instance.LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether or not the template has been altered and prompt the user if they wish to save it
    ''' </summary>
    ''' <param name="sender">object sending the event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub DataView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt cannot cancel the close.
        CheckTemplateDirty()
    End Sub
End Class
