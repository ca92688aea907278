using System.Drawing;

namespace RevealFromBottomStyle
{
    /// <summary>
    /// The banner is revealed from the bottom up.
    /// </summary>
    internal class RevealFromBottomRenderer : AdRendering.BannerRendererBase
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

            // The revealed strip grows upward from the bottom edge, one slice per step.
            int x = 0;
            int y = height - (step + 1) * sliceHeight;

            graphics.DrawImage(image, x, y, new System.Drawing.Rectangle(x, y,
                image.Width, image.Height - y), System.Drawing.GraphicsUnit.Pixel);
        }
    }
}
