Imports System.Drawing.Drawing2D
Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' DockPanelSuite 3.x's DockPanel with the 2.x Skin back. The package's only theme is an internal
''' placeholder that draws no tabs and refuses to show content, and its real themes are packages
''' that no registry serves; SkinTheme keeps the placeholder's parts and draws each pane's tabs
''' with Skin's font and colours (middle click closes a tab, as in the package).
''' </summary>
Public Class SkinDockPanel
    Inherits DockPanel

    ''' <summary>
    ''' SkinTheme copies the starting theme's extender parts, so every factory but the pane strip's
    ''' stays the package's own.
    ''' </summary>
    Public Sub New()
        Theme = New SkinTheme(Theme)
    End Sub

    ''' <summary>The placeholder's auto-hide strip draws nothing but spans the panel; under Mono it hides the docked windows.</summary>
    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        ' The base handler runs first; the strip is only hidden, so it stays among the panel's
        ' controls.
        MyBase.OnControlAdded(e)
        If TypeOf e.Control Is AutoHideStripBase Then e.Control.Visible = False
    End Sub

    ''' <summary>
    ''' Shadows, not Overrides: code that holds this object as a DockPanel reaches the base Skin
    ''' instead of this one.
    ''' </summary>
    Public Shadows Property Skin As DockPanelSkin
        Get
            Return Theme.Skin
        End Get
        Set(ByVal value As DockPanelSkin)
            ' The cast holds only while Theme is still the SkinTheme set in the constructor; once
            ' Theme is replaced it throws InvalidCastException.
            CType(Theme, SkinTheme).SetSkin(value)
            ' Mono's Invalidate(True) reaches only direct children, so each pane repaints its strip.
            For Each pane As DockPane In Panes
                pane.Invalidate(True)
            Next
        End Set
    End Property

    Private Class SkinTheme
        Inherits ThemeBase
        Implements DockPanelExtender.IDockPaneStripFactory

        Public Sub New(ByVal basis As ThemeBase)
            Skin = New DockPanelSkin()
            ' Every public DockPanelExtender property is copied from the placeholder's extender;
            ' the strip factory is set after the loop, which would otherwise copy the
            ' placeholder's factory back.
            For Each p As Reflection.PropertyInfo In GetType(DockPanelExtender).GetProperties()
                p.SetValue(Extender, p.GetValue(basis.Extender, Nothing), Nothing)
            Next
            Extender.DockPaneStripFactory = Me
        End Sub

        Public Sub SetSkin(ByVal value As DockPanelSkin)
            Skin = value
        End Sub

        Public Function CreateDockPaneStrip(ByVal pane As DockPane) As DockPaneStripBase Implements DockPanelExtender.IDockPaneStripFactory.CreateDockPaneStrip
            Return New SkinStrip(pane)
        End Function
    End Class

    Private Class SkinStrip
        Inherits DockPaneStripBase

        Public Sub New(ByVal pane As DockPane)
            MyBase.New(pane)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        ''' <summary>
        ''' Read through the panel on every use, so a skin set by SetSkin shows on the next paint
        ''' without rebuilding any strip.
        ''' </summary>
        Private ReadOnly Property Skin As DockPaneStripSkin
            Get
                Return DockPane.DockPanel.Theme.Skin.DockPaneStripSkin
            End Get
        End Property

        Protected Overrides Function MeasureHeight() As Integer
            ' Eight pixels over the font's height, e.g. a 13-pixel font gives a 21-pixel strip.
            Return Skin.TextFont.Height + 8
        End Function

        ''' <summary>
        ''' Nothing to do: GetTabBounds keeps Tabs.Count times the tab width at most Width, so no
        ''' tab lies past the strip.
        ''' </summary>
        Protected Overrides Sub EnsureTabVisible(ByVal content As IDockContent)
        End Sub

        Protected Overrides Sub OnRefreshChanges()
            Invalidate()
        End Sub

        Protected Overrides Function HitTest(ByVal point As Point) As Integer
            For i As Integer = 0 To Tabs.Count - 1
                If GetTabBounds(Tabs(i)).Contains(point) Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Function GetTabBounds(ByVal tab As Tab) As Rectangle
            ' Equal widths capped at 160: a 500-pixel strip with 2 tabs gives 160 each, with 5
            ' tabs 100; Math.Max keeps a strip with no tabs from dividing by zero.
            Dim w As Integer = Math.Min(160, Width \ Math.Max(1, Tabs.Count))
            Return New Rectangle(Tabs.IndexOf(tab) * w, 0, w, Height)
        End Function

        Public Overrides Function GetOutline(ByVal index As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            path.AddRectangle(RectangleToScreen(GetTabBounds(Tabs(index))))
            Return path
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim tool As Boolean = Appearance = DockPane.AppearanceStyle.ToolWindow
            Dim grad As DockPaneStripGradient = If(tool, Skin.ToolWindowGradient, Skin.DocumentGradient)
            Fill(e.Graphics, ClientRectangle, grad.DockStripGradient, Nothing)
            For Each t As Tab In Tabs
                Dim active As Boolean = t.Content Is DockPane.ActiveContent
                ' Inactive tabs take the inactive tab gradient, an active document tab the active
                ' one, and an active tool-window tab the caption gradient, active or inactive with
                ' the pane.
                Dim g As TabGradient = If(Not active, grad.InactiveTabGradient, If(Not tool, grad.ActiveTabGradient, If(DockPane.IsActivated, Skin.ToolWindowGradient.ActiveCaptionGradient, Skin.ToolWindowGradient.InactiveCaptionGradient)))
                Fill(e.Graphics, GetTabBounds(t), g, t.Content.DockHandler.TabText)
            Next
        End Sub

        Private Sub Fill(ByVal gr As Graphics, ByVal r As Rectangle, ByVal g As DockPanelGradient, ByVal text As String)
            ' A zero-width or zero-height rectangle returns early, as LinearGradientBrush rejects
            ' an empty rectangle.
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using b As New LinearGradientBrush(r, g.StartColor, g.EndColor, g.LinearGradientMode)
                gr.FillRectangle(b, r)
            End Using
            ' Text Nothing marks the strip background; a tab whose TabText is Nothing also gets
            ' the fill but no border or text.
            If text Is Nothing Then Return
            gr.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1)
            TextRenderer.DrawText(gr, text, Skin.TextFont, r, CType(g, TabGradient).TextColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.EndEllipsis)
        End Sub
    End Class
End Class
