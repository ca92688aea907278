using System.Drawing;

namespace RevealFromTopStyle
{
    /// <summary>
    /// The banner is revealed from the top down.
    /// </summary>
    internal class RevealFromTopRenderer : AdRendering.BannerRendererBase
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

            // Height 100 with 10 steps gives slices of 10, so step 0 shows the top 10 rows and
            // step 9 shows 100.
            int visibleHeight = ((step + 1) * sliceHeight);

            graphics.DrawImage(image, 0, 0, new System.Drawing.Rectangle(
                0, 0, image.Width, visibleHeight), System.Drawing.GraphicsUnit.Pixel);
        }
    }
}
