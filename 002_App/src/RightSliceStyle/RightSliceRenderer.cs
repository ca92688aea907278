/*
 * Draws one step of a right-to-left reveal, drawing the rightmost (step + 1) slices in place:
 * width 100 over 4 steps shows columns 75 to 99 at step 0 and the whole image at step 3.
 */
using System.Drawing;

namespace RightSliceStyle
{
    internal class RightSliceRenderer : AdRendering.BannerRendererBase
    {
        public override void Render(int step, int stepCount,
            System.Drawing.Image image, System.Drawing.Graphics graphics)
        {
            if ((step < 0) || (step >= stepCount))
            {
                return;
            }

            int width = image.Width;
            int sliceWidth = width / stepCount;

            int x = width - (step + 1) * sliceWidth;
            int y = 0;

            graphics.DrawImage(image, x, y, new System.Drawing.Rectangle(x, y,
                image.Width - x, image.Height), System.Drawing.GraphicsUnit.Pixel);
        }
    }
}
