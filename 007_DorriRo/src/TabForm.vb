' Hosts one dockable dashboard tab that shows CAN parameter values through SimpleTxtCtrl gauges
' (number, bar and dial), TimeGraph charts and LiveNotes text boxes. Controls arrive in three
' ways: by dragging an ObjectListView item onto the tab, from context-menu commands, or from XML
' through LoadControlsFromXML. Each new placement taken from the cursor snaps to the tab's
' 10-pixel grid. AddHandlers wires gauges and graphs to the edit, close and properties handlers,
' and CloseControl unwires them. On each UpdateTmr tick the controls refresh from the shared
' CANProcessorMessages singleton, and controls whose parameters have disappeared are removed;
' WriteTabControls serialises the controls back to XML by reflection.
Imports WeifenLuo.WinFormsUI.Docking
Imports CalnoLin

''' <summary>
''' As a DockContent, the form can be hosted by the dock panel as a document tab and saved with the
''' panel layout under the key returned by GetPersistString.
''' </summary>
Public Class TabForm
    Inherits DockContent

    Private m_ColProcessorMessages As CANProcessorMessages.CANMessageStatus()

    Private m_OutputStr As String = "0.0"

    Private m_MsgID As UInt32

    Private m_MainRef As Form

    ''' <summary>
    ''' Grid pitch in pixels. Every cursor-based placement rounds to multiples of these values, and
    ''' default sizes of notes, dials and time graphs are given in grid cells.
    ''' </summary>
    Private m_gridWidth As Integer = 10
    Private m_gridHeight As Integer = 10

    ''' <summary>
    ''' Set and cleared only by the CANWrapper connection event handlers below.
    ''' </summary>
    Private m_CANDisconnected As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' These handlers are attached to the CANWrapper singleton, so they must be detached in
        ' TabFormFormClosing. Otherwise the singleton keeps a reference to the closed form and
        ' keeps calling it.
        AddHandler CANWrapper.Instance().CANDisconnected, AddressOf HandleCANDisconnection
        AddHandler CANWrapper.Instance().CANConnected, AddressOf HandleCANConnection

    End Sub

    ''' <summary>
    ''' Offers a Copy effect only for ObjectListView items. Any other data keeps the default None
    ''' effect, so DragDrop is never raised for it.
    ''' </summary>
    Public Sub TabFormDragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        If e.Data.GetDataPresent(GetType(BrightIdeasSoftware.OLVListItem)) Then
            e.Effect = DragDropEffects.Copy
        End If

    End Sub

    ''' <summary>
    ''' Turns a dropped list item into a new number gauge whose header and parameter name are the
    ''' item's text, centred on the cursor and snapped to the grid.
    ''' </summary>
    Public Sub TabFormDragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Me.DragDrop

        If e.Data.GetDataPresent(GetType(BrightIdeasSoftware.OLVListItem)) Then
            'An item was dragged to this form, and dropped on to it 
            Dim dropLocation As Point = PointToClient(Cursor.Position)

            'Recalculate destination point to take into account control width and height, and round drop location to nearest grid
            'point.
            Dim txtTemp As New SimpleTextControl.SimpleTxtCtrl
            Dim GraphColourScheme As New SimpleTextControl.ColourScheme

            LoadScheme(GraphColourScheme)

            ' The control is centred on the cursor before snapping. For example, with a drop at X
            ' 237 and a control 100 wide: (237 - 50) / 10 = 18.7, which rounds to 19, giving Left
            ' 190. Math.Round rounds a half to the even neighbour, so 18.5 gives 18.
            Dim x As Integer = CInt(Math.Round((dropLocation.X - txtTemp.Width \ 2) / m_gridWidth) * m_gridWidth)
            Dim y As Integer = CInt(Math.Round((dropLocation.Y - txtTemp.Height \ 2) / m_gridHeight) * m_gridHeight)

            txtTemp.Top = y
            txtTemp.Left = x
            ' PropName is the key UpdateTmrTick uses to look up the parameter. If the item text
            ' does not match a CANProcessorMessages parameter name, the gauge is removed again on
            ' the next tick.
            txtTemp.HeaderText = CType(e.Data.GetData(GetType(BrightIdeasSoftware.OLVListItem)), BrightIdeasSoftware.OLVListItem).Text
            txtTemp.PropName = CType(e.Data.GetData(GetType(BrightIdeasSoftware.OLVListItem)), BrightIdeasSoftware.OLVListItem).Text
            txtTemp.ValueText = "0"
            txtTemp.InRange = True
            ' Handlers are wired before the control joins the form, so edit, close and properties
            ' requests work from the first moment it is visible.
            AddHandlers(txtTemp)
            txtTemp.SetColourScheme(GraphColourScheme)
            Me.Controls.Add(txtTemp)

            ' Erases the translucent preview rectangle left on the form surface by
            ' TabFormDragOver.
            Dim g As System.Drawing.Graphics
            g = MyBase.CreateGraphics()
            g.Clear(Me.BackColor)
            g.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Draws a blue 30-pixel grid straight onto the form surface. The drawing is not kept, so the
    ''' next repaint (for example after TabFormResize invalidates) wipes it.
    ''' </summary>
    Public Sub ToolStripButton1Click(sender As Object, e As EventArgs)

        Dim g As System.Drawing.Graphics
        g = MyBase.CreateGraphics()
        ControlPaint.DrawGrid(g, MyBase.ClientRectangle, New Size(30, 30), Color.Blue)
        g.Dispose()

    End Sub

    Public Sub SetMainRef(ByVal MainRef As System.Windows.Forms.Form)

        m_MainRef = MainRef

    End Sub

    Public Sub TabFormShown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Refreshes the gauges and graphs, but only when some document pane in the dock panel has a
    ''' TabForm as its active content. A tick with no such pane does nothing.
    ''' </summary>
    Public Sub UpdateTmrTick(sender As System.Object, e As System.EventArgs) Handles UpdateTmr.Tick

        Dim cp As CANProcessorMessages = CANProcessorMessages.Instance

        Dim bFoundActive As Boolean = False

        ' Scans every pane of the shared dock panel, not just this tab's pane. Any active TabForm
        ' document therefore lets every TabForm's timer run its update.
        For Each d As DockPane In MyBase.DockHandler.DockPanel.Panes
            If d.DockState = DockState.Document Then
                If TypeOf d.ActiveContent Is TabForm Then
                    bFoundActive = True ' Spt 18 2012 - Possibly bug fix to avoid intermittent crashing
                End If
            End If

        Next

        If bFoundActive Then

            ' Notes fall through to the empty Else branch and are never refreshed or removed here.
            For Each c As Control In MyBase.Controls
                If TypeOf c Is SimpleTextControl.SimpleTxtCtrl Then
                    Dim Tcontrol As SimpleTextControl.SimpleTxtCtrl = CType(c, SimpleTextControl.SimpleTxtCtrl)
                    ' A gauge whose parameter name is no longer known is marked disconnected,
                    ' removed from the form and disposed. The removal is permanent, so a later
                    ' connection does not bring it back.
                    If cp.GetCANParameterByName(Tcontrol.PropName) Is Nothing Then
                        Tcontrol.Disconnected = True
                        MyBase.Controls.Remove(Tcontrol)
                        Tcontrol.Dispose()
                    Else
                        Tcontrol.Disconnected = False
                        Tcontrol.UpdateControl()
                    End If

                ElseIf TypeOf c Is TimeGraphControl.TimeGraph Then
                    Dim Tcontrol As TimeGraphControl.TimeGraph = CType(c, TimeGraphControl.TimeGraph)
                    Tcontrol.UpdateControl()
                    ' UpdateControl runs first, so the active-parameter count reflects this tick.
                    ' A graph left with no active parameters is removed and disposed.
                    If Tcontrol.NumActiveParameters = 0 Then
                        MyBase.Controls.Remove(Tcontrol)
                        Tcontrol.Dispose()
                    End If
                Else
                    ' Do nothing for notes.

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Records the disconnection raised by the CANWrapper singleton. The control removal in
    ''' UpdateTmrTick depends only on parameter lookups, not on this flag.
    ''' </summary>
    Private Sub HandleCANDisconnection()

        m_CANDisconnected = True
    End Sub

    Private Sub HandleCANConnection()

        m_CANDisconnected = False

    End Sub

    ''' <summary>
    ''' Redraws a translucent preview of where a dropped gauge would land on each drag-over event. A
    ''' throwaway SimpleTxtCtrl is created only to read its default size.
    ''' </summary>
    Public Sub TabFormDragOver(sender As Object, e As DragEventArgs) Handles Me.DragOver

        Dim dropLocation As Point = PointToClient(Cursor.Position)
        Dim g As System.Drawing.Graphics

        g = MyBase.CreateGraphics()
        Dim txt As New SimpleTextControl.SimpleTxtCtrl

        ' Uses the same centre-and-round formula as TabFormDragDrop, so the preview sits exactly
        ' where the drop will place the control.
        Dim x As Integer = CInt(Math.Round((dropLocation.X - txt.Width \ 2) / m_gridWidth) * m_gridWidth)
        Dim y As Integer = CInt(Math.Round((dropLocation.Y - txt.Height \ 2) / m_gridHeight) * m_gridHeight)

        ' Clearing to the back colour first removes the previous preview, so only one rectangle
        ' shows as the cursor moves.
        g.Clear(Me.BackColor)
        ' Alpha 128 makes the light-blue fill half transparent.
        g.FillRectangle(New SolidBrush(Color.FromArgb(128, Color.LightBlue)), New Rectangle(x, y, txt.Width, txt.Height))

        g.Flush()
        g.Dispose()
        txt.Dispose()

    End Sub

    ''' <summary>
    ''' Filters the form's own window messages: the Windows mouse-wheel message is dropped and every
    ''' other message goes through normal processing.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Swallow mouse wheel messages, pass everything else on.
        Dim WM_MOUSEWHEEL As Integer = &H20A

        ' Skipping the base call for the wheel message means the form never acts on it.
        If m.Msg <> WM_MOUSEWHEEL Then
            MyBase.WndProc(m)
        End If

    End Sub
    ''' <summary>
    ''' The dock panel stores this string when it saves the layout. It carries the tab's title after
    ''' the "Tab." prefix, so a layout loader can tell tabs apart from other content and name them
    ''' again.
    ''' </summary>
    Protected Overrides Function GetPersistString() As String
        Return "Tab." + Me.Text
    End Function
    ''' <summary>
    ''' Appends one ControlV2 element per child control under parentElelement. Returns True on
    ''' success; on any exception it logs and returns False, and the elements already appended stay
    ''' in the document.
    ''' </summary>
    Public Function WriteTabControls(ByVal XmlDoc As Xml.XmlDocument, _
                                     ByVal parentElelement As Xml.XmlElement) As Boolean
        Try
            Dim controlNode As Xml.XmlElement
            Dim propNode As Xml.XmlElement
            For Each c As Control In Me.Controls
                ' Each element starts with a Type child holding the full type name, which
                ' LoadControlsFromXML matches to choose the class to create, followed by one child
                ' per property.
                controlNode = XmlDoc.CreateElement("ControlV2")

                propNode = XmlDoc.CreateElement("Type")
                propNode.InnerText = c.GetType.ToString
                controlNode.AppendChild(propNode)

                ' DeclaredOnly limits output to public instance properties declared on the
                ' control's own class. Inherited Control properties such as Left or Size are not
                ' written unless that class redeclares them.
                For Each p As System.Reflection.PropertyInfo In c.GetType.GetProperties(Reflection.BindingFlags.DeclaredOnly Or _
                                                                                     Reflection.BindingFlags.Public Or _
                                                                                     Reflection.BindingFlags.Instance)

                    propNode = XmlDoc.CreateElement(p.Name)
                    ' Values are written with ToString. A property that returns Nothing raises an
                    ' exception here, which ends the whole write with False.
                    propNode.InnerText = p.GetValue(c, Nothing).ToString

                    controlNode.AppendChild(propNode)
                Next
                parentElelement.AppendChild(controlNode)

            Next

            Return True
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds controls from a saved tab node. ControlV2 children are created by type name and
    ''' filled by reflection, and any other child goes to LegacyControlAdd. Returns False after
    ''' logging if any step throws; controls added before the failure stay on the form.
    ''' </summary>
    Public Function LoadControlsFromXML(ByVal XMLNode As Xml.XmlNode) As Boolean

        Try
            Dim Ctrl As Control
            Dim typeNode As Xml.XmlNode
            Dim GraphColourScheme As New SimpleTextControl.ColourScheme

            ' One scheme is loaded from settings for the whole call and shared by every text gauge
            ' created in it.
            LoadScheme(GraphColourScheme)

            For Each ChildNode As Xml.XmlNode In XMLNode.ChildNodes()
                Select Case (ChildNode.Name)
                    Case ("ControlV2")   ' Version 2 controls
                        typeNode = ChildNode.SelectSingleNode("Type")
                        Dim sCtrlName As String = typeNode.InnerText

                        ' Only these three type names are recognised, and they must equal the Type
                        ' text that WriteTabControls writes from GetType.ToString.
                        Select Case sCtrlName
                            Case ("SimpleTextControl.SimpleTxtCtrl")
                                Ctrl = New SimpleTextControl.SimpleTxtCtrl()
                                CType(Ctrl, SimpleTextControl.SimpleTxtCtrl).SetColourScheme(GraphColourScheme)
                            Case ("LiveNotes.LiveNotes")
                                Ctrl = New LiveNotes.LiveNotes()
                            Case ("TimeGraphControl.TimeGraph")
                                Ctrl = New TimeGraphControl.TimeGraph()

                            Case Else
                                ' An unrecognised type skips the whole element, so a saved control
                                ' of an unknown class is dropped silently.
                                Continue For
                        End Select

                        ' Each saved property element is matched by name against all public
                        ' properties of the new control, including inherited ones. The elements
                        ' are applied in the order they appear in the XML.
                        For Each PropNode As Xml.XmlNode In ChildNode.ChildNodes()
                            Dim Properties As System.Reflection.PropertyInfo() = Ctrl.GetType().GetProperties()
                            For Each Prop As System.Reflection.PropertyInfo In Properties
                                If Prop.Name = PropNode.Name Then
                                    ' Only the types in this chain are converted. A matched
                                    ' property of any other type is left at its default, and a
                                    ' malformed value throws and ends the load.
                                    If Prop.PropertyType Is GetType(System.String) Then
                                        Prop.SetValue(Ctrl, PropNode.InnerText, Nothing)
                                    ElseIf Prop.PropertyType Is GetType(UInt32) Then
                                        Prop.SetValue(Ctrl, UInt32.Parse(PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(Byte) Then
                                        Prop.SetValue(Ctrl, Byte.Parse(PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(Boolean) Then
                                        Prop.SetValue(Ctrl, Boolean.Parse(PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(Double) Then
                                        Prop.SetValue(Ctrl, Double.Parse(PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(System.Drawing.Color) Then
                                        ' Color.ToString yields text such as "Color [Red]". The
                                        ' bracket is at index 6 and the length is 11, so
                                        ' Substring(7, 11 - 6 - 2) gives "Red", which FromName
                                        ' turns back into a colour. A custom colour is written as
                                        ' "Color [A=255, R=10, G=20, B=30]" and is rebuilt from
                                        ' its four components.
                                        Dim ColourText As String = PropNode.InnerText.Substring(PropNode.InnerText.IndexOf("["c) + 1, PropNode.InnerText.Length - PropNode.InnerText.IndexOf("["c) - 2)
                                        If ColourText.Contains("=") Then
                                            Dim Argb As Integer() = ColourText.Split(","c).Select(Function(Part) Integer.Parse(Part.Split("="c)(1))).ToArray()
                                            Prop.SetValue(Ctrl, Drawing.Color.FromArgb(Argb(0), Argb(1), Argb(2), Argb(3)), Nothing)
                                        Else
                                            Prop.SetValue(Ctrl, Drawing.Color.FromName(ColourText), Nothing)
                                        End If
                                    ElseIf Prop.PropertyType Is GetType(CANProcessorMessages.EndianType) Then
                                        ' Enum.Parse accepts the member name that ToString wrote,
                                        ' so enum properties round-trip by name.
                                        Prop.SetValue(Ctrl, System.Enum.Parse(GetType(CANProcessorMessages.EndianType), PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(SimpleTextControl.SimpleTxtCtrl.CtrlType) Then
                                        Prop.SetValue(Ctrl, System.Enum.Parse(GetType(SimpleTextControl.SimpleTxtCtrl.CtrlType), PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(TimeGraphControl.TimeGraph.enumGraphType) Then
                                        Prop.SetValue(Ctrl, System.Enum.Parse(GetType(TimeGraphControl.TimeGraph.enumGraphType), PropNode.InnerText), Nothing)
                                    ElseIf Prop.PropertyType Is GetType(TimeGraphControl.TimeGraph.enumGraphTimespan) Then
                                        Prop.SetValue(Ctrl, System.Enum.Parse(GetType(TimeGraphControl.TimeGraph.enumGraphTimespan), PropNode.InnerText), Nothing)
                                    End If
                                    ' Stops at the first property with a matching name, since
                                    ' names are unique on a type.
                                    Exit For
                                End If
                            Next
                            ' The live value is reset to 0 and shown as "--" after every property
                            ' assignment, so saved value text never appears before the timer
                            ' refreshes the gauge.
                            If TypeOf Ctrl Is SimpleTextControl.SimpleTxtCtrl Then
                                CType(Ctrl, SimpleTextControl.SimpleTxtCtrl).ValueNumeric = 0
                                CType(Ctrl, SimpleTextControl.SimpleTxtCtrl).ValueText = "--"
                            End If
                        Next

                        ' Exact type comparison picks the handler wiring. Notes get none, matching
                        ' AddHandlers.
                        Dim T As System.Type = Ctrl.GetType()

                        Select Case T
                            Case GetType(SimpleTextControl.SimpleTxtCtrl) : AddHandlers(CType(Ctrl, SimpleTextControl.SimpleTxtCtrl))

                            Case GetType(LiveNotes.LiveNotes) 'Live notes just adds to the form
                                ' Nothing more to do, it only handles text and scrollbars
                            Case GetType(TimeGraphControl.TimeGraph) : AddHandlers(CType(Ctrl, TimeGraphControl.TimeGraph))
                        End Select

                        'Add the control
                        Me.Controls.Add(Ctrl)

                        'Fix the location of the control if it is minus (i.e. not inside the panel)
                        If Ctrl.Left < 0 Then Ctrl.Left = 0
                        If Ctrl.Top < 0 Then Ctrl.Top = 0

                        Ctrl = Nothing
                    Case Else
                        ' Elements not named ControlV2 are treated as the older layout format.
                        LegacyControlAdd(ChildNode)
                End Select
            Next ChildNode
            Return True
        Catch ex As Exception
            ' The exception is logged with the executing module's name, and the caller sees only
            ' the False result.
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Shared by double-click and the controls' ContextEdit event. For a gauge it edits the
    ''' underlying CAN parameter; for a time graph it rebuilds the graph from the edit dialog's
    ''' choices. Any exception is logged and swallowed.
    ''' </summary>
    Private Sub EditCtlDoubleClick(sender As Object, e As EventArgs)

        Try
            Select Case sender.GetType
                Case GetType(SimpleTextControl.SimpleTxtCtrl)

                    Dim cp As CANProcessorMessages = CANProcessorMessages.Instance
                    ' If no parameter has the gauge's name, cpm is Nothing and the next line
                    ' throws. The exception is caught below and only logged.
                    Dim cpm As CANProcessorMessages.CANParameter = cp.GetCANParameterByName(CType(sender, SimpleTextControl.SimpleTxtCtrl).PropName)
                    Dim sOriginalName As String = cpm.Name

                    Dim frmMsgDesc As New CANMessageDescribe(cpm)

                    frmMsgDesc.ShowDialog(MyBase.ParentForm)
                    cpm = frmMsgDesc.CANParam

                    ' The name captured before the dialog decides the path. An unchanged name
                    ' edits the parameter in place, while a renamed one replaces the entry stored
                    ' under the old name.
                    If (sOriginalName = cpm.Name) Then
                        cp.EditCANParameter(cpm)
                    Else
                        ' After a rename, the gauge's PropName must follow the new name, or
                        ' UpdateTmrTick would remove it on the next tick.
                        cp.ReplaceCANParameter(cpm, sOriginalName)

                        CType(sender, SimpleTextControl.SimpleTxtCtrl).PropName = cpm.Name
                        CType(sender, SimpleTextControl.SimpleTxtCtrl).HeaderText = cpm.Name

                        'If the message selection dock is shown, then rewrite the messageid list with
                        ' the newly edited messageids.

                        For Each d As DockContent In MyBase.DockPanel.Contents

                            ' Only the first CANMsgSelect window found is rebuilt, from the full
                            ' parameter list, so it shows the renamed entry.
                            If TypeOf d Is CANMsgSelect Then
                                CType(d, CANMsgSelect).ClearTree()
                                For Each cpm2 As CANProcessorMessages.CANParameter In CANProcessorMessages.Instance.m_CANParameters
                                    CType(d, CANMsgSelect).AddCP(cpm2)
                                Next
                                CType(d, CANMsgSelect).LoadList()
                                Exit For
                            End If
                        Next
                    End If

                ' The existing graph is replaced rather than modified. Its location and size are
                ' saved first so that the new graph takes the same place.
                Case GetType(TimeGraphControl.TimeGraph)
                    Dim Graph As TimeGraphControl.TimeGraph = CType(sender, TimeGraphControl.TimeGraph)
                    Dim ControlLoc As Point = Graph.Location
                    Dim ControlSize As Size = Graph.Size
                    Dim frmEditTimeGraph As New TabForm_TimeGraphEdit With {.GraphName = Graph.GraphTitle, .GraphType = Graph.GraphType, .GraphTimespan = Graph.GraphTimespan}
                    Dim cp As CANProcessorMessages = CANProcessorMessages.Instance
                    For Each ParameterLoop As CANProcessorMessages.CANParameter In cp.m_CANParameters
                        ' A parameter is preselected when its name matches the name of any series
                        ' on the graph.
                        If Graph.GraphSeriesList.FirstOrDefault(Function(gf) gf.Name = ParameterLoop.Name) IsNot Nothing Then
                            frmEditTimeGraph.SelectedParameters.Add(ParameterLoop)
                        End If
                    Next
                    ' Only Cancel aborts. Any other dialog result goes on to rebuild the graph.
                    If (frmEditTimeGraph.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel) Then
                        Return
                    End If

                    ' Unwires the same handlers that AddHandlers attached to the graph, before it
                    ' leaves the form.
                    RemoveHandler Graph.DoubleClick, AddressOf EditCtlDoubleClick
                    RemoveHandler Graph.ContextEdit, AddressOf EditCtlDoubleClick
                    RemoveHandler Graph.MouseLeave, AddressOf LoseFocus
                    RemoveHandler Graph.ContextProperites, AddressOf ShowProperties
                    RemoveHandler Graph.CloseControl, AddressOf CloseControl

                    Me.Controls.Remove(Graph)

                    ' If the dialog returns no selected parameters, the old graph has already been
                    ' removed and no replacement is added, so the graph disappears.
                    If frmEditTimeGraph.SelectedParameters IsNot Nothing AndAlso frmEditTimeGraph.SelectedParameters.Count > 0 Then
                        Dim GraphSeriesArr As New List(Of TimeGraphControl.TimeGraph.GraphSeriesProperties)
                        For Each CANP As CANProcessorMessages.CANParameter In frmEditTimeGraph.SelectedParameters
                            ' Each series gets a clone of the parameter, so the graph keeps its
                            ' own copy, separate from the shared list.
                            Dim SeriesProperty As New TimeGraphControl.TimeGraph.GraphSeriesProperties With {.Name = CANP.Name, .CANParameter = CANP.Clone()}
                            GraphSeriesArr.Add(SeriesProperty)
                        Next
                        Dim GraphColourScheme As New TimeGraphControl.ColourScheme
                        ' CreateGraph runs after the title, type, timespan and series are set, so
                        ' the graph is built from those values.
                        Dim GraphControl As New TimeGraphControl.TimeGraph With {.GraphTitle = frmEditTimeGraph.GraphName, .GraphType = frmEditTimeGraph.GraphType, .GraphTimespan = frmEditTimeGraph.GraphTimespan, .GraphSeriesList = GraphSeriesArr}
                        GraphControl.CreateGraph()
                        GraphControl.Size = ControlSize
                        GraphControl.Location = ControlLoc

                        GraphControl.SetColourScheme(GraphColourScheme)
                        AddHandlers(GraphControl)
                        Me.Controls.Add(GraphControl)

                    End If


            End Select
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    Public Sub TabFormDoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick

    End Sub

    Public Sub CloseTabToolStripMenuItemClick(sender As Object, e As EventArgs) Handles closeTabToolStripMenuItem.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The dialog is prefilled with the current title. Only OK renames the tab, which also changes
    ''' the string GetPersistString returns.
    ''' </summary>
    Public Sub RenameTabToolStripMenuItemClick(sender As Object, e As EventArgs) Handles renameTabToolStripMenuItem.Click

        Dim NameTab As New TabName()
        NameTab.Text = "Rename Tab"
        NameTab.NewTabName = Me.Text
        If NameTab.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Text = NameTab.NewTabName
        End If
        NameTab.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a control from the older XML layout, reading Loc and Size as "x,y" text, plus Name,
    ''' Stretch, Type and Notes. Missing elements keep their defaults: an empty point and size, an
    ''' empty name, False, "NumberGauge" and empty notes.
    ''' </summary>
    Private Sub LegacyControlAdd(ByVal xNode As Xml.XmlNode)

        Dim sValue As String
        Dim pLoc As New Point
        Dim pSize As New Size
        Dim sName As String = ""
        Dim bStretch As Boolean
        Dim sType As String
        Dim sNotes As String

        Dim valueNode As Xml.XmlNode

        valueNode = xNode.SelectSingleNode("Loc")
        If Not valueNode Is Nothing Then
            sValue = valueNode.InnerText
            ' Loc must hold two comma-separated integers. For example, "120,40" gives the point
            ' (120, 40); any other shape throws, which fails the caller's whole load.
            pLoc = New Point(Integer.Parse(sValue.Split(","c)(0)), Integer.Parse(sValue.Split(","c)(1)))
        End If
        valueNode = xNode.SelectSingleNode("Size")
        If Not valueNode Is Nothing Then
            sValue = valueNode.InnerText
            pSize = New Size(Integer.Parse(sValue.Split(","c)(0)), Integer.Parse(sValue.Split(","c)(1)))
        End If
        valueNode = xNode.SelectSingleNode("Name")
        If Not valueNode Is Nothing Then
            sName = valueNode.InnerText
        End If
        valueNode = xNode.SelectSingleNode("Stretch")
        If Not valueNode Is Nothing Then
            sValue = valueNode.InnerText
            bStretch = Boolean.Parse(sValue)
        End If
        valueNode = xNode.SelectSingleNode("Type")
        If Not valueNode Is Nothing Then
            sType = valueNode.InnerText
        Else
            ' A node without a Type element is loaded as a number gauge.
            sType = "NumberGauge"
        End If
        valueNode = xNode.SelectSingleNode("Notes")
        If Not valueNode Is Nothing Then
            sNotes = valueNode.InnerText
        Else
            sNotes = ""
        End If


        ' Any type other than BarGauge or LiveNotes, including an unknown one, falls through to a
        ' number gauge.
        Select Case sType
            Case "BarGauge"

            Case "LiveNotes"
                Dim Notes As New LiveNotes.LiveNotes

                Notes.Size = pSize
                ' These controls take Location as text, so the point is passed through ToString.
                Notes.Location = pLoc.ToString
                Notes.Notes = sNotes

                Me.Controls.Add(Notes)

                'Fix the location of the control if it is minus (i.e. not inside the panel)
                If Notes.Left < 0 Then Notes.Left = 0
                If Notes.Top < 0 Then Notes.Top = 0

                Notes = Nothing
            Case Else 'NumberGauge

                Dim txtTemp1 As New SimpleTextControl.SimpleTxtCtrl()

                ' HeaderText is assigned again further down, so its final value is the saved name.
                txtTemp1.HeaderText = txtTemp1.PropName
                txtTemp1.ValueText = ""
                txtTemp1.InRange = True
                txtTemp1.Location = pLoc.ToString
                txtTemp1.Size = pSize
                txtTemp1.HeaderText = sName
                txtTemp1.PropName = sName
                txtTemp1.Stretchable = bStretch
                AddHandlers(txtTemp1)
                Me.Controls.Add(txtTemp1)

                'Fix the location of the control if it is minus (i.e. not inside the panel)
                If txtTemp1.Left < 0 Then txtTemp1.Left = 0
                If txtTemp1.Top < 0 Then txtTemp1.Top = 0

                txtTemp1 = Nothing
        End Select

    End Sub

    ''' <summary>
    ''' Adds a number gauge for a parameter chosen in CANParamLookup, centred on the point where the
    ''' menu was opened.
    ''' </summary>
    Public Sub AddNumberGuageToolStripMenuItemClick(sender As Object, e As EventArgs) Handles addNumberGuageToolStripMenuItem.Click

        ' The cursor position is captured before the dialog opens, so moving the mouse inside the
        ' dialog does not change where the gauge lands.
        Dim dropLocation As Point = PointToClient(Cursor.Position)

        Dim SelectCANMsg As New CANParamLookup()

        ' A gauge is added only when the dialog is not cancelled and a name was chosen.
        If SelectCANMsg.ShowDialog(Me) <> DialogResult.Cancel AndAlso SelectCANMsg.SelectedName <> "" Then
            Dim GraphColourScheme As New SimpleTextControl.ColourScheme
            Dim txtCntrl As New SimpleTextControl.SimpleTxtCtrl

            LoadScheme(GraphColourScheme)

            Dim x As Integer = CInt(Math.Round((dropLocation.X - txtCntrl.Width \ 2) / m_gridWidth) * m_gridWidth)
            Dim y As Integer = CInt(Math.Round((dropLocation.Y - txtCntrl.Height \ 2) / m_gridHeight) * m_gridHeight)
            txtCntrl.SetColourScheme(GraphColourScheme)
            txtCntrl.Location = x.ToString & "," & y.ToString
            txtCntrl.PropName = SelectCANMsg.SelectedName
            txtCntrl.HeaderText = SelectCANMsg.SelectedName

            AddHandlers(txtCntrl)
            Me.Controls.Add(txtCntrl)
        End If

    End Sub

    ''' <summary>
    ''' Adds an empty notes box 16 by 6 grid cells, which is 160 by 60 pixels at the default pitch,
    ''' centred on the cursor. Notes get no handlers.
    ''' </summary>
    Public Sub NotesToolStripMenuItemClick(sender As Object, e As EventArgs) Handles notesToolStripMenuItem.Click

        Dim dropLocation As Point = PointToClient(Cursor.Position)

        Dim o As New LiveNotes.LiveNotes()
        o.Width = m_gridWidth * 16
        o.Height = m_gridHeight * 6
        ' For example, a cursor at (400, 300) gives (400 - 80) / 10 = 32 and (300 - 30) / 10 = 27,
        ' so the box is placed at (320, 270).
        Dim x As Integer = CInt(Math.Round((dropLocation.X - o.Width \ 2) / m_gridWidth) * m_gridWidth)
        Dim y As Integer = CInt(Math.Round((dropLocation.Y - o.Height \ 2) / m_gridHeight) * m_gridHeight)
        o.Location = x.ToString + "," & y.ToString
        Me.Controls.Add(o)

    End Sub

    ''' <summary>
    ''' Raised by a gauge or graph asking to be closed. Its handlers are detached by exact type,
    ''' then it is removed from the form.
    ''' </summary>
    Private Sub CloseControl(sender As Object, e As EventArgs)
        Select Case sender.GetType
            Case GetType(SimpleTextControl.SimpleTxtCtrl)
                RemoveHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).DoubleClick, AddressOf EditCtlDoubleClick
                RemoveHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).ContextEdit, AddressOf EditCtlDoubleClick
                RemoveHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).MouseLeave, AddressOf LoseFocus
                RemoveHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).ContextProperites, AddressOf ShowProperties
                RemoveHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).CloseControl, AddressOf CloseControl
            Case GetType(LiveNotes.LiveNotes)

            Case GetType(TimeGraphControl.TimeGraph)
                RemoveHandler CType(sender, TimeGraphControl.TimeGraph).DoubleClick, AddressOf EditCtlDoubleClick
                RemoveHandler CType(sender, TimeGraphControl.TimeGraph).ContextEdit, AddressOf EditCtlDoubleClick
                RemoveHandler CType(sender, TimeGraphControl.TimeGraph).MouseLeave, AddressOf LoseFocus
                RemoveHandler CType(sender, TimeGraphControl.TimeGraph).ContextProperites, AddressOf ShowProperties
                RemoveHandler CType(sender, TimeGraphControl.TimeGraph).CloseControl, AddressOf CloseControl
        End Select

        ' Notes take no handler branch but are still removed here.
        Me.Controls.Remove(CType(sender, Control))

    End Sub

    ''' <summary>
    ''' Wires edit, context-edit, mouse-leave, properties and close events by exact runtime type, so
    ''' a subclass of these controls matches no case and gets no handlers.
    ''' </summary>
    Private Sub AddHandlers(sender As Object)

        Select Case sender.GetType
            Case GetType(SimpleTextControl.SimpleTxtCtrl)
                AddHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).DoubleClick, AddressOf EditCtlDoubleClick
                AddHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).ContextEdit, AddressOf EditCtlDoubleClick
                AddHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).MouseLeave, AddressOf LoseFocus
                AddHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).ContextProperites, AddressOf ShowProperties
                AddHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).CloseControl, AddressOf CloseControl
                ' Only gauges raise ShowEnumsChanged, which EnumsChanged uses to push the setting
                ' back to the shared parameter.
                AddHandler CType(sender, SimpleTextControl.SimpleTxtCtrl).ShowEnumsChanged, AddressOf EnumsChanged
            Case GetType(LiveNotes.LiveNotes)

            Case GetType(TimeGraphControl.TimeGraph)
                AddHandler CType(sender, TimeGraphControl.TimeGraph).DoubleClick, AddressOf EditCtlDoubleClick
                AddHandler CType(sender, TimeGraphControl.TimeGraph).ContextEdit, AddressOf EditCtlDoubleClick
                AddHandler CType(sender, TimeGraphControl.TimeGraph).MouseLeave, AddressOf LoseFocus
                AddHandler CType(sender, TimeGraphControl.TimeGraph).ContextProperites, AddressOf ShowProperties
                AddHandler CType(sender, TimeGraphControl.TimeGraph).CloseControl, AddressOf CloseControl
        End Select

    End Sub

    ''' <summary>
    ''' Copies the gauge's ShowEnums flag onto the shared parameter of the same name. If the name is
    ''' unknown, the lookup returns Nothing and the resulting exception is only logged.
    ''' </summary>
    Private Sub EnumsChanged(sender As Object, e As EventArgs)
        Dim cp As CANProcessorMessages = CANProcessorMessages.Instance
        Try
            cp.GetCANParameterByName(CType(sender, SimpleTextControl.SimpleTxtCtrl).PropName).ShowEnums = CType(sender, SimpleTextControl.SimpleTxtCtrl).ShowEnums

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    Private Sub LoseFocus(sender As Object, e As EventArgs)


    End Sub

    ''' <summary>
    ''' Shows the sender as a colour scheme in a Properties window. An open window is reused;
    ''' otherwise a floating one is created with PropsChanged wired to UpdateColourScheme. The
    ''' handler is attached only to windows created here.
    ''' </summary>
    Private Sub ShowProperties(sender As Object, e As EventArgs)
        Try
            Dim ColourSchemeData As SimpleTextControl.ColourScheme = CType(sender, SimpleTextControl.ColourScheme)
            ' The first Properties content found in the dock panel gets the object, and the method
            ' returns without creating another window.
            For Each doc As DockContent In Me.DockPanel.Contents
                If TypeOf doc Is Properties Then
                    CType(doc, Properties).PropObject = ColourSchemeData
                    Return
                End If
            Next
            Dim Prop As New Properties()
            Prop.PropObject = ColourSchemeData
            AddHandler Prop.PropsChanged, AddressOf UpdateColourScheme
            Prop.Show(MyBase.DockPanel, DockState.Float)
        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Proposes the name "Tab" plus a number for a new document tab and opens it in the same dock
    ''' panel if the dialog returns OK.
    ''' </summary>
    Public Sub AddTabToolStripMenuItemClick(sender As Object, e As EventArgs) Handles addTabToolStripMenuItem.Click

        Dim nTab As New TabName()
        Dim i As Integer = 1
        Dim s As String = "Tab" & i
        ' A single pass in document order bumps the number each time a document's title equals the
        ' current candidate. For example, tabs titled Tab1 then Tab2 lead to Tab3.
        For Each d As DockContent In MyBase.DockHandler.DockPanel.Documents
            If d.Text = s Then
                i += 1 : s = "Tab" & i
            End If
        Next
        nTab.NewTabName = s
        If nTab.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim newTab As New TabForm
            newTab.Text = nTab.NewTabName

            newTab.Show(Me.DockHandler.DockPanel, DockState.Document)
        End If
        nTab.Dispose()

    End Sub

    ''' <summary>
    ''' Defines a new CAN parameter through CANMessageDescribe, registers it and, if a CANMsgSelect
    ''' window is open, adds it there and places a gauge for it at the menu position.
    ''' </summary>
    Public Sub AddParameterToolStripMenuItemClick(sender As Object, e As EventArgs) Handles addParameterToolStripMenuItem.Click

        Dim dropLocation As Point = PointToClient(Cursor.Position)

        Dim sel As New CANMessageDescribe()

        Dim cp As CANProcessorMessages = CANProcessorMessages.Instance

        Dim cpm As New CANProcessorMessages.CANParameter

        If sel.ShowDialog(MyBase.ParentForm) = Windows.Forms.DialogResult.OK Then

            cpm = sel.CANParam
            ' The parameter is registered before the Nothing check, so the check affects only the
            ' list and gauge updates that follow.
            cp.AddNewCANParameter(cpm)
            If Not cpm Is Nothing Then
                ' The gauge is placed only inside the first CANMsgSelect match. With no such
                ' window open, the parameter is registered but no gauge appears.
                For Each doc As DockContent In MyBase.DockPanel.Contents

                    If TypeOf doc Is CANMsgSelect Then
                        CType(doc, CANMsgSelect).AddCP(cpm)
                        CType(doc, CANMsgSelect).LoadList()

                        Dim GraphColourScheme As New SimpleTextControl.ColourScheme
                        Dim txtCntrl As New SimpleTextControl.SimpleTxtCtrl

                        LoadScheme(GraphColourScheme)

                        Dim x As Integer = CInt(Math.Round((dropLocation.X - txtCntrl.Width \ 2) / m_gridWidth) * m_gridWidth)
                        Dim y As Integer = CInt(Math.Round((dropLocation.Y - txtCntrl.Height \ 2) / m_gridHeight) * m_gridHeight)
                        txtCntrl.SetColourScheme(GraphColourScheme)
                        txtCntrl.Location = x.ToString & "," & y.ToString
                        txtCntrl.PropName = cpm.Name
                        txtCntrl.HeaderText = cpm.Name

                        AddHandlers(txtCntrl)
                        Me.Controls.Add(txtCntrl)
                        sel.Dispose()
                        Return
                    End If
                Next
            End If

        End If
        sel.Dispose()

    End Sub

    ''' <summary>
    ''' Same flow as the number gauge, but the control is switched to the bar type before its size
    ''' is read for snapping.
    ''' </summary>
    Public Sub AddBarGraphToolStripMenuItemClick(sender As Object, e As EventArgs) Handles addBarGraphToolStripMenuItem.Click

        Dim dropLocation As Point = PointToClient(Cursor.Position)

        Dim SelectCANMsg As New CANParamLookup()

        If SelectCANMsg.ShowDialog(Me) <> DialogResult.Cancel AndAlso SelectCANMsg.SelectedName <> "" Then

            Dim GraphColourScheme As New SimpleTextControl.ColourScheme
            Dim txtCntrl As New SimpleTextControl.SimpleTxtCtrl

            LoadScheme(GraphColourScheme)

            txtCntrl.CtlType = SimpleTextControl.SimpleTxtCtrl.CtrlType.BAR_CTRL

            Dim x As Integer = CInt(Math.Round((dropLocation.X - txtCntrl.Width \ 2) / m_gridWidth) * m_gridWidth)
            Dim y As Integer = CInt(Math.Round((dropLocation.Y - txtCntrl.Height \ 2) / m_gridHeight) * m_gridHeight)
            txtCntrl.Location = x.ToString & "," & y.ToString
            txtCntrl.PropName = SelectCANMsg.SelectedName
            txtCntrl.HeaderText = SelectCANMsg.SelectedName
            txtCntrl.SetColourScheme(GraphColourScheme)
            AddHandlers(txtCntrl)
            Me.Controls.Add(txtCntrl)
        End If

    End Sub

    ''' <summary>
    ''' Adds a dial gauge 8 by 8 grid cells (80 by 80 pixels) for a chosen parameter, centred on the
    ''' menu position.
    ''' </summary>
    Public Sub AddDialToolStripMenuItemClick(sender As Object, e As EventArgs) Handles addDialToolStripMenuItem.Click

        Dim dropLocation As Point = PointToClient(Cursor.Position)

        Dim SelectCANMsg As New CANParamLookup()

        If SelectCANMsg.ShowDialog(Me) <> DialogResult.Cancel AndAlso SelectCANMsg.SelectedName <> "" Then

            Dim GraphColourScheme As New SimpleTextControl.ColourScheme
            Dim txtCntrl As New SimpleTextControl.SimpleTxtCtrl

            LoadScheme(GraphColourScheme)

            txtCntrl.CtlType = SimpleTextControl.SimpleTxtCtrl.CtrlType.GAU_CTRL
            txtCntrl.Width = m_gridWidth * 8
            txtCntrl.Height = m_gridHeight * 8
            ' For example, a cursor X of 255 gives (255 - 40) / 10 = 21.5, and rounding to even
            ' gives 22, so Left is 220.
            Dim x As Integer = CInt(Math.Round((dropLocation.X - txtCntrl.Width \ 2) / m_gridWidth) * m_gridWidth)
            Dim y As Integer = CInt(Math.Round((dropLocation.Y - txtCntrl.Height \ 2) / m_gridHeight) * m_gridHeight)
            txtCntrl.Location = x.ToString & "," & y.ToString
            txtCntrl.PropName = SelectCANMsg.SelectedName
            txtCntrl.HeaderText = SelectCANMsg.SelectedName
            txtCntrl.SetColourScheme(GraphColourScheme)
            AddHandlers(txtCntrl)
            Me.Controls.Add(txtCntrl)
        End If
    End Sub

    ''' <summary>
    ''' Adds a time graph 30 by 20 grid cells (300 by 200 pixels) using the dialog's title, type,
    ''' timespan and parameters. Only OK creates it.
    ''' </summary>
    Private Sub AddTimeGraphToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddTimeGraphToolStripMenuItem.Click

        Dim dropLocation As Point = PointToClient(Cursor.Position)

        Dim frmEditTimeGraph As New TabForm_TimeGraphEdit

        'Generate a default title/name and place in dialog as default
        Dim MaxTimeGraphNumber As Integer = 0
        Dim CurrentTimeGraphNumber As Integer

        For Each Ctrl As Control In Me.Controls
            If TypeOf Ctrl Is TimeGraphControl.TimeGraph Then
                Dim TempGraph As TimeGraphControl.TimeGraph = CType(Ctrl, TimeGraphControl.TimeGraph)

                ' Only titles of the form "Time Graph " plus text count. The 11 characters of that
                ' prefix are cut off and the rest must parse as an integer.
                If TempGraph.GraphTitle.StartsWith("Time Graph ") AndAlso TempGraph.GraphTitle.Length > 11 Then
                    If Integer.TryParse(TempGraph.GraphTitle.Substring(11), CurrentTimeGraphNumber) AndAlso _
                        CurrentTimeGraphNumber > MaxTimeGraphNumber Then
                        MaxTimeGraphNumber = CurrentTimeGraphNumber
                    End If
                End If
            End If
        Next

        ' The default title is one above the highest number found. For example, graphs titled
        ' "Time Graph 2" and "Time Graph 5" lead to "Time Graph 6"; with none, the title is "Time
        ' Graph 1".
        frmEditTimeGraph.GraphName = String.Format("Time Graph {0}", MaxTimeGraphNumber + 1)

        If (frmEditTimeGraph.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

            Dim GraphSeriesArr As New List(Of TimeGraphControl.TimeGraph.GraphSeriesProperties)
            ' Each selected parameter is cloned into its own series, as in the graph edit path.
            For Each CANP As CANProcessorMessages.CANParameter In frmEditTimeGraph.SelectedParameters
                Dim SeriesProperty As New TimeGraphControl.TimeGraph.GraphSeriesProperties With {.Name = CANP.Name, .CANParameter = CANP.Clone()}
                GraphSeriesArr.Add(SeriesProperty)
            Next

            Dim GraphColourScheme As New TimeGraphControl.ColourScheme
            Dim GraphControl As New TimeGraphControl.TimeGraph With {.GraphTitle = frmEditTimeGraph.GraphName, .GraphType = frmEditTimeGraph.GraphType, .GraphTimespan = frmEditTimeGraph.GraphTimespan, .GraphSeriesList = GraphSeriesArr}
            GraphControl.CreateGraph()
            GraphControl.Width = m_gridWidth * 30
            GraphControl.Height = m_gridHeight * 20
            Dim x As Integer = CInt(Math.Round((dropLocation.X - GraphControl.Width \ 2) / m_gridWidth) * m_gridWidth)
            Dim y As Integer = CInt(Math.Round((dropLocation.Y - GraphControl.Height \ 2) / m_gridHeight) * m_gridHeight)
            GraphControl.Location = New Point(x, y)

            GraphControl.SetColourScheme(GraphColourScheme)
            AddHandlers(GraphControl)
            Me.Controls.Add(GraphControl)


        End If


    End Sub

    ''' <summary>
    ''' Applies an edited scheme to every gauge on every TabForm in the dock panel, then saves it as
    ''' the default. Time graphs and notes are not touched.
    ''' </summary>
    Private Sub UpdateColourScheme(ColourSchemeIn As Object)
        Try
            Dim ColourSchemeData As SimpleTextControl.ColourScheme = CType(ColourSchemeIn, SimpleTextControl.ColourScheme)
            ' Walks all dock contents, not just this tab, so one edit recolours every tab at once.
            For Each Doc As DockContent In MyBase.DockPanel.Contents
                If TypeOf Doc Is TabForm Then
                    For Each ctrl As Control In Doc.Controls
                        If TypeOf ctrl Is SimpleTextControl.SimpleTxtCtrl Then
                            CType(ctrl, SimpleTextControl.SimpleTxtCtrl).SetColourScheme(ColourSchemeData)
                        End If
                    Next
                End If
            Next
            ' Saving after applying means new gauges created through LoadScheme pick up the edited
            ' colours.
            SaveScheme(ColourSchemeData)

        Catch ex As Exception
            ZalviRio.DebugLog.Instance.LogException(System.Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the given scheme from the ColourScheme.Default settings. Each gauge-creating path
    ''' calls it before SetColourScheme, so new gauges start with the saved colours and font.
    ''' </summary>
    Private Sub LoadScheme(ByRef DefaultScheme As SimpleTextControl.ColourScheme)

        DefaultScheme.DialColour = ColourScheme.Default.DialColour
        DefaultScheme.ErrorColour = ColourScheme.Default.ErrorColour
        DefaultScheme.BackColour = ColourScheme.Default.BackColour
        DefaultScheme.FontColour = ColourScheme.Default.FontColour
        DefaultScheme.Font = ColourScheme.Default.Font
        DefaultScheme.BarColour1 = ColourScheme.Default.BarColour1
        DefaultScheme.BarColour2 = ColourScheme.Default.BarColour2
        DefaultScheme.PeakColour = ColourScheme.Default.PeakColour

    End Sub

    ''' <summary>
    ''' Copies each scheme field into the ColourScheme.Default settings, the reverse of LoadScheme.
    ''' </summary>
    Private Sub SaveScheme(ByVal Scheme As SimpleTextControl.ColourScheme)

        ColourScheme.Default.DialColour = Scheme.DialColour
        ColourScheme.Default.ErrorColour = Scheme.ErrorColour
        ColourScheme.Default.Font = Scheme.Font
        ColourScheme.Default.BackColour = Scheme.BackColour
        ColourScheme.Default.FontColour = Scheme.FontColour
        ColourScheme.Default.BarColour1 = Scheme.BarColour1
        ColourScheme.Default.BarColour2 = Scheme.BarColour2
        ColourScheme.Default.PeakColour = Scheme.PeakColour

        ' Save persists the settings, so the scheme survives a restart.
        ColourScheme.Default.Save()

    End Sub

    ''' <summary>
    ''' Entering the tab's own surface clears the active control, taking focus away from any child
    ''' control.
    ''' </summary>
    Public Sub TabFormMouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
        MyBase.ActiveControl = Nothing
    End Sub

    Public Sub TabFormPaint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

    End Sub

    ''' <summary>
    ''' Invalidating forces a full repaint after each resize, which also wipes any grid or drag
    ''' preview drawn straight onto the form.
    ''' </summary>
    Public Sub TabFormResize(sender As Object, e As EventArgs) Handles MyBase.Resize

        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Detaches from the CANWrapper singleton events attached in the constructor and stops the
    ''' update timer, so no tick or connection event reaches the closing form.
    ''' </summary>
    Public Sub TabFormFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        RemoveHandler CANWrapper.Instance().CANDisconnected, AddressOf HandleCANDisconnection
        RemoveHandler CANWrapper.Instance().CANConnected, AddressOf HandleCANConnection

        UpdateTmr.Enabled = False
    End Sub

End Class
