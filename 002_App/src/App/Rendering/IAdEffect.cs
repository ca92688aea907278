using System.Drawing;

namespace App.Rendering
{
    internal interface IAdEffect
    {
        void Render(int x, int y, Image image, System.Drawing.Graphics imgGraphics);

        /// <summary>
        /// Here bounds is an AdModel.AdContent; the drawing area arrives separately as rectangle.
        /// </summary>
        void DrawBanner(int type, AdModel.AdContent bounds, Rectangle rectangle, System.Drawing.Graphics imgGraphics, Font fontMe, Font fontThis, System.Drawing.Brush brush);
    }
}
