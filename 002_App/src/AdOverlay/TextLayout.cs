using System.Drawing;

namespace AdOverlay
{
    /// <summary>
    /// Lays out the loading line: a busy mark in the icon's square, the text beside it.
    /// </summary>
    internal class TextLayout
    {
        /// <summary>
        /// Draws frame step of the busy mark in the square inset by padding, side height - 2 *
        /// padding, and returns the x where the text starts, padding + height.
        /// </summary>
        public int DrawBusyMark(Graphics g, int step, int padding, int height)
        {
            int size = height - padding * 2;
            Rectangle square = new Rectangle(padding, padding, size, size);
            g.FillEllipse(Brushes.White, square);
            // A quarter of the circle turns 45 degrees a step, a full turn in eight steps.
            g.FillPie(Brushes.SteelBlue, square, (step % 8) * 45, 90);
            return padding + height;
        }
    }
}
