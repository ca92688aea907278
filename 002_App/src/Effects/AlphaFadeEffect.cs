/*
 * Draws one step of a fade-in by alpha-blending the whole image onto the graphics at a level that
 * rises with the step index; indexes outside 0 to stepCount-1 draw nothing.
 */
using System.Drawing;
using AdRendering;
using ImageBlending;

namespace Effects
{
    /// <summary>
    /// 轮播图片淡入动画效果类
    /// </summary>
    class AlphaFadeEffect : BannerRendererBase
    {
        public override void Render(int index, int stepCount, Image img, Graphics gh)
        {
            if (index < 0 || index >= stepCount)
            {
                return;
            }

            if (stepCount <= 0)
            {
                stepCount = 8;
            }

            int max = 255;
            int avg = max / stepCount;

            int left = 0;
            int top = 0;
            // With stepCount 8, avg is 31, so index 0 gives 255-248=7 and index 7 gives
            // 255-31=224.
            byte alpha = (byte)(max - (stepCount - index) * avg);
            AlphaBlendHelper.BlendImage(gh, (Bitmap)img, alpha, left, top, img.Width, img.Height);

        }
    }
}
