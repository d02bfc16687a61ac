' Supplies a fixed grey palette for Windows Forms tool strips, menus, status strips and their
' panels by overriding the colours of ProfessionalColorTable. Every value is opaque, with equal
' red, green and blue, so only the brightness changes from part to part. The highlight and some
' border properties return other overridden properties rather than literals, so one change can
' spread to several strip parts. The table has an effect only when it is handed to a
' ToolStripProfessionalRenderer that draws the strips.
Imports System.Drawing
Imports System.Windows.Forms

Namespace MyNamespace
''' <summary>
''' Any colour not overridden here still comes from the base ProfessionalColorTable, which follows
''' the system theme, so parts without an override can look unlike this grey scheme.
''' </summary>
Friend Class ToolRenderer
    Inherits ProfessionalColorTable


    ''' <summary>
    ''' The parameterless constructor only runs the base constructor, and it holds no state of its
    ''' own.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the middle stop of the selected-button gradient, so a selected button's highlight
    ''' stays at grey 200 and follows ButtonSelectedGradientMiddle if that value changes.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedHighlight() As Color
        Get
            Return ButtonSelectedGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' Follows ButtonSelectedBorder, currently grey 128.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedHighlightBorder() As Color
        Get
            Return ButtonSelectedBorder
        End Get
    End Property

    ''' <summary>
    ''' Follows ButtonPressedGradientMiddle, so the pressed highlight is also grey 200.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedHighlight() As Color
        Get
            Return ButtonPressedGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' Resolves in two steps: ButtonPressedBorder returns ButtonSelectedBorder, so this also ends
    ''' at grey 128.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedHighlightBorder() As Color
        Get
            Return ButtonPressedBorder
        End Get
    End Property

    ''' <summary>
    ''' Follows the checked gradient's middle stop (200), not its darker start.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedHighlight() As Color
        Get
            Return ButtonCheckedGradientMiddle
        End Get
    End Property

    ''' <summary>
    ''' The checked border reuses the selected border, so selected, pressed and checked buttons all
    ''' share one outline colour.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedHighlightBorder() As Color
        Get
            Return ButtonSelectedBorder
        End Get
    End Property

    ''' <summary>
    ''' Points at ButtonSelectedBorder, so that one property sets four border colours: this one,
    ''' ButtonSelectedHighlightBorder, ButtonPressedHighlightBorder and
    ''' ButtonCheckedHighlightBorder.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedBorder() As Color
        Get
            Return ButtonSelectedBorder
        End Get
    End Property

    ''' <summary>
    ''' The single literal border grey (128) that the delegating properties above resolve to, so
    ''' editing it changes every button outline at once.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedBorder() As Color
        Get
            Return Color.FromArgb(255, 128, 128, 128)
        End Get
    End Property

    ''' <summary>
    ''' The checked gradient runs from 174 up to 200 for the middle and end, so a checked button is
    ''' darker at the start of the gradient.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 174, 174, 174)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    ''' <summary>
    ''' The selected gradient has begin, middle and end all at 200, so a selected button gets a flat
    ''' fill rather than a visible gradient.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    ''' <summary>
    ''' The pressed gradient is also flat at 200, the same as the selected one, so pressed and
    ''' selected buttons fill alike and differ only through the renderer's use of other properties.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonPressedGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonPressedGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    ''' <summary>
    ''' Check marks sit on grey 203 whether idle or selected, and the background only darkens to 170
    ''' while pressed.
    ''' </summary>
    Public Overrides ReadOnly Property CheckBackground() As Color
        Get
            Return Color.FromArgb(255, 203, 203, 203)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckSelectedBackground() As Color
        Get
            Return Color.FromArgb(255, 203, 203, 203)
        End Get
    End Property

    Public Overrides ReadOnly Property CheckPressedBackground() As Color
        Get
            Return Color.FromArgb(255, 170, 170, 170)
        End Get
    End Property

    ''' <summary>
    ''' The dark grip tone (52) is the darkest value in the table and is shared with MenuBorder,
    ''' SeparatorDark and ToolStripBorder.
    ''' </summary>
    Public Overrides ReadOnly Property GripDark() As Color
        Get
            Return Color.FromArgb(255, 52, 52, 52)
        End Get
    End Property

    Public Overrides ReadOnly Property GripLight() As Color
        Get
            Return Color.FromArgb(255, 113, 113, 113)
        End Get
    End Property

    ''' <summary>
    ''' The image margin of drop-down menus fades from 115 to 98, and the revealed margin below is
    ''' flat 98, the same as the content panel.
    ''' </summary>
    Public Overrides ReadOnly Property ImageMarginGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 115, 115, 115)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property
    Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property

    Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property

    ''' <summary>
    ''' The menu strip gradient fades from 168 to 133, and 133 is also used for the tool strip panel
    ''' and the overflow button's first stops.
    ''' </summary>
    Public Overrides ReadOnly Property MenuStripGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 168, 168, 168)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuStripGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 133, 133, 133)
        End Get
    End Property

    ''' <summary>
    ''' The selected item's border (200) equals its fill, so the outline blends into a hovered menu
    ''' item.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemSelected() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemBorder() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuBorder() As Color
        Get
            Return Color.FromArgb(255, 52, 52, 52)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemSelectedGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    ''' <summary>
    ''' Pressed menu items are flat grey 155, the same as ToolStripDropDownBackground, so an open
    ''' top-level item matches the drop-down under it.
    ''' </summary>
    Public Overrides ReadOnly Property MenuItemPressedGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 155, 155, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 155, 155, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property MenuItemPressedGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 155, 155, 155)
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    Public Overrides ReadOnly Property RaftingContainerGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 200, 200, 200)
        End Get
    End Property

    ''' <summary>
    ''' Separators pair dark 52 with light 92 to give a two-tone etched line.
    ''' </summary>
    Public Overrides ReadOnly Property SeparatorDark() As Color
        Get
            Return Color.FromArgb(255, 52, 52, 52)
        End Get
    End Property

    Public Overrides ReadOnly Property SeparatorLight() As Color
        Get
            Return Color.FromArgb(255, 92, 92, 92)
        End Get
    End Property

    ''' <summary>
    ''' The status strip fades from 142 to 127.
    ''' </summary>
    Public Overrides ReadOnly Property StatusStripGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 142, 142, 142)
        End Get
    End Property

    Public Overrides ReadOnly Property StatusStripGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 127, 127, 127)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripBorder() As Color
        Get
            Return Color.FromArgb(255, 52, 52, 52)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripDropDownBackground() As Color
        Get
            Return Color.FromArgb(255, 155, 155, 155)
        End Get
    End Property

    ''' <summary>
    ''' The tool strip gradient steps 135, 119, 118, so nearly all of the change happens in the
    ''' first half.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 135, 135, 135)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 119, 119, 119)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 118, 118, 118)
        End Get
    End Property

    ''' <summary>
    ''' The content panel is flat 98, matching the image margin.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 98, 98, 98)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 133, 133, 133)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 133, 133, 133)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientBegin() As Color
        Get
            Return Color.FromArgb(255, 133, 133, 133)
        End Get
    End Property

    Public Overrides ReadOnly Property OverflowButtonGradientMiddle() As Color
        Get
            Return Color.FromArgb(255, 133, 133, 133)
        End Get
    End Property

    ''' <summary>
    ''' The overflow button darkens at its end stop from 133 to 109, while its begin and middle
    ''' match the tool strip panel.
    ''' </summary>
    Public Overrides ReadOnly Property OverflowButtonGradientEnd() As Color
        Get
            Return Color.FromArgb(255, 109, 109, 109)
        End Get
    End Property


End Class
End Namespace
