using System.Drawing;

namespace SlideFromLeftStyle
{
    /// <summary>
    /// The banner slides in from the left.
    /// </summary>
    internal class SlideFromLeftRenderer : AdRendering.BannerRendererBase
    {
        public override void Render(int step, int stepCount,
            System.Drawing.Image image, System.Drawing.Graphics graphics)
        {
            // Steps outside 0 to stepCount - 1 draw nothing.
            if ((step < 0) || (step >= stepCount))
            {
                return;
            }

            int width = image.Width;
            int sliceWidth = width / stepCount;

            // The whole image is drawn shifted left; width 300 with 10 steps puts step 0 at x =
            // -300 and step 9 at x = -30.
            int x = -((stepCount - step) * sliceWidth);

            graphics.DrawImage(image, x, 0);
        }
    }
}
