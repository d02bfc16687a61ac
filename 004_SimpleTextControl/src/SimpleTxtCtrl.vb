' Shows one CAN-bus parameter as a text line, a horizontal or vertical bar, or a round dial, and
' lets the user move, resize and change the style of the control on its parent at runtime. The
' constructor starts a background worker and subscribes to the CAN wrapper's receive event.
' NewCANData queues only frames whose ID and frame type match the current parameter, and the
' worker decodes and filters them into a shared output value. UpdateControl, called from outside,
' looks the parameter up by PropName and turns that value into display text, range flag, enum text
' and scale limits, then invalidates so the paint handler draws the frame and the style-specific
' graphic. Mouse handlers choose a move or one of eight resize handles from how close the pointer
' is to the edges, and they snap position and size to a 10-pixel grid.
Imports ZalviRio

Partial Public Class SimpleTxtCtrl
    Inherits UserControl

    'Now All of the Canbus interface stuff:
    Dim m_oCanParameter As CalnoLin.CANProcessorMessages.CANParameter

    'Shared variables for processing recieved messages and loading requests from slaves
    Dim m_bEnableThread_ProcessReceivedMessages As Boolean
    Dim m_oThread_ProcessReceivedMessages As Threading.Thread
    'Concurrent queue to pass message received from thread 0 main thread
    Dim m_oQueueCANMessagesRecieved As Collections.Concurrent.ConcurrentQueue(Of CalnoLin.iFaceCANMsg)
    ''' <summary>
    ''' Written by the worker after each accepted frame and read by UpdateControl. Many frames can
    ''' be filtered into it between two screen updates, and only the latest result is shown.
    ''' </summary>
    Dim m_dblOutputValue As Double '- Added so we can recieve multiple messages before updating the control

#Region " Control Code here " '' cut from original
    Dim in_Parent As Boolean = True
    ''' <summary>
    ''' Supplies every colour and the bar and gauge font. SetColourScheme replaces it, and the
    ''' Properties menu passes this same object out for editing.
    ''' </summary>
    Dim m_ColourScheme As New ColourScheme
    ''' <summary>
    ''' Chosen in MouseMove while no drag is in progress. It is read on mouse down to start a drag
    ''' and during the drag to choose between moving and sizing.
    ''' </summary>
    Dim CtrlSizeMove As SizeMove
    ''' <summary>
    ''' Which edge or corner is being dragged; it is only meaningful when CtrlSizeMove is SIZE.
    ''' </summary>
    Dim CtrlSizePoints As SizePoints
    ''' <summary>
    ''' Corners use twice this margin, so an 8 by 8 pixel square at each corner starts a diagonal
    ''' resize and a 4 pixel strip along each edge starts a one-sided resize.
    ''' </summary>
    Const SIZE_GRIP_MARGIN As Integer = 4      'Number of pixels beyond frame borders that still defines a resize manipulation.
    ''' <summary>
    ''' Snap step for moving, resizing and mouse-wheel scaling. DrawBorder also uses it as the
    ''' corner radius offset, and the gauge uses it as the inset of its error ring.
    ''' </summary>
    Const GRID_SIZE As Integer = 10
    ''' <summary>
    ''' Lower limit for widths and heights taken directly from the pointer position on right and
    ''' bottom handles. The MinimumSize check in CtrlSize still applies afterwards.
    ''' </summary>
    Const MIN_SIZE As Integer = 5
    ''' <summary>
    ''' StartX and StartY are the press point inside the control, used when moving. StartL, StartT,
    ''' StartW and StartH are the bounds at the press, and CtrlSize replaces them after every
    ''' accepted step.
    ''' </summary>
    Dim StartX As Integer, StartY As Integer, StartL As Integer, StartT As Integer, StartW As Integer, StartH As Integer
    ''' <summary>
    ''' True from a mouse down that found a move or size mode until mouse up. While it is set,
    ''' MouseMove stops re-testing the pointer position and applies the drag instead.
    ''' </summary>
    Dim Dragging As Boolean
    ''' <summary>
    ''' These events are raised by the context-menu and key handlers at the end of the class.
    ''' ContextProperites sends the colour scheme, not the control, as its sender.
    ''' </summary>
    Event ContextEdit(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Event ContextProperites(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Event CloseControl(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Event ShowEnumsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Access to lnk.Property.Name, used for mouse over status bar description
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PropName As String
    ''' <summary>
    ''' Key passed to GetCANParameterByName on every UpdateControl call, so a new name takes effect
    ''' at the next update.
    ''' </summary>
    Public Property PropName() As String
        Get
            Return m_PropName
        End Get
        Set(ByVal value As String)
            m_PropName = value
        End Set
    End Property

    ''' <summary>
    ''' For storing whether the value is in Range or not
    ''' </summary>
    ''' <remarks></remarks>
    Private m_InRange As Boolean = False
    ''' <summary>
    ''' Drives the background colour in DrawBorder and the error ring in the gauge hub.
    ''' UpdateControl overwrites the field on each call.
    ''' </summary>
    Public Property InRange() As Boolean
        Get
            Return m_InRange
        End Get
        Set(ByVal value As Boolean)
            m_InRange = value
        End Set
    End Property

    ''' <summary>
    ''' Access to lnk.Property.TextLabel, used for showing the label string
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Text As String = ""
    ''' <summary>
    ''' The drawing routines read m_Text directly. This setter only adds the repaint.
    ''' </summary>
    Public Property HeaderText() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Access to value string. Includes 'Fake' Autosizing out in here.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ValueText As String = ""
    ''' <summary>
    ''' The getter pads values that are not negative with one space so they line up with negative
    ''' ones. For example "12.5" is returned as " 12.5" and "-3" as "-3". The setter trims, but
    ''' UpdateControl writes the field directly without trimming. The minimum-size measurements use
    ''' the unpadded field.
    ''' </summary>
    Public Property ValueText() As String
        Get
            If m_ValueText.StartsWith("-") Then
                Return m_ValueText
            Else
                Return " " & m_ValueText
            End If
        End Get
        Set(ByVal value As String)
            m_ValueText = value.Trim
        End Set
    End Property

    Private m_FontName As String = "Century Gothic"
    Private m_FontSize As SizeF

    ''' <summary>
    ''' Access to property value, used for auto control scaling
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Stretchable As Boolean = False
    ''' <summary>
    ''' Keeps the context-menu check mark in step with the field and repaints. The menu click
    ''' handler changes the field without repainting.
    ''' </summary>
    Public Property Stretchable() As Boolean
        Get
            Return m_Stretchable
        End Get
        Set(ByVal value As Boolean)
            m_Stretchable = value
            stretchableToolStripMenuItem.Checked = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Access to the connection status of the controls associated runtime parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Disconnected As Boolean = False
    ''' <summary>
    ''' Setter forces a repaint whenever the connection flag changes.
    ''' </summary>
    Public Property Disconnected() As Boolean
        Get
            Return m_Disconnected
        End Get
        Set(ByVal value As Boolean)
            m_Disconnected = value
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Access to dimension property, used to store the the dimensions string to file
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Dimensions() As String
        Get
            ' Returns Size.ToString, for example "{Width=120, Height=30}", which is the format the
            ' setter below parses back.
            Return Me.Size.ToString
        End Get
        Set(ByVal value As String)
            Dim values() As String
            ' Splitting "{Width=120, Height=30}" on the comma and stripping braces, equals signs
            ' and the two words leaves "120" and " 30". New Size then converts these strings to
            ' integers implicitly. A string without a comma makes values(1) throw
            ' IndexOutOfRangeException.
            values = Split(value, ",")
            Dim iy As Integer
            For iy = 0 To values.Length - 1
                values(iy) = values(iy).Replace("{", "")
                values(iy) = values(iy).Replace("=", "")
                values(iy) = values(iy).Replace("}", "")
                values(iy) = values(iy).Replace("Width", "")
                values(iy) = values(iy).Replace("Height", "")
            Next
            Me.Size = New Size(values(0), values(1))
        End Set
    End Property

    ''' <summary>
    ''' Min and Max hold the parameter's valid range, copied in UpdateControl. The bar uses Max only
    ''' when the viewable span is zero.
    ''' </summary>
    Private m_Min As Double
    Public Property Min() As Double
        Get
            Return m_Min
        End Get
        Set(ByVal value As Double)
            m_Min = value
        End Set
    End Property
    Private m_Max As Double
    Public Property Max() As Double
        Get
            Return m_Max
        End Get
        Set(ByVal value As Double)
            m_Max = value
        End Set
    End Property

    ''' <summary>
    ''' MinViewable and MaxViewable set the scale of the bar and the dial; values outside them are
    ''' clamped to an empty or full fill.
    ''' </summary>
    Private m_MinViewable As Double
    Public Property MinViewable() As Double
        Get
            Return m_MinViewable
        End Get
        Set(ByVal value As Double)
            m_MinViewable = value
        End Set
    End Property
    Private m_MaxViewable As Double
    Public Property MaxViewable() As Double
        Get
            Return m_MaxViewable
        End Get
        Set(ByVal value As Double)
            m_MaxViewable = value
        End Set
    End Property

    ''' <summary>
    ''' Access to lnk.ValueNumeric for use in autosizing and placing of controls elements. 
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ValueNumeric As Double
    ''' <summary>
    ''' Numeric value drawn by the bar and the gauge. UpdateControl sets it to the filtered output
    ''' value.
    ''' </summary>
    Public Property ValueNumeric() As Double
        Get
            Return m_ValueNumeric
        End Get
        Set(ByVal value As Double)
            m_ValueNumeric = value
        End Set
    End Property

    ''' <summary>
    ''' Selects the drawing branch in SimpleTxtCtrlPaint. Any value outside these three falls into
    ''' Case Else and is drawn as text.
    ''' </summary>
    Enum CtrlType
        TXT_CTRL '0 '- just a simple textarea. 
        BAR_CTRL '1 '- a bar/column graph. 
        GAU_CTRL '2 '- a dial/circular gauge. 
    End Enum
    ''' <summary>
    ''' Access to lnk.DisplayType for use in autosizing and placing of controls
    ''' </summary>
    ''' <remarks></remarks>
    Private m_CtlType As CtrlType
    ''' <summary>
    ''' The setter does not repaint; the style menu handlers call Invalidate after setting it.
    ''' </summary>
    Public Property CtlType() As CtrlType
        Get
            Return m_CtlType
        End Get
        Set(ByVal value As CtrlType)
            m_CtlType = value
        End Set
    End Property

    ''' <summary>
    ''' Access to property value, used to show or hide gauge peak needle
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ShowPeak As Boolean
    ''' <summary>
    ''' Keeps the menu check in step. DrawGaugeToRect tests the menu item's Checked state, not this
    ''' field.
    ''' </summary>
    Public Property ShowPeak() As Boolean
        Get
            Return m_ShowPeak
        End Get
        Set(ByVal value As Boolean)
            m_ShowPeak = value
            enablePeakToolStripMenuItem.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Access to lnk.EnumText. Used to display either Enumtext or valuetext
    ''' </summary>
    ''' <remarks></remarks>
    Private m_EnumTxt As String = ""
    ''' <summary>
    ''' UpdateControl sets it to the parameter's enum name for whole-number values and to empty
    ''' otherwise. The text style draws it in place of the value when enums are shown and it is not
    ''' empty.
    ''' </summary>
    Public Property EnumText() As String
        Get
            Return m_EnumTxt
        End Get
        Set(ByVal value As String)
            m_EnumTxt = value
        End Set
    End Property

    ''' <summary>
    ''' Access to property value, used in storing values for screen refresh data.
    ''' </summary>
    Public Property Location() As String
        Get
            ' Shadows the base Location with a string form such as "{X=30,Y=40}", so screen
            ' layouts can be saved and restored as text.
            Return MyBase.Location.ToString
        End Get
        Set(ByVal value As String)
            Dim values() As String
            ' "{X=30,Y=40}" splits into "{X=30" and "Y=40}", which become "30" and "40" once
            ' braces, equals signs and the letters are removed. New Point converts them
            ' implicitly.
            values = Split(value, ",")
            Dim iy As Integer
            For iy = 0 To values.Length - 1
                values(iy) = values(iy).Replace("{", "")
                values(iy) = values(iy).Replace("=", "")
                values(iy) = values(iy).Replace("}", "")
                values(iy) = values(iy).Replace("X", "")
                values(iy) = values(iy).Replace("Y", "")
            Next
            MyBase.Location = New Point(values(0), values(1))
        End Set
    End Property

    ''' <summary>
    ''' Highest value held by DrawPeakToRect.
    ''' </summary>
    Private m_Peak As Double
    ''' <summary>
    ''' Time in ticks when m_Peak was last set. Together with m_Peak it lets the peak needle hold
    ''' for two seconds.
    ''' </summary>
    Private m_PeakTick As Long
    Private m_CenterAlign As Boolean

    ''' <summary>
    ''' This property centers the bar or dial on zero, 
    ''' filling towards the minimum or the maximum.</summary>  
    ''' <value>True Or false</value>
    ''' <remarks></remarks>
    Public Property CenterAlign() As Boolean
        Get
            ' Bar and gauge drawing read this through the CenterAlign property.
            Return m_CenterAlign
        End Get
        Set(ByVal value As Boolean)
            ' Keeps the menu check in step; neither this setter nor the menu handler repaints.
            m_CenterAlign = value
            centerAlignToolStripMenuItem.Checked = value
        End Set
    End Property
    Private m_ShowEnums As Boolean
    ''' <summary>
    ''' The paint handler tests this property, while the unstretched text path tests the menu item's
    ''' Checked state. This setter and the menu click handler keep the two equal.
    ''' </summary>
    Public Property ShowEnums() As Boolean
        Get
            Return m_ShowEnums
        End Get
        Set(ByVal value As Boolean)
            m_ShowEnums = value
            showEnumsToolStripMenuItem.Checked = value
        End Set
    End Property

#End Region '' cut from original


#Region " CANBus Interface "

    ''' <summary>
    ''' InitializeComponent must run first so the menu items touched by the property setters exist.
    ''' The queue is created before the thread starts because the worker reads it immediately. The
    ''' CAN handler is attached last, so no frame can arrive before the queue is ready. DoubleBuffer
    ''' draws each paint off-screen first to cut flicker.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        'Set Control style
        'So flicker is minimized.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        'First initialise concurrent queues
        m_oQueueCANMessagesRecieved = New Collections.Concurrent.ConcurrentQueue(Of CalnoLin.iFaceCANMsg)
        'Spawn threads
        m_bEnableThread_ProcessReceivedMessages = True
        m_oThread_ProcessReceivedMessages = New Threading.Thread(AddressOf DoWork_ProcessRecievedMessages)
        ' A background thread does not keep the process alive once the foreground threads have
        ' ended.
        m_oThread_ProcessReceivedMessages.IsBackground = True
        m_oThread_ProcessReceivedMessages.Start()

        'and finally register with the CANWrapper to receive notification of new messages
        AddHandler CalnoLin.CANWrapper.Instance.CANMessageRcvd, AddressOf NewCANData
    End Sub

    ''' <summary>
    ''' Runs on whichever thread raises CANMessageRcvd. A frame is queued only if its ID equals the
    ''' parameter's MsgID and its type matches ExtenedID. For example, a parameter with a standard
    ''' ID drops a frame with the same ID that is flagged extended. Decoding is left to the worker
    ''' so this handler returns quickly.
    ''' </summary>
    Public Sub NewCANData(ByVal CANMsg As CalnoLin.iFaceCANMsg, ByVal CANTime As UInt32)
        If Not m_oCanParameter Is Nothing Then
            ' IIf returns Object, so CType converts the chosen enum constant back before the
            ' comparison. Both branches are plain constants, so evaluating both has no side
            ' effects.
            If (CANMsg.ID = m_oCanParameter.MsgID) AndAlso (CANMsg.MsgType = CType(IIf(m_oCanParameter.ExtenedID, CalnoLin.iFaceCANMsgType.IFACE_CAN_MSG_EXT, CalnoLin.iFaceCANMsgType.IFACE_CAN_MSG_STD), CalnoLin.iFaceCANMsgType)) Then
                'We have a message queue 
                m_oQueueCANMessagesRecieved.Enqueue(CANMsg)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drains the queue, and for each frame asks the parameter whether its multiplex state applies.
    ''' Accepted frames are decoded and then filtered against the previous output value. Rejected
    ''' frames are dropped. The one-millisecond sleep after each drain keeps the polling loop from
    ''' occupying a core while the queue is empty.
    ''' </summary>
    Private Sub DoWork_ProcessRecievedMessages()
        Dim Canmsg As CalnoLin.iFaceCANMsg
        Dim dblNewOutputValue As Double

        'Processes all recieved messages
        While m_bEnableThread_ProcessReceivedMessages
            ' The Count check ends the inner loop when the queue is empty. A TryDequeue that
            ' returns False simply skips to the next test.
            While m_oQueueCANMessagesRecieved.Count > 0
                'Process all of the recieved messages

                If m_oQueueCANMessagesRecieved.TryDequeue(Canmsg) Then
                    ' Frames only reach the queue after NewCANData has seen m_oCanParameter set.
                    If m_oCanParameter.CheckMultiplexState(Canmsg.Data) Then
                        dblNewOutputValue = m_oCanParameter.CalculateOutputValue(Canmsg.Data)
                        ' The previous filtered value goes in with the new one, so the filter
                        ' state carries over from frame to frame in this single field.
                        m_dblOutputValue = m_oCanParameter.GetFiltertedValue(m_dblOutputValue, dblNewOutputValue)
                    Else
                        'This is a message that is being multiplexed and will be decoded for the screen refresh thread
                    End If
                End If

            End While
            'Sleep to give other script a change to run
            Threading.Thread.Sleep(1)
        End While
    End Sub

    ''' <summary>
    ''' Rebuilds all display state from the latest filtered value and requests one repaint at the
    ''' end. The fields are written directly, so the individual property setters do not each trigger
    ''' a repaint. Because the parameter is looked up again on every call, NewCANData starts
    ''' matching a new parameter's frames right after PropName changes.
    ''' </summary>
    Public Sub UpdateControl()
        '' Updates the control state - may include autosizing 
        Dim CANParams As CalnoLin.CANProcessorMessages = CalnoLin.CANProcessorMessages.Instance

        m_oCanParameter = CANParams.GetCANParameterByName(m_PropName)

        'Configure the 2 variables that identify the status of the Text Control being Updated
        Dim strVal As String = m_oCanParameter.FormatOutputValue(m_dblOutputValue)
        Dim boolInRange As Boolean

        ' The range is inclusive. With Min 0 and Max 100, a value of 100 counts as in range and
        ' 100.5 does not.
        If (m_dblOutputValue >= m_oCanParameter.Min) AndAlso (m_dblOutputValue <= m_oCanParameter.Max) Then
            boolInRange = True
        Else
            boolInRange = False
        End If

        'Might not want to be checking enums in this control, but we check it anway
        If m_dblOutputValue Mod 1 = 0 Then
            m_EnumTxt = m_oCanParameter.GetEnumFromVal(CInt(m_dblOutputValue))
        Else
            m_EnumTxt = ""
        End If

        m_ValueText = strVal
        m_InRange = boolInRange

        'Gauge Attributes
        m_Min = m_oCanParameter.Min
        ' The copied limits feed the bar and dial scale, and Max also covers the zero-span bar
        ' case.
        m_Max = m_oCanParameter.Max
        m_MinViewable = m_oCanParameter.MinViewable
        m_MaxViewable = m_oCanParameter.MaxViewable
        m_ValueNumeric = m_dblOutputValue
        ' Marks the control for repaint; SimpleTxtCtrlPaint then draws from the fields set above.
        Me.Invalidate()

    End Sub

#End Region

    ''' <summary>
    ''' DrawBorder must run first because it fills the background and sets the Region that the style
    ''' routines draw over. Each paint also shows only the context-menu entries that apply to the
    ''' current style. For the gauge, the peak entry is hidden while centre alignment is checked,
    ''' because the centre-aligned dial never draws a peak needle.
    ''' </summary>
    Public Sub SimpleTxtCtrlPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim grfx As Graphics = e.Graphics
        grfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Call Methods to paint border and draw text
        DrawBorder(Me.ClientRectangle, grfx) 'Also sets the control Region
        Select Case CtlType
            Case CtrlType.TXT_CTRL ' = 0 '- just a simple textarea. 
                enablePeakToolStripMenuItem.Visible = False
                centerAlignToolStripMenuItem.Visible = False
                showEnumsToolStripMenuItem.Visible = True
                ' The enum name replaces the number only when enums are enabled and the last
                ' update found a name.
                If ShowEnums = True AndAlso EnumText <> "" Then
                    DrawScaledTextToRect(Me.ClientRectangle, m_Text & " " & EnumText, Me.Font, grfx)
                Else
                    DrawScaledTextToRect(Me.ClientRectangle, m_Text & " " & ValueText, Me.Font, grfx)
                End If
            Case CtrlType.BAR_CTRL ' = 1 '- a bar/column graph. 
                DrawBarToRect(Me.ClientRectangle, grfx)
                enablePeakToolStripMenuItem.Visible = False
                centerAlignToolStripMenuItem.Visible = True
                showEnumsToolStripMenuItem.Visible = False
            Case CtrlType.GAU_CTRL ' = 2 '- a dial/circular gauge.
                centerAlignToolStripMenuItem.Visible = True
                showEnumsToolStripMenuItem.Visible = False
                ' Visibility follows the menu check mark, which the CenterAlign setter and its
                ' click handler keep equal to the property.
                If centerAlignToolStripMenuItem.Checked = True Then
                    enablePeakToolStripMenuItem.Visible = False
                Else
                    enablePeakToolStripMenuItem.Visible = True
                End If
                DrawGaugeToRect(Me.ClientRectangle, grfx)
            ' Unknown style values draw like the text style but leave the menu visibility as it
            ' was.
            Case Else
                If ShowEnums = True AndAlso EnumText <> "" Then
                    DrawScaledTextToRect(Me.ClientRectangle, m_Text & " " & EnumText, Me.Font, grfx)
                Else
                    DrawScaledTextToRect(Me.ClientRectangle, m_Text & " " & ValueText, Me.Font, grfx)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets MinimumSize from the header and raw value, then draws in one of two modes. Stretchable
    ''' mode enlarges the whole string and right-aligns it. Otherwise the header is drawn at the
    ''' left and the value or enum at the right, both in the control's font and centred vertically.
    ''' </summary>
    Private Sub DrawScaledTextToRect(ByVal Rect As Rectangle, ByVal StrText As String, ByVal TextFont As Font, ByVal grfx As Graphics)
        ' Draws text by scaling it to completely screen rectangle
        Try
            Dim Sizer As SizeF
            Dim ScaledFontSize As Single = TextFont.Size
            Dim NewFont As Font = New Font(TextFont.FontFamily, ScaledFontSize, TextFont.Style)
            ' Is the string empty?
            StrText = StrText.Trim(" "c)
            ' StrText is the header plus a space plus ValueText, so after trimming it is empty
            ' only when header and value are both empty. In that case nothing is drawn and
            ' MinimumSize keeps its previous value.
            If StrText = "" Then Exit Sub ' Don't paint it if no text.
            'Autosize the control to be wide enough to see the entire string
            Sizer = grfx.MeasureString(m_Text & " " & m_ValueText, NewFont)

            ' The width uses the raw value text even when the enum name is shown. A measured width
            ' of 95.6 becomes CInt 96 plus 20, a minimum of 116 pixels, with a fixed minimum
            ' height of 30.
            Me.MinimumSize = New System.Drawing.Size(CInt(Sizer.Width) + 20, 30)

            If m_Stretchable = True Then
                'Enlarge font until maximum size is reached
                grfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Sizer = grfx.MeasureString(StrText, NewFont)
                ' The font grows in half-point steps until the text reaches the rectangle height
                ' or comes within 15 pixels of its width. The last step is then undone so the text
                ' fits. If the base font already fills the rectangle, the loop does not run and
                ' the text ends half a point smaller than the base.
                While Sizer.Height < Rect.Height AndAlso Sizer.Width < Rect.Width - 15
                    ScaledFontSize += 0.5F
                    NewFont = New Font(TextFont.FontFamily, ScaledFontSize, TextFont.Style)
                    Sizer = grfx.MeasureString(StrText, NewFont)
                End While
                ScaledFontSize -= 0.5F
                NewFont = New Font(TextFont.FontFamily, ScaledFontSize, TextFont.Style)
                Sizer = grfx.MeasureString(StrText, NewFont)
                ' X is the width minus the text width, so the string sits flush with the right
                ' edge; Y centres it vertically.
                grfx.DrawString(StrText, NewFont, New SolidBrush(m_ColourScheme.FontColour), _
                  Rect.Width - CInt(Sizer.Width), (Rect.Height \ 2) - (CInt(Sizer.Height) \ 2))
            Else
                'Draw text in w/h window and shift down to center the text vertically

                'For the header
                grfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ScaledFontSize = TextFont.Size
                NewFont = New Font(TextFont.FontFamily, ScaledFontSize, TextFont.Style)
                Sizer = grfx.MeasureString(m_Text, NewFont)

                ' The header is drawn 2 pixels from the left edge and centred vertically.
                grfx.DrawString(m_Text, NewFont, New SolidBrush(m_ColourScheme.FontColour), _
                CSng(2), CSng((Me.Height / 2) - (Sizer.Height / 2)))

                Dim headerwidth As Integer = CInt(Sizer.Width)

                'For the value
                NewFont = New Font(TextFont.FontFamily, ScaledFontSize, TextFont.Style)
                ' The value and enum text are right-aligned 10 pixels from the edge and can
                ' overlap the header when the control is narrower than MinimumSize allows.
                If showEnumsToolStripMenuItem.Checked = True AndAlso EnumText <> "" Then
                    Sizer = grfx.MeasureString(EnumText, NewFont)
                    grfx.DrawString(EnumText, NewFont, New SolidBrush(m_ColourScheme.FontColour), _
                    (Rect.Width - (CInt(Sizer.Width + 10))), (Rect.Height \ 2) - (CInt(Sizer.Height) \ 2))
                Else
                    Sizer = grfx.MeasureString(ValueText, NewFont)
                    grfx.DrawString(ValueText, NewFont, New SolidBrush(m_ColourScheme.FontColour), _
                    (Rect.Width - (CInt(Sizer.Width + 10))), (Rect.Height \ 2) - (CInt(Sizer.Height) \ 2))
                End If
            End If
        Catch ex As Exception
            ' Any exception is passed to DebugLog with the module scope name and swallowed, so a
            ' failed paint leaves the frame already drawn by DrawBorder.
            DebugLog.Instance().LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

#Region " Controls and different Needle types "

    ''' <summary>
    ''' Draws a 270 degree dial band with a round hub that holds the value and header. It makes the
    ''' control square by raising the smaller side to the larger. Changing the size from inside
    ''' paint raises Resize and another paint. GDI+ angles run clockwise from the positive x axis,
    ''' so the band starts at 135 degrees, lower left, and ends at 45 degrees, lower right.
    ''' </summary>
    Private Sub DrawGaugeToRect(ByVal Rect As Rectangle, ByVal grfx As Graphics)
        Try
            ' Replaces any larger minimum left by the text or bar style, so a dial can shrink to
            ' 40 by 40.
            Me.MinimumSize = New System.Drawing.Size(40, 40)
            'Gauge Code:
            'Gauge Frame
            If Me.Width <> Me.Height Then
                ' The larger side wins. A 120 by 50 control becomes 120 by 120.
                If Me.Width > Me.Height Then
                    Me.Height = Me.Width
                Else
                    Me.Width = Me.Height
                End If
            End If

            Dim gp As New Drawing2D.GraphicsPath
            Dim Sizer As SizeF
            ' Half the width becomes the hub diameter. A width of 120 gives a hub rectangle of
            ' (30, 30, 60, 60), centred in the control.
            Dim ScaledFontHeight As Single = Me.Width * 0.5

            Dim NewFont As Font = New Font(Me.Font.FontFamily, ScaledFontHeight, Me.Font.Style)
            'Gauge code
            Dim FontSize As Single = 6

            Dim dblPercent As Double
            Dim CenterRect As New Rectangle((Me.Width \ 2) - (CInt(ScaledFontHeight) \ 2) _
                                , (Me.Height \ 2) - (CInt(ScaledFontHeight) \ 2) _
                                , CInt(ScaledFontHeight), CInt(ScaledFontHeight))

            gp.StartFigure()
            ' Once the control is square, X is W\2 - W\2 = 0 and Y is H\2 - W\2 = 0, so the
            ' bounding box is the whole control.
            gp.AddArc(New Rectangle(Me.Width \ 2 - Me.Width \ 2, Me.Height \ 2 - Me.Width \ 2, Me.Width, Me.Width), 135, 270)
            ' Returning along the hub circle from 405 degrees back through -270 closes a
            ' ring-shaped band. With the hub ellipse added, the path covers only the band and the
            ' hub.
            gp.AddArc(CenterRect, 135 + 270, -270)
            gp.CloseFigure()
            gp.AddEllipse(CenterRect)

            'Draw base Gauge
            grfx.FillPie(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(Me.Width \ 2 - Me.Width \ 2, Me.Height \ 2 - Me.Width \ 2, Me.Width, Me.Width), 135, 270)
            ' for Centered needles such as amps
            If CenterAlign = True Then
                Dim dblCenterAlignMaxmin As Double
                ' Centre alignment scales both directions by the larger absolute viewable limit.
                ' The fill starts at the top, 270 degrees, and runs up to 135 degrees either way.
                ' With MinViewable -50, MaxViewable 100 and value -25, the scale is 100 and the
                ' fraction is 0.25, so the fill sweeps -33.75 degrees, anticlockwise.
                dblCenterAlignMaxmin = IIf(Math.Abs(Me.MaxViewable) > Math.Abs(Me.MinViewable), Math.Abs(Me.MaxViewable), Math.Abs(Me.MinViewable))
                dblPercent = (Math.Abs(Me.ValueNumeric) / dblCenterAlignMaxmin)
                If dblPercent < 0.0 Then dblPercent = 0.0
                If dblPercent > 1.0 Then dblPercent = 1.0
                ' A value of exactly zero draws no fill.
                If Me.ValueNumeric < 0 Then
                    grfx.FillPie(New SolidBrush(m_ColourScheme.DialColour), New Rectangle(Me.Width \ 2 - Me.Width \ 2, Me.Height \ 2 - Me.Width \ 2, Me.Width, Me.Width), 270, -dblPercent * 135)
                ElseIf Me.ValueNumeric > 0 Then
                    grfx.FillPie(New SolidBrush(m_ColourScheme.DialColour), New Rectangle(Me.Width \ 2 - Me.Width \ 2, Me.Height \ 2 - Me.Width \ 2, Me.Width, Me.Width), 270, dblPercent * 135)
                End If
                ' The hub background covers the inner part of the filled pie, so only the band
                ' shows the fill.
                If m_InRange Then
                    grfx.FillEllipse(New SolidBrush(m_ColourScheme.BackColour), CenterRect)
                Else
                    grfx.FillEllipse(New SolidBrush(m_ColourScheme.ErrorColour), CenterRect)
                    'Make a smaller gauge background for the needle
                    Dim gsize As Integer = CInt(CenterRect.Width / 15)
                    If gsize < 5 Then gsize = 5
                    grfx.FillEllipse(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(CenterRect.Left + gsize, CenterRect.Top + gsize, CenterRect.Width - (gsize * 2), CenterRect.Height - (gsize * 2)))
                End If
            Else
                'for left aligned needles such as Brightness
                dblPercent = (Me.ValueNumeric - Me.MinViewable) / (Me.MaxViewable - Me.MinViewable)
                If dblPercent < 0.0 Then dblPercent = 0.0
                If dblPercent > 1.0 Then dblPercent = 1.0
                ' The fill sweeps clockwise from 135 degrees by the fraction of the viewable span.
                ' With MinViewable 0, MaxViewable 200 and value 50, the fraction is 0.25 and the
                ' sweep is 67.5 degrees. Values below the span fill nothing and values above it
                ' fill all 270 degrees.
                grfx.FillPie(New SolidBrush(m_ColourScheme.DialColour), New Rectangle(Me.Width \ 2 - Me.Width \ 2, Me.Height \ 2 - Me.Width \ 2, Me.Width, Me.Width), 135, dblPercent * 270)

                'Add a peak needle:
                'Cycle through values.
                If enablePeakToolStripMenuItem.Checked = True Then
                    ' The needle is drawn before the hub, so the hub covers its inner part and
                    ' only the band section shows.
                    DrawPeakToRect(Rect, grfx)
                End If

                If m_InRange Then
                    grfx.FillEllipse(New SolidBrush(m_ColourScheme.BackColour), CenterRect)
                Else
                    grfx.FillEllipse(New SolidBrush(m_ColourScheme.ErrorColour), CenterRect)
                    ' Fixed 5-pixel error ring. The width and height shrink by GRID_SIZE, which is
                    ' 5 pixels on each side.
                    grfx.FillEllipse(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(CenterRect.Left + 5, CenterRect.Top + 5, CenterRect.Width - GRID_SIZE, CenterRect.Height - GRID_SIZE))
                End If
            End If

            'Sort out font size fit the main value number in
            Sizer = grfx.MeasureString(ValueText.Trim, New Font(m_ColourScheme.Font.FontFamily, FontSize, m_ColourScheme.Font.Style))
            ' The font starts at 6 points and grows in half-point steps while both the value and
            ' the header stay 30 pixels narrower than the hub. With a 60-pixel hub, the limit is
            ' 30 pixels.
            Dim SizerHeading As SizeF = grfx.MeasureString(m_Text.Trim, New Font(m_ColourScheme.Font.FontFamily, FontSize, m_ColourScheme.Font.Style))

            ' Without the non-empty test, two empty strings would measure zero width forever and
            ' the loop would never end.
            While (Sizer.Width < (CenterRect.Width - 30) _
                AndAlso SizerHeading.Width < (CenterRect.Width - 30) _
                AndAlso (ValueText.Trim <> "" OrElse m_Text.Trim <> ""))

                FontSize += 0.5
                Sizer = grfx.MeasureString(ValueText.Trim, New Font(m_ColourScheme.Font.FontFamily, FontSize, m_ColourScheme.Font.Style))
                SizerHeading = grfx.MeasureString(m_Text.Trim, New Font(m_ColourScheme.Font.FontFamily, FontSize, m_ColourScheme.Font.Style))
            End While

            ' The value sits just above the centre line and the header just below it, each centred
            ' horizontally.
            grfx.DrawString(ValueText.Trim, New Font(m_ColourScheme.Font.FontFamily, FontSize, m_ColourScheme.Font.Style), New SolidBrush(m_ColourScheme.FontColour), Me.Width \ 2 - CInt(Sizer.Width) \ 2, Me.Height \ 2 - CInt(Sizer.Height))
            grfx.DrawString(m_Text.Trim, New Font(m_ColourScheme.Font.FontFamily, FontSize, m_ColourScheme.Font.Style), New SolidBrush(m_ColourScheme.FontColour), Me.Width \ 2 - CInt(SizerHeading.Width) \ 2, Me.Height \ 2)

            grfx.DrawPath(New Pen(Color.Black), gp)
            ' Replaces the rounded Region set by DrawBorder, so only the band and hub stay visible
            ' and clickable.
            Me.Region = New Region(gp)

        Catch ex As Exception
            DebugLog.Instance().LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a gray needle slightly behind the actual value, this shows the max peak.
    ''' </summary>
    ''' <param name="rect"></param>
    ''' <param name="grfx"></param>
    ''' <remarks></remarks>
    Private Sub DrawPeakToRect(ByVal rect As Rectangle, ByVal grfx As Graphics)
        ' The peak rises at once with the value. Otherwise it drops back to the current value once
        ' 20,000,000 ticks, which is two seconds at 100 nanoseconds per tick, have passed since it
        ' was last set.
        Try
            If m_Peak < m_ValueNumeric Then
                m_Peak = m_ValueNumeric
                m_PeakTick = Now.Ticks
            ElseIf m_PeakTick < Now.Ticks - 20000000 Then
                m_Peak = m_ValueNumeric
                m_PeakTick = Now.Ticks
            End If
            ' The needle is a 2 degree wedge starting at 134 plus fraction times 270, so it is
            ' centred on the fill edge. With MinViewable 0, MaxViewable 100 and a peak of 50, it
            ' spans 269 to 271 degrees, at the top of the dial.
            Dim dblPercent As Double = (m_Peak - Me.MinViewable) / (Me.MaxViewable - Me.MinViewable)
            ' A current value above MaxViewable pins the needle to the end of the dial even if the
            ' held peak is lower.
            If Me.ValueNumeric > Me.MaxViewable OrElse dblPercent > 1 Then dblPercent = 1
            grfx.FillPie(New SolidBrush(m_ColourScheme.PeakColour), New Rectangle(Me.Width \ 2 - Me.Width \ 2, Me.Height \ 2 - Me.Width \ 2, Me.Width, Me.Width), 134 + (dblPercent * 270), 2)

        Catch ex As Exception
            DebugLog.Instance().LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub


    ''' <summary>
    ''' NONE results when the pointer sits exactly on a grip boundary. For example, x equal to 4
    ''' with y mid-height is not inside the left strip, yet fails the strictly-greater test for the
    ''' interior.
    ''' </summary>
    Private Enum SizeMove
        NONE
        SIZE
        MOVE
    End Enum
    ''' <summary>
    ''' The eight handles, clockwise from the top-left corner. MouseMove picks one and CtrlSize
    ''' applies it.
    ''' </summary>
    Private Enum SizePoints
        TOPLEFT
        TOP
        TOPRIGHT
        RIGHT
        BOTTOMRIGHT
        BOTTOM
        BOTTOMLEFT
        LEFT
    End Enum


    ''' <summary>
    ''' Orientation follows the shape: wider than tall draws a horizontal bar, with the label at top
    ''' left and the value at top right. Otherwise a vertical bar is drawn, with the label at top
    ''' centre and the value at bottom centre. Each branch first paints the gradient over a whole
    ''' bar rectangle, then covers the unfilled part with the background colour. With centre
    ''' alignment, BarRect takes the negative side and GraphRect the positive side.
    ''' </summary>
    Private Sub DrawBarToRect(ByVal Rect As Rectangle, ByVal grfx As Graphics)
        ' Draws the whole control frame
        ' as gradient rectangle.
        Dim Sizer As SizeF
        Try
            Dim BarRect As Rectangle
            Dim GraphRect As Rectangle
            Dim barBrush As Drawing2D.LinearGradientBrush
            ' Only the centre-aligned branches create this brush, and only those branches fill
            ' with it.
            Dim FrameBrush As Drawing2D.LinearGradientBrush = Nothing
            Dim barBlender As New Drawing2D.Blend(4)
            Dim FrameBlender As Drawing2D.Blend
            FrameBlender = New Drawing2D.Blend(4)

            If Me.Width > Me.Height Then
                Sizer = grfx.MeasureString(m_Text & " " & m_ValueText, m_ColourScheme.Font)
                ' A horizontal bar needs room for label and value side by side plus 30 pixels, and
                ' a height of at least 50.
                Me.MinimumSize = New System.Drawing.Size(CInt(Sizer.Width) + 30, 50)


                If CenterAlign = True Then
                    ' With a width of 200, BarRect covers x from 10 to 100 and GraphRect x from
                    ' 100 to 190, so the two halves meet at the centre. The top offset of 20
                    ' leaves space for the text row.
                    BarRect = New Rectangle(10, 20, (Rect.Width \ 2) - GRID_SIZE, Rect.Height - 30)
                    GraphRect = New Rectangle(Rect.Width \ 2, 20, (Rect.Width \ 2) - GRID_SIZE, Rect.Height - 30)

                    barBrush = New Drawing2D.LinearGradientBrush(BarRect, m_ColourScheme.BarColour2, _
                    m_ColourScheme.BarColour1, Drawing2D.LinearGradientMode.Horizontal)

                    ' The negative half shades from BarColour2 at its outer left end to full
                    ' BarColour1 a quarter of the way in. FrameBrush mirrors this toward the right
                    ' end of the positive half.
                    barBlender.Positions = New Single() {0.0F, 0.125F, 0.25F, 1.0F}
                    barBlender.Factors = New Single() {0, 0.5F, 1, 1}

                    FrameBrush = New Drawing2D.LinearGradientBrush(GraphRect, m_ColourScheme.BarColour1, _
                    m_ColourScheme.BarColour2, Drawing2D.LinearGradientMode.Horizontal)

                    FrameBlender.Positions = New Single() {0.0F, 0.75F, 0.925F, 1.0F}
                    FrameBlender.Factors = New Single() {0, 0, 0.5F, 1}

                    FrameBrush.Blend = FrameBlender
                Else

                    BarRect = New Rectangle(10, 20, (Rect.Width) - 20, Rect.Height - 30)

                    barBrush = New Drawing2D.LinearGradientBrush(BarRect, m_ColourScheme.BarColour1, _
                    m_ColourScheme.BarColour2, Drawing2D.LinearGradientMode.Horizontal)

                    ' The blend stays near BarColour1 at the left, is halfway at 80 percent of the
                    ' width and reaches BarColour2 only at the right end.
                    barBlender.Positions = New Single() {0.0F, 0, 0.8, 1.0F}
                    barBlender.Factors = New Single() {0, 0, 0.5F, 1}

                End If

                grfx.DrawString(m_Text, m_ColourScheme.Font, New SolidBrush(m_ColourScheme.FontColour), 15, 1) 'label
                Sizer = grfx.MeasureString(m_ValueText, m_ColourScheme.Font)
                grfx.DrawString(ValueText, m_ColourScheme.Font, New SolidBrush(Color.Black), Rect.Width - Sizer.Width - 15, 1) 'value
                ' Without centre alignment GraphRect becomes the full frame; centre-aligned bars
                ' keep their half rectangles. The brushes keep the half rectangles they were built on.
                If CenterAlign = False Then GraphRect = New Rectangle(10, 20, (Rect.Width) - 20, Rect.Height - 30)

            Else
                Sizer = grfx.MeasureString(m_Text, m_ColourScheme.Font)

                Dim TextLength As Integer = CInt(Sizer.Width)
                Sizer = grfx.MeasureString(m_ValueText, m_ColourScheme.Font)
                If TextLength <= Sizer.Width Then TextLength = CInt(Sizer.Width)
                ' The width is the wider of label and raw value plus 20. For example, widths of
                ' 40.2 and 55.7 give 56 plus 20, a minimum of 76. The minimum height is 60.
                Me.MinimumSize = New System.Drawing.Size(TextLength + 20, 60)

                If CenterAlign = True Then
                    ' With a height of 200, GraphRect is the positive upper half, y 20 with height
                    ' 80. BarRect is the negative lower half, y 100 with height 80.
                    BarRect = New Rectangle(10, Rect.Height \ 2, (Rect.Width) - 20, (Rect.Height \ 2) - 20)
                    GraphRect = New Rectangle(10, 20, (Rect.Width) - 20, (Rect.Height \ 2) - 20)

                    barBrush = New Drawing2D.LinearGradientBrush(BarRect, m_ColourScheme.BarColour1, _
                    m_ColourScheme.BarColour2, Drawing2D.LinearGradientMode.Vertical)

                    barBlender.Positions = New Single() {0.0F, 0.75F, 0.925F, 1.0F}
                    barBlender.Factors = New Single() {0, 0, 0.5F, 1}

                    FrameBrush = New Drawing2D.LinearGradientBrush(GraphRect, m_ColourScheme.BarColour2, _
                    m_ColourScheme.BarColour1, Drawing2D.LinearGradientMode.Vertical)

                    FrameBlender.Positions = New Single() {0.0F, 0.125F, 0.25F, 1.0F}
                    FrameBlender.Factors = New Single() {0, 0.5F, 1, 1}

                    FrameBrush.Blend = FrameBlender
                Else

                    ' Forty pixels are left out of the height so the value text fits below the
                    ' bar.
                    BarRect = New Rectangle(10, 20, (Rect.Width) - 20, Rect.Height - 40)

                    barBrush = New Drawing2D.LinearGradientBrush(BarRect, m_ColourScheme.BarColour2, _
                    m_ColourScheme.BarColour1, Drawing2D.LinearGradientMode.Vertical)
                    barBlender.Positions = New Single() {0.0F, 0, 0.2, 1.0F}
                    barBlender.Factors = New Single() {0, 0, 0.5F, 1}

                End If
                Sizer = grfx.MeasureString(m_Text, m_ColourScheme.Font)
                grfx.DrawString(m_Text, m_ColourScheme.Font, New SolidBrush(m_ColourScheme.FontColour), Me.Width \ 2 - CInt(Sizer.Width) \ 2, 2)
                Sizer = grfx.MeasureString(m_ValueText, m_ColourScheme.Font)
                grfx.DrawString(m_ValueText, m_ColourScheme.Font, New SolidBrush(m_ColourScheme.FontColour), Me.Width \ 2 - CInt(Sizer.Width) \ 2, Me.Height - CInt(Sizer.Height) - 2)

                If CenterAlign = False Then GraphRect = New Rectangle(10, 20, (Rect.Width) - 20, Rect.Height - 40)
            End If
            ' The chosen blend is applied once here for every branch above.
            barBrush.Blend = barBlender

            If Me.Width > Me.Height Then
                If CenterAlign = True Then
                    If Me.ValueNumeric < 0 Then
                        Dim dblPercent As Double
                        Dim dblCenterAlignMaxmin As Double
                        ' The larger absolute viewable limit scales the negative half, so both
                        ' halves share one scale.
                        dblCenterAlignMaxmin = IIf(Math.Abs(Me.MaxViewable) > Math.Abs(Me.MinViewable), Math.Abs(Me.MaxViewable), Math.Abs(Me.MinViewable))
                        dblPercent = (Me.ValueNumeric) / dblCenterAlignMaxmin
                        If dblPercent > 0 Then dblPercent = 0.0
                        If dblPercent < -1 Then dblPercent = -1.0
                        grfx.FillRectangle(barBrush, BarRect)
                        ' The left part of the negative half is covered, leaving fill that grows
                        ' leftward from the centre. With a scale of 100, a value of -30 and a
                        ' 90-pixel half, the cover is 63 pixels wide and 27 pixels stay filled
                        ' next to the centre.
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(BarRect.X, BarRect.Top, CInt((1 + dblPercent) * BarRect.Width), BarRect.Height))
                        ' The positive half is cleared one pixel wider than itself so no gradient
                        ' shows at the seam.
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(GraphRect.X - 1, GraphRect.Y, GraphRect.Width + 1, GraphRect.Height))
                    Else
                        Dim dblPercent As Double
                        Dim dblCenterAlignMaxmin As Double
                        dblCenterAlignMaxmin = IIf(Math.Abs(Me.MaxViewable) > Math.Abs(Me.MinViewable), Math.Abs(Me.MaxViewable), Math.Abs(Me.MinViewable))
                        dblPercent = (Me.ValueNumeric) / dblCenterAlignMaxmin
                        If dblPercent < 0.0 Then dblPercent = 0.0
                        If dblPercent > 1.0 Then dblPercent = 1.0

                        grfx.FillRectangle(FrameBrush, GraphRect)

                        ' The positive half is covered from the fill edge to its right end; the
                        ' Double coordinates convert implicitly to integers. A fraction of 0.4 on
                        ' a 90-pixel half leaves 36 pixels filled from the centre.
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(GraphRect.X + (dblPercent * GraphRect.Width), GraphRect.Top, (1 - dblPercent) * GraphRect.Width, GraphRect.Height))
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(BarRect.X, BarRect.Y, BarRect.Width + 1, BarRect.Height))

                    End If
                Else
                    grfx.FillRectangle(barBrush, BarRect)

                    ' A zero span would divide by zero. In that case the bar shows empty when the
                    ' value is not above Max, and full when it is.
                    If Me.MaxViewable - Me.MinViewable <> 0 Then
                        Dim dblPercent As Double = (Me.ValueNumeric - Me.MinViewable) / (Me.MaxViewable - Me.MinViewable)
                        If dblPercent < 0 Then dblPercent = 0
                        If dblPercent > 1 Then dblPercent = 1
                        ' With MinViewable 0, MaxViewable 100 and value 25, the cover starts a
                        ' quarter of the way along the bar and spans the remaining three quarters.
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour) _
                            , New Rectangle(BarRect.Left + dblPercent * BarRect.Width, BarRect.Top, (1 - dblPercent) * BarRect.Width, BarRect.Height))
                    Else
                        If Me.ValueNumeric <= Me.Max Then
                            grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), BarRect)
                        End If
                    End If
                End If

            Else
                If CenterAlign = True Then
                    If Me.ValueNumeric < 0 Then
                        Dim dblPercent As Double
                        If Math.Abs(Me.MinViewable) > Math.Abs(Me.MaxViewable) Then
                            dblPercent = (Me.ValueNumeric) / (Math.Abs(Me.MinViewable))
                        Else
                            dblPercent = (Me.ValueNumeric) / (Math.Abs(Me.MaxViewable))
                        End If
                        If dblPercent > 0 Then dblPercent = 0.0
                        If dblPercent < -1 Then dblPercent = -1.0
                        grfx.FillRectangle(barBrush, BarRect)
                        ' The cover moves down by the fill amount and keeps the rest of the lower
                        ' half, so the fill grows downward from the centre. A fraction of -0.25 on
                        ' an 80-pixel half leaves the top 20 pixels filled.
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(BarRect.X, BarRect.Top - dblPercent * BarRect.Height, BarRect.Width, BarRect.Height * (1 + dblPercent)))
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(GraphRect.X, GraphRect.Y, GraphRect.Width, GraphRect.Height + 1))
                    Else
                        Dim dblPercent As Double
                        If Math.Abs(Me.MinViewable) > Math.Abs(Me.MaxViewable) Then
                            dblPercent = (Me.ValueNumeric) / (Math.Abs(Me.MinViewable))
                        Else
                            dblPercent = (Me.ValueNumeric) / (Math.Abs(Me.MaxViewable))
                        End If

                        If dblPercent < 0.0 Then dblPercent = 0.0
                        If dblPercent > 1.0 Then dblPercent = 1.0
                        grfx.FillRectangle(FrameBrush, GraphRect)

                        ' Covering the top part leaves fill that rises from the centre. A fraction
                        ' of 0.75 on an 80-pixel half covers 20 pixels and leaves 60 filled.
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(GraphRect.X, GraphRect.Y, GraphRect.Width, CInt((1 - dblPercent) * GraphRect.Height)))
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), New Rectangle(BarRect.X, BarRect.Y - 1, BarRect.Width + 1, BarRect.Height + 1))

                    End If
                Else
                    grfx.FillRectangle(barBrush, BarRect)
                    If Me.MaxViewable - Me.MinViewable <> 0 Then
                        ' The vertical bar fills from the bottom up. With MinViewable 0,
                        ' MaxViewable 100, value 30 and a 160-pixel bar, the top 112 pixels are
                        ' covered and 48 pixels at the bottom stay filled.
                        Dim dblPercent As Double = (Me.ValueNumeric - Me.MinViewable) / (Me.MaxViewable - Me.MinViewable)
                        If dblPercent < 0 Then dblPercent = 0
                        If dblPercent > 1 Then dblPercent = 1
                        grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour) _
                            , New Rectangle(BarRect.Left, BarRect.Top, BarRect.Width, CInt((1 - dblPercent) * BarRect.Height)))
                    Else
                        If Me.ValueNumeric <= Me.Max Then
                            grfx.FillRectangle(New SolidBrush(m_ColourScheme.BackColour), BarRect)
                        End If
                    End If

                End If
            End If


            ' The union covers both halves when the bar is centre-aligned and equals the single
            ' bar rectangle otherwise.
            grfx.DrawRectangle(New Pen(Color.Black), Rectangle.Union(BarRect, GraphRect))
        Catch ex As Exception
            DebugLog.Instance().LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rounded frame with 10 pixel corner radius. RegionPath reaches Width and Height for the fill
    ''' and Region. The outline path ends one pixel in, so its right and bottom edges are not
    ''' clipped by that Region. In text and bar styles the whole background shows the error colour
    ''' when out of range.
    ''' </summary>
    Private Sub DrawBorder(ByVal Rect As Rectangle, ByVal grfx As Graphics)
        ' Draws the whole control frame
        ' as gradient rectangle.
        Try
            Dim RegionPath As New Drawing2D.GraphicsPath
            Dim OutlinePath As New Drawing2D.GraphicsPath
            RegionPath.StartFigure()
            ' A 20 by 20 bounding box gives a radius of 10, which matches the GRID_SIZE offsets
            ' where the straight edges begin.
            RegionPath.AddArc(0, 0, 20, 20, 180, 90)
            RegionPath.AddLine(GRID_SIZE, 0, (ClientRectangle.Width - GRID_SIZE), 0)
            RegionPath.AddArc((ClientRectangle.Width - 20) - 1, 0, 20, 20, 270, 90)
            RegionPath.AddLine(ClientRectangle.Width, GRID_SIZE, ClientRectangle.Width, ClientRectangle.Height - GRID_SIZE)
            RegionPath.AddArc((ClientRectangle.Width - 20) - 1, ClientRectangle.Height - 20, 20, 20, 0, 90)
            RegionPath.AddLine(GRID_SIZE, ClientRectangle.Height, (ClientRectangle.Width - GRID_SIZE), ClientRectangle.Height)
            RegionPath.AddArc(0, ClientRectangle.Height - 20, 20, 20, 90, 90)
            RegionPath.AddLine(0, GRID_SIZE, 0, ClientRectangle.Height - GRID_SIZE)
            RegionPath.CloseFigure()

            OutlinePath.StartFigure()
            OutlinePath.AddArc(0, 0, 20, 20, 180, 90)
            OutlinePath.AddLine(GRID_SIZE, 0, (ClientRectangle.Width - GRID_SIZE), 0)
            OutlinePath.AddArc((ClientRectangle.Width - 20) - 1, 0, 20, 20, 270, 90)
            OutlinePath.AddLine(ClientRectangle.Width - 1, GRID_SIZE, ClientRectangle.Width - 1, ClientRectangle.Height - GRID_SIZE)
            OutlinePath.AddArc((ClientRectangle.Width - 20) - 1, (ClientRectangle.Height - 20) - 1, 20, 20, 0, 90)
            OutlinePath.AddLine(GRID_SIZE, ClientRectangle.Height - 1, (ClientRectangle.Width - GRID_SIZE), ClientRectangle.Height - 1)
            OutlinePath.AddArc(0, (ClientRectangle.Height - 20) - 1, 20, 20, 90, 90)
            OutlinePath.AddLine(0, GRID_SIZE, 0, ClientRectangle.Height - GRID_SIZE)
            OutlinePath.CloseFigure()

            If m_InRange Then
                grfx.FillPath(New SolidBrush(m_ColourScheme.BackColour), RegionPath)
            Else
                grfx.FillPath(New SolidBrush(m_ColourScheme.ErrorColour), RegionPath)
            End If

            grfx.DrawPath(New Pen(Color.Black), OutlinePath)
            ' Clips drawing and mouse hits to the rounded frame. DrawGaugeToRect later replaces
            ' this Region for the dial style.
            Me.Region = New Region(RegionPath)

        Catch ex As Exception
            DebugLog.Instance().LogException(Reflection.Assembly.GetExecutingAssembly.ManifestModule.ScopeName, ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no drag in progress, the pointer position is tested with corners first, then edges,
    ''' then the interior, and the cursor and mode are set to match. For example, on a 100 by 30
    ''' control the point (97, 15) misses every corner zone, because y is neither below 8 nor above
    ''' 22, and since x is above 96 it selects the RIGHT handle. During a drag the stored mode is
    ''' applied.
    ''' </summary>
    Public Sub SimpleTxtCtrlMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Dragging = False Then 'Just determine style of managing
            If e.Y < SIZE_GRIP_MARGIN * 2 AndAlso e.X < SIZE_GRIP_MARGIN * 2 Then
                Me.Cursor = Cursors.SizeNWSE
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.TOPLEFT
            ElseIf e.Y < SIZE_GRIP_MARGIN * 2 AndAlso e.X > (Me.Width - SIZE_GRIP_MARGIN * 2) Then
                Me.Cursor = Cursors.SizeNESW
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.TOPRIGHT
            ElseIf e.Y > (Me.Height - SIZE_GRIP_MARGIN * 2) AndAlso e.X < SIZE_GRIP_MARGIN * 2 Then
                Me.Cursor = Cursors.SizeNESW
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.BOTTOMLEFT
            ElseIf e.Y > (Me.Height - SIZE_GRIP_MARGIN * 2) AndAlso e.X > (Me.Width - SIZE_GRIP_MARGIN * 2) Then
                Me.Cursor = Cursors.SizeNWSE
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.BOTTOMRIGHT
            ElseIf e.X < SIZE_GRIP_MARGIN Then
                Me.Cursor = Cursors.SizeWE
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.LEFT
            ElseIf e.X > (Me.Width - SIZE_GRIP_MARGIN) Then
                Me.Cursor = Cursors.SizeWE
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.RIGHT
            ElseIf e.Y < SIZE_GRIP_MARGIN Then
                Me.Cursor = Cursors.SizeNS
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.TOP
            ElseIf e.Y > (Me.Height - SIZE_GRIP_MARGIN) Then
                Me.Cursor = Cursors.SizeNS
                CtrlSizeMove = SizeMove.SIZE
                CtrlSizePoints = SizePoints.BOTTOM
            ElseIf (e.X > SIZE_GRIP_MARGIN AndAlso e.X < (Me.Width - SIZE_GRIP_MARGIN)) _
                    And (e.Y > SIZE_GRIP_MARGIN AndAlso e.Y < (Me.Height - SIZE_GRIP_MARGIN)) Then
                Me.Cursor = Cursors.Arrow
                CtrlSizeMove = SizeMove.MOVE
            Else
                Me.Cursor = Cursors.Arrow
                CtrlSizeMove = SizeMove.NONE
            End If
        Else
            If CtrlSizeMove = SizeMove.MOVE Then
                CtrlMove(e)
            ElseIf CtrlSizeMove = SizeMove.SIZE Then
                CtrlSize(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings the control in front of its siblings and records the start state for the chosen mode.
    ''' Parent layout is suspended until mouse up so siblings are not re-laid out on every step. In
    ''' NONE mode no drag starts.
    ''' </summary>
    Public Sub SimpleTxtCtrlMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.BringToFront()
        If CtrlSizeMove = SizeMove.SIZE Then
            StartL = Me.Left
            StartT = Me.Top
            StartW = Me.Width
            StartH = Me.Height
            Dragging = True
            Me.Parent.SuspendLayout()
        ElseIf CtrlSizeMove = SizeMove.MOVE Then
            StartX = e.X
            StartY = e.Y
            Dragging = True
            Me.Parent.SuspendLayout()
        End If
    End Sub

    ''' <summary>
    ''' The event's coordinates are relative to the control, which moves with each step, so the
    ''' offset from the press point is taken afresh each time. Integer division truncates it toward
    ''' zero to a multiple of 10, so 17 becomes 10 and -7 becomes 0.
    ''' </summary>
    Public Sub CtrlMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim triggerX As Integer = ((e.X - StartX) \ GRID_SIZE) * GRID_SIZE
        Dim triggerY As Integer = ((e.Y - StartY) \ GRID_SIZE) * GRID_SIZE
        Dim newLeft As Integer = Me.Left + triggerX
        Dim newTop As Integer = Me.Top + triggerY

        ' Minus the scroll value is where the parent's scrollable area starts in client
        ' coordinates, so the control cannot be dragged above or left of that origin.
        If newLeft < -Me.ParentForm.HorizontalScroll.Value Then
            newLeft = -Me.ParentForm.HorizontalScroll.Value
        End If
        If newTop < -Me.ParentForm.VerticalScroll.Value Then
            newTop = -Me.ParentForm.VerticalScroll.Value
        End If

        Me.SuspendLayout()

        ' Snaps to the grid. 37 becomes 30, and -13 becomes -10 because Mod keeps the sign of the
        ' dividend.
        Me.Left = newLeft - (newLeft Mod GRID_SIZE)
        Me.Top = newTop - (newTop Mod GRID_SIZE)

        Me.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Right and bottom handles take the snapped pointer position as the new width or height. Left
    ''' and top handles take it as the offset by which that edge moves. Because the control itself
    ''' moves, the start bounds are replaced after every accepted step, so the next offset is
    ''' measured from the new edge. Both IIf branches give minus the offset, so an offset of -20
    ''' widens the control by 20.
    ''' </summary>
    Public Sub CtrlSize(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim newLeft As Integer = Me.Left
        Dim newWidth As Integer = Me.Width
        Dim newTop As Integer = Me.Top
        Dim newHeight As Integer = Me.Height
        Dim triggerX As Integer = (e.X \ GRID_SIZE) * GRID_SIZE
        Dim triggerY As Integer = (e.Y \ GRID_SIZE) * GRID_SIZE

        Select Case CtrlSizePoints
            Case SizePoints.TOPLEFT
                newLeft = StartL + triggerX
                newWidth = StartW + IIf(triggerX > 0, -triggerX, Math.Abs(triggerX))
                newTop = StartT + triggerY
                newHeight = StartH + IIf(triggerY > 0, -triggerY, Math.Abs(triggerY))
            Case SizePoints.TOP
                newTop = StartT + triggerY
                newHeight = StartH + IIf(triggerY > 0, -triggerY, Math.Abs(triggerY))
                ' A dial stays square and centred. Raising the height from 100 to 120 moves the
                ' left edge 10 pixels left and sets the width to 120. Corner handles skip this,
                ' and DrawGaugeToRect squares the dial on the next paint.
                If CtlType = CtrlType.GAU_CTRL Then
                    newLeft = StartL - CInt((newHeight - StartH) / 2)
                    newWidth = newHeight
                End If
            Case SizePoints.TOPRIGHT
                ' Pointer positions at or below MIN_SIZE give a width of 5, so a drag past the
                ' left edge cannot produce a negative width.
                newWidth = IIf(triggerX > MIN_SIZE, triggerX, MIN_SIZE)
                newTop = StartT + triggerY
                newHeight = StartH + IIf(triggerY > 0, -triggerY, Math.Abs(triggerY))
            Case SizePoints.RIGHT
                newWidth = IIf(triggerX > MIN_SIZE, triggerX, MIN_SIZE)
                If CtlType = CtrlType.GAU_CTRL Then
                    newTop = StartT - CInt((newWidth - StartW) / 2)
                    newHeight = newWidth
                End If
            Case SizePoints.BOTTOMRIGHT
                newWidth = IIf(triggerX > MIN_SIZE, triggerX, MIN_SIZE)
                newHeight = IIf(triggerY > MIN_SIZE, triggerY, MIN_SIZE)
            Case SizePoints.BOTTOM
                newHeight = IIf(triggerY > MIN_SIZE, triggerY, MIN_SIZE)
                If CtlType = CtrlType.GAU_CTRL Then
                    newLeft = StartL - CInt((newHeight - StartH) / 2)
                    newWidth = newHeight
                End If
            Case SizePoints.BOTTOMLEFT
                newLeft = StartL + triggerX
                newWidth = StartW + IIf(triggerX > 0, -triggerX, Math.Abs(triggerX))
                newHeight = IIf(triggerY > MIN_SIZE, triggerY, MIN_SIZE)
            Case SizePoints.LEFT
                newLeft = StartL + triggerX
                newWidth = StartW + IIf(triggerX > 0, -triggerX, Math.Abs(triggerX))
                If CtlType = CtrlType.GAU_CTRL Then
                    newTop = StartT - CInt((newWidth - StartW) / 2)
                    newHeight = newWidth
                End If
        End Select

        Dim boolInvalidSize As Boolean = False
        ' MinimumSize is set by the drawing routines for the current style, so the limit changes
        ' with the style and the text. A rejected step leaves the start bounds unchanged.
        If newHeight < Me.MinimumSize.Height OrElse newWidth < Me.MinimumSize.Width Then boolInvalidSize = True
        If newLeft < -Me.ParentForm.HorizontalScroll.Value OrElse newTop < -Me.ParentForm.VerticalScroll.Value Then boolInvalidSize = True

        If boolInvalidSize = False Then
            StartL = newLeft
            StartW = newWidth
            StartT = newTop
            StartH = newHeight

            Me.SuspendLayout()
            Me.SetBounds(newLeft, newTop, newWidth, newHeight)
            Me.ResumeLayout()
        End If
    End Sub


    ''' <summary>
    ''' Each wheel notch changes the size by 20 in each dimension and moves the location by 10 the
    ''' other way, so the centre stays put. A negative Delta shrinks the control. For example, 120
    ''' by 30 would shrink to 100 by 10 and is rejected while MinimumSize requires 30.
    ''' </summary>
    Protected Overloads Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim newSize As Size = Me.Size
        Dim newPosition As Point = MyBase.Location
        Dim increase As Boolean
        If e.Delta < 0 Then
            newPosition.X = MyBase.Location.X + GRID_SIZE
            newPosition.Y = MyBase.Location.Y + GRID_SIZE
            newSize.Width = newSize.Width - GRID_SIZE * 2
            newSize.Height = newSize.Height - GRID_SIZE * 2
        Else
            newPosition.X = MyBase.Location.X - GRID_SIZE
            newPosition.Y = MyBase.Location.Y - GRID_SIZE
            newSize.Width = newSize.Width + GRID_SIZE * 2
            newSize.Height = newSize.Height + GRID_SIZE * 2
            increase = True
        End If

        Dim boolInvalidSize As Boolean = False
        If newSize.Width < Me.MinimumSize.Width OrElse newSize.Height < Me.MinimumSize.Height Then boolInvalidSize = True
        ' Only growing moves the location up and left, so only growing needs the scroll-origin
        ' check.
        If increase = True AndAlso (newPosition.X < -Me.ParentForm.HorizontalScroll.Value OrElse newPosition.Y < -Me.ParentForm.VerticalScroll.Value) Then boolInvalidSize = True

        If boolInvalidSize = False Then
            Me.SuspendLayout()
            Me.Size = newSize
            MyBase.Location = newPosition
            Me.ResumeLayout()
        End If

    End Sub
    ''' <summary>
    ''' Resumes the parent layout that mouse down suspended. Parent is checked for Nothing first.
    ''' </summary>
    Public Sub SimpleTxtCtrlMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dragging = False
        If Not Me.Parent Is Nothing Then
            Me.Parent.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' During a sized drag, Invalidate lets several resize steps merge into one later paint. Other
    ''' size changes, such as squaring the dial or a mouse-wheel step, repaint at once with Refresh.
    ''' </summary>
    Public Sub SimpleTxtCtrlResize(ByVal sender As Object, ByVal e As System.EventArgs)
        If CtrlSizeMove = SizeMove.SIZE Then
            Me.Invalidate()
        Else
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Changes the field without repainting, so the new mode shows at the next paint.
    ''' </summary>
    Public Sub StretchableToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If stretchableToolStripMenuItem.Checked = True Then
            stretchableToolStripMenuItem.Checked = False
            m_Stretchable = False
        Else
            stretchableToolStripMenuItem.Checked = True
            m_Stretchable = True
        End If
    End Sub
    Public Sub CloseToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disposing a control also removes it from its parent's Controls collection. The Delete
        ' key instead raises CloseControl and leaves the removal to the owner.
        MyBase.Dispose()
    End Sub
    Public Sub EditToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ContextEdit(Me, New EventArgs())
    End Sub
    Public Sub TextControlToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        CtlType = CtrlType.TXT_CTRL
        ' 120 by 30 matches the minimum height of 30 that the text style sets.
        Me.Size = New System.Drawing.Size(120, 3 * GRID_SIZE)
        Me.Invalidate()
    End Sub
    Public Sub BarGraphToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        CtlType = CtrlType.BAR_CTRL
        ' A height of 50 matches the minimum the horizontal bar sets, so a fresh bar draws
        ' horizontally.
        Me.Size = New System.Drawing.Size(120, 5 * GRID_SIZE)
        Me.Invalidate()
    End Sub
    Public Sub DialGaugeToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The larger side is rounded down to the grid and used for both sides, so 125 by 40
        ' becomes 120 by 120. The second Mod is always zero because the first already snapped the
        ' value.
        If Me.Width > Me.Height Then
            Me.Width = Me.Width - (Me.Width Mod GRID_SIZE)
            Me.Height = Me.Width - (Me.Width Mod GRID_SIZE)
        Else
            Me.Height = Me.Height - (Me.Height Mod GRID_SIZE)
            Me.Width = Me.Height - (Me.Height Mod GRID_SIZE)
        End If

        CtlType = CtrlType.GAU_CTRL
        Me.Invalidate()
    End Sub
    Public Sub EnablePeakToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The ShowPeak setter writes the same Checked value back to the menu item, so the two stay
        ' equal.
        enablePeakToolStripMenuItem.Checked = Not enablePeakToolStripMenuItem.Checked
        Me.ShowPeak = enablePeakToolStripMenuItem.Checked
    End Sub
    Public Sub SimpleTxtCtrlMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Taking focus on mouse enter lets the Delete key reach SimpleTxtCtrlKeyUp without a
        ' click.
        Me.Focus()
    End Sub
    Public Sub PropertiesToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The handler receives the live scheme object, so edits to it apply to this control at its
        ' next paint.
        RaiseEvent ContextProperites(m_ColourScheme, New EventArgs())
    End Sub
    Public Sub SetColourScheme(ByVal Scheme As ColourScheme)
        ' Stores the reference without repainting; the new colours appear at the next paint.
        m_ColourScheme = Scheme
    End Sub
    Public Function GetColourScheme() As ColourScheme
        Return m_ColourScheme
    End Function
    Public Sub CenterAlignToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Flips the check mark and copies it into the property; nothing is repainted until the
        ' next update or resize.
        centerAlignToolStripMenuItem.Checked = Not centerAlignToolStripMenuItem.Checked
        Me.CenterAlign = centerAlignToolStripMenuItem.Checked
    End Sub
    Protected Overloads Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        ' Ensures the control itself, not a child, holds focus once it becomes active, so key
        ' events reach this control.
        If Me.Focused = False Then Me.Focus()
    End Sub
    Public Sub SimpleTxtCtrlKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Delete only raises CloseControl; this control does not remove itself.
        If e.KeyCode = Keys.Delete Then
            RaiseEvent CloseControl(Me, New EventArgs())
        End If
    End Sub
    Public Sub ShowEnumsToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        showEnumsToolStripMenuItem.Checked = Not showEnumsToolStripMenuItem.Checked
        Me.ShowEnums = showEnumsToolStripMenuItem.Checked
        ' Raised after the check mark and property agree, so handlers read the new state.
        RaiseEvent ShowEnumsChanged(Me, New EventArgs())
    End Sub
End Class
