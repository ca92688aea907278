using System.Drawing;

namespace App.Rendering
{
    internal interface IAdEffect
    {
        void Render(int step, int stepCount, Image image, System.Drawing.Graphics graphics);

        /// <summary>
        /// Lays out the ad in bounds, margin pixels in from its edges.
        /// </summary>
        void DrawBanner(int margin, AdModel.AdContent ad, Rectangle bounds, System.Drawing.Graphics graphics, Font titleFont, Font smallFont, System.Drawing.Brush brush);
    }
}
