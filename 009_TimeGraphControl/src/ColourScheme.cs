using System.Drawing;

namespace TimeGraphControl
{
    // Colours of a time graph: the background behind the chart and its text, also used for the
    // pause button (swapped while paused). A new scheme is white on black.
    public class ColourScheme
    {
        public Color BackgroundColour { get; set; } = Color.Black;
        public Color TextColour { get; set; } = Color.White;
    }
}
