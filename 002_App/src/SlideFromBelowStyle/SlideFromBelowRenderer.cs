using System.Drawing;

namespace SlideFromBelowStyle
{
    /// <summary>
    /// The banner slides in from below, the mirror of BottomSliceRenderer.
    /// </summary>
    internal class SlideFromBelowRenderer : AdRendering.BannerRendererBase
    {
        public override void Render(int step, int stepCount,
            System.Drawing.Image image, System.Drawing.Graphics graphics)
        {
            // Steps outside 0 to stepCount - 1 draw nothing.
            if ((step < 0) || (step >= stepCount))
            {
                return;
            }

            int height = image.Height;
            int sliceHeight = height / stepCount;

            // The whole image is drawn shifted down; height 100 with 10 steps puts step 0 at y =
            // 100 and step 9 at y = 10.
            int y = (stepCount - step) * sliceHeight;

            graphics.DrawImage(image, 0, y);
        }
    }
}
