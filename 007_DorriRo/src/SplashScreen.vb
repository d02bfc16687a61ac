Imports System.Drawing.Drawing2D

''' <summary>
''' Borderless startup form centred over the main form, drawn as a rounded gradient with a separate
''' owned form as its drop shadow; it fades both out after SPLASH_SCREEN_DURATION.
''' </summary>
Public Class SplashScreen

    Private m_oFormMain As Form
    Private m_oSplashScreenShadow As Form

    ''' <summary>
    ''' Used to fade splash screen in 
    ''' </summary>
    ''' <remarks></remarks>
    Private m_oUpdateTimer As Timer
    ''' <summary>
    ''' Milliseconds counted so far, advanced by the nominal interval on each tick rather than by
    ''' measured time.
    ''' </summary>
    Private m_iUpdateTimerCount As Integer

    ''' <summary>
    ''' All three values are in milliseconds.
    ''' </summary>
    Private Const SPLASH_SCREEN_REFRESH_INTERVAL As Integer = 50
    Private Const SPLASH_SCREEN_DURATION As Integer = 2000
    Private Const SPLASH_SCREEN_FADE_OFFTIME As Integer = 1250

    ''' <summary>
    ''' Splash screen is repositioned outside the designer since design time
    ''' positioning does not update splash screen co-ordinates at runtime
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iSplashScreenXPos As Integer
    Private m_iSplashScreenYPos As Integer

    ''' <summary>
    ''' Represent background splash screen size
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iSplashScreenWidth As Integer
    Private m_iSplashScreenHeight As Integer

    ''' <summary>
    ''' Splash screen corner radii 
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iRadius As Integer = 10

    ''' <summary>
    ''' Splash screen surrounding colour
    ''' </summary>
    ''' <remarks></remarks>
    Private m_oSplashScreenColour As Color = Color.FromArgb(0, 47, 53, 59)

    ''' <summary>
    ''' Splash screen shadow offset properties Y is below
    ''' Form bottom and X is X pos relative to form right edge
    ''' 0 = aligned at right edge
    ''' positive = right edge to right
    ''' negative = right edge to left
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ptShadowOffset As New Point(15, 15)

    ''' <summary>
    ''' Splash screen shadow opacity (0 to 1 - 0 is transparent 1 is opaque)
    ''' </summary>
    ''' <remarks></remarks>
    Private m_sngShadowOpacity As Single = 0.35

    ''' <summary>
    ''' Splash screen drawing offset
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iShadeScaleOffset As Integer = 15

    ''' <summary>
    ''' Splash screen shade colour offset
    ''' </summary>
    ''' <remarks></remarks>
    Private m_iShadeDarken As Integer = 35 ' negative meaning lighten


    ''' <summary>
    ''' Class level declaration 
    ''' </summary>
    ''' <remarks></remarks>
    Private moFormGraphicsPath As New GraphicsPath(FillMode.Winding)
    Private moShadowGraphicsPath As New GraphicsPath(FillMode.Winding)

    ''' <summary>
    ''' Create instance of splash screen and initialise
    ''' </summary>
    ''' <param name="oMainForm">Reference to main form for updating user interface</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal oMainForm As MainForm)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oFormMain = oMainForm
        ' The main form stays invisible until the fade-out starts, where its opacity is set back
        ' to 1.
        m_oFormMain.Opacity = 0

        ' Taken before UpdateRegion enlarges Size by the shadow offset; all later geometry uses
        ' these values, not Width and Height.
        m_iSplashScreenWidth = Width
        m_iSplashScreenHeight = Height

        ' Painted every 50 ms by the timer, so drawing is done in OnPaint with double buffering.
        SetStyle(ControlStyles.UserPaint, True)
        UpdateStyles()
        DoubleBuffered = True

        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        WindowState = FormWindowState.Normal
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' No colour is keyed out; the visible shape comes only from Region.
        TransparencyKey = Color.Empty
    End Sub

    ''' <summary>
    ''' Update splash screen on load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        BringToFront()
        ' Show assembly version on splash screen
        Dim arr() As String = Me.GetType.Assembly.GetName.Version.ToString.Split(CChar("."))
        ' Shows only the first three version parts; the fourth is dropped.
        lblVersion.Text = String.Format("iFace Version {0}.{1}.{2}", arr(0), arr(1), arr(2))
        ' Update timer adds shadow to splash screen and adjusts fade in/out duration/skew
        m_oUpdateTimer = New Timer
        m_oUpdateTimer.Interval = SPLASH_SCREEN_REFRESH_INTERVAL
        AddHandler m_oUpdateTimer.Tick, AddressOf m_oUpdateTimer_Tick
        m_oUpdateTimer.Enabled = True

        ' Do not create child form shadows if in designmode
        If Not DesignMode Then

            ' Create child form shadow
            m_oSplashScreenShadow = New Form
            ' Owning the shadow keeps it with the splash in z-order and closes it with the splash.
            m_oSplashScreenShadow.Owner = Me
            m_oSplashScreenShadow.StartPosition = FormStartPosition.Manual
            m_oSplashScreenShadow.ShowInTaskbar = False
            m_oSplashScreenShadow.WindowState = FormWindowState.Normal
            m_oSplashScreenShadow.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            m_oSplashScreenShadow.TransparencyKey = Color.Empty

        End If

        ' Update form region points
        UpdateRegion()

    End Sub

    Private Sub m_oUpdateTimer_Tick(sender As Object, e As EventArgs)

        ' Show child form shadows
        If Not m_oSplashScreenShadow Is Nothing Then
            ' Shown on the first tick rather than in Load, so it appears only once the splash is
            ' running.
            If Not m_oSplashScreenShadow.Visible Then m_oSplashScreenShadow.Show()
        End If

        ' With a 50 ms interval, 2000 ms is reached on the 40th tick.
        m_iUpdateTimerCount += m_oUpdateTimer.Interval
        If m_iUpdateTimerCount >= SPLASH_SCREEN_DURATION Then

            ' Adjust splash screen properties
            Dim iFadeCount As Single = SPLASH_SCREEN_FADE_OFFTIME / m_oUpdateTimer.Interval
            Dim sngFadeStep As Single = 1 / iFadeCount

            ' Make sure main form is always behind splash screen
            m_oFormMain.Opacity = 1


            ' Make sure splash screen is in front of everything
            Me.BringToFront()

            ' Fade out splash screen
            Me.Opacity -= sngFadeStep
            ' Fade out shadows
            m_oSplashScreenShadow.Opacity -= sngFadeStep

            ' Determine when to hide splashscreen and shadows
            If Me.Opacity <= 0 Then
                ' Once opacity reaches 0 both forms are hidden and ticking stops; the timer is
                ' released in FormClosing.
                Me.Hide()
                m_oSplashScreenShadow.Hide()
                m_oUpdateTimer.Enabled = False
            End If
        End If

        ' Always update background and shadow
        Me.Invalidate()
        m_oSplashScreenShadow.Invalidate()
        ' Lets the queued repaints run inside this tick so each fade step is drawn.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Paint the form background as a gradient object
    ''' </summary>
    ''' <param name="e">paint event arguments object</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        If Not DesignMode Then

            ' set the smoothing mode for the graphics
            e.Graphics.SmoothingMode = SmoothingMode.None

            ' create a new PathGradientBrush which surrounds the rounded rectangle
            Dim oPathGradientBrush As PathGradientBrush
            oPathGradientBrush = New PathGradientBrush(moFormGraphicsPath)

            ' create a color blend
            Dim colorblend As Color = Nothing
            Dim surrondingcolors() As Color
            ReDim surrondingcolors(0)

            ' Determine shaded colour
            Dim iAlpha As Integer = 255
            ' Each shade channel is taken from the next channel of m_oSplashScreenColour and
            ' darkened: with (0, 47, 53, 59) and 35 this gives 12, 18 and 24.
            Dim iRed As Integer = m_oSplashScreenColour.R - m_iShadeDarken
            Dim iGreen As Integer = m_oSplashScreenColour.G - m_iShadeDarken
            Dim iBlue As Integer = m_oSplashScreenColour.B - m_iShadeDarken

            ' Keeps every channel in 0 to 255; a negative m_iShadeDarken lightens and could pass
            ' 255.
            If iAlpha > 255 Then iAlpha = 255
            If iAlpha < 0 Then iAlpha = 0
            If iRed > 255 Then iRed = 255
            If iRed < 0 Then iRed = 0
            If iGreen > 255 Then iGreen = 255
            If iGreen < 0 Then iGreen = 0
            If iBlue > 255 Then iBlue = 255
            If iBlue < 0 Then iBlue = 0

            ' FromArgb takes alpha first: the edge colour is opaque (12, 18, 24).
            colorblend = Color.FromArgb(iAlpha, iRed, iGreen, iBlue)

            ' create the inner color
            Dim innercolor As Color = m_oSplashScreenColour

            ' set the surrounding color
            surrondingcolors(0) = colorblend

            ' set the outer and center colors
            oPathGradientBrush.SurroundColors = surrondingcolors
            ' The centre colour has alpha 0, so the gradient runs from a clear middle to an opaque
            ' edge.
            oPathGradientBrush.CenterColor = innercolor

            ' Set Scale X and Scale Y based on form width and height
            Dim sngScaleX As Single = 0.0F
            Dim sngScaleY As Single = 0.0F

            ' Set Control Width 
            If m_iSplashScreenWidth > (m_iShadeScaleOffset * 2) Then
                ' The focus area shrinks by m_iShadeScaleOffset on each side: for 700 wide, 1 - 15
                ' / 350 ≈ 0.957; for 400 high, 1 - 15 / 200 = 0.925.
                sngScaleX = CType(1.0R - (m_iShadeScaleOffset / (m_iSplashScreenWidth / 2.0R)), Single)
            Else
                ' Fallback when the form is no larger than twice the offset, where the formula
                ' would give 0 or less.
                sngScaleX = 0.5F
            End If

            ' Set Control Height
            If m_iSplashScreenHeight > (m_iShadeScaleOffset * 2) Then
                sngScaleY = CType(1.0R - (m_iShadeScaleOffset / (m_iSplashScreenHeight / 2.0R)), Single)
            Else
                sngScaleY = 0.5F
            End If

            oPathGradientBrush.FocusScales = New PointF(sngScaleX, sngScaleY)

            ' This defines the "area" affected, along the axis between inner and outer colors
            oPathGradientBrush.SetSigmaBellShape(1.0F)

            ' This defines how "fast" the colors transition (near 0 = quick, high = subtle), of
            ' the area between inner and outer colors. First decimal is alpha blending (transparency)
            ' while second decimal controls amount of colour blending between inner and outer colours
            oPathGradientBrush.SetBlendTriangularShape(1.0F, 1.0F)


            ' draw path
            e.Graphics.FillPath(oPathGradientBrush, moFormGraphicsPath)
            oPathGradientBrush.Dispose()

        End If

    End Sub

    Private Sub UpdateRegion()

        ' Do not create child form shadows if in designmode
        If Not DesignMode Then

            ' Determine main form X and Y
            m_iSplashScreenXPos = CType(m_oFormMain.Location.X + (m_oFormMain.Size.Width / 2.0R) - (m_iSplashScreenWidth / 2.0R), Integer)
            m_iSplashScreenYPos = CType(m_oFormMain.Location.Y + (m_oFormMain.Size.Height / 2.0R) - (m_iSplashScreenHeight / 2.0R), Integer)

            Location = New Point(m_iSplashScreenXPos, m_iSplashScreenYPos)
            ' Enlarged by the shadow offset (700 x 400 becomes 715 x 415) so the offset shadow
            ' shape fits inside.
            Size = New Size(m_iSplashScreenWidth + m_ptShadowOffset.X, m_iSplashScreenHeight + m_ptShadowOffset.Y)

            ' Reset graphicspath objects

            moFormGraphicsPath = New GraphicsPath(FillMode.Winding)
            moShadowGraphicsPath = New GraphicsPath(FillMode.Winding)

            ' Self padding has been removed so that rounded corners and shadow offset
            ' are not impeded. This is instead handled through updating moFormGraphicsPath
            ' and moShadowGraphicsPath values

            ' Create form region graphics paths and rounded rectangles for both background and shadow
            Dim rectForm As Rectangle = New Rectangle(0, 0, m_iSplashScreenWidth, m_iSplashScreenHeight)
            Dim rectShadow As Rectangle = New Rectangle(m_ptShadowOffset.X, m_ptShadowOffset.Y, m_iSplashScreenWidth, m_iSplashScreenHeight)
            DrawRoundRectangle(moFormGraphicsPath, rectForm, m_iRadius)
            DrawRoundRectangle(moShadowGraphicsPath, rectShadow, m_iRadius)

            ' Identify main form region, force update/redraw and check child form visibility
            Region = New Region(moFormGraphicsPath)
            Invalidate()

            ' Adjust shadow form propertices and create region such that the main form region is excluded
            If Not m_oSplashScreenShadow Is Nothing Then
                ' Same location and size as the splash so both paths share one coordinate space.
                m_oSplashScreenShadow.Location = Location
                m_oSplashScreenShadow.Size = Size
                Dim oShadowRegion As New Region(moShadowGraphicsPath)
                Dim oFormRegion As New Region(moFormGraphicsPath)
                ' Removes the splash area so the semi-transparent black never lies over the splash
                ' itself, leaving only the offset edge.
                oShadowRegion.Exclude(oFormRegion)
                m_oSplashScreenShadow.Region = oShadowRegion
                m_oSplashScreenShadow.BackColor = Color.Black
                m_oSplashScreenShadow.Opacity = m_sngShadowOpacity
                m_oSplashScreenShadow.Invalidate()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds four corner arcs clockwise from top left, joined by straight edges; iRadius must not
    ''' exceed half the width or height.
    ''' </summary>
    Private Sub DrawRoundRectangle(ByVal oGraphicsPath As GraphicsPath, ByVal oRect As Rectangle, ByVal iRadius As Integer)
        oGraphicsPath.AddArc(oRect.X, oRect.Y, iRadius * 2, iRadius * 2, 180, 90)
        oGraphicsPath.AddLine(oRect.X + iRadius, oRect.Y, oRect.X + oRect.Width - iRadius, oRect.Y)
        oGraphicsPath.AddArc(oRect.X + oRect.Width - iRadius * 2, oRect.Y, iRadius * 2, iRadius * 2, 270, 90)
        oGraphicsPath.AddLine(oRect.X + oRect.Width, oRect.Y + iRadius, oRect.X + oRect.Width, oRect.Y + oRect.Height - iRadius)
        oGraphicsPath.AddArc(oRect.X + oRect.Width - iRadius * 2, oRect.Y + oRect.Height - iRadius * 2, iRadius * 2, iRadius * 2, 0, 90)
        oGraphicsPath.AddLine(oRect.X + oRect.Width - iRadius, oRect.Y + oRect.Height, oRect.X + iRadius, oRect.Y + oRect.Height)
        oGraphicsPath.AddArc(oRect.X, oRect.Y + oRect.Height - iRadius * 2, iRadius * 2, iRadius * 2, 90, 90)
        oGraphicsPath.AddLine(oRect.X, oRect.Y + oRect.Height - iRadius, oRect.X, oRect.Y + iRadius)
    End Sub

    ''' <summary>
    ''' Stopping the timer before disposing it keeps a tick from running on a closing form; setting
    ''' it to Nothing makes a repeated close skip this.
    ''' </summary>
    Private Sub SplashScreen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not m_oUpdateTimer Is Nothing Then

            m_oUpdateTimer.Enabled = False
            m_oUpdateTimer.Dispose()
            m_oUpdateTimer = Nothing

        End If

    End Sub

End Class
