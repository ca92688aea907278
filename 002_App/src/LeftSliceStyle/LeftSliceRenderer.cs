/*
 * Draws one step of a left-to-right reveal, showing the left (step + 1) slices unscaled at the
 * origin: width 100 over 4 steps shows 25 columns at step 0 and all 100 at step 3.
 */
using System.Drawing;

namespace LeftSliceStyle
{
    internal class LeftSliceRenderer : AdRendering.BannerRendererBase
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

            int visibleWidth = ((step + 1) * sliceWidth);
            int height = image.Height;

            graphics.DrawImage(image, 0, 0, new System.Drawing.Rectangle(
                0, 0, visibleWidth, height), System.Drawing.GraphicsUnit.Pixel);
        }
    }
}
