using System.Drawing;

namespace BaseBannerStyle
{
    /// <summary>
    /// The base banner: the whole banner simply stands at every step.
    /// </summary>
    internal class BaseBannerRenderer : AdRendering.BannerRendererBase
    {
        public override void Render(int step, int stepCount,
            System.Drawing.Image image, System.Drawing.Graphics graphics)
        {
            // Steps outside 0 to stepCount - 1 draw nothing.
            if ((step < 0) || (step >= stepCount))
            {
                return;
            }

            graphics.DrawImage(image, 0, 0);
        }
    }
}
