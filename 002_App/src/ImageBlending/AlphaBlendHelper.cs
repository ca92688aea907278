/*
 * Draws a bitmap onto a Graphics at a constant opacity by taking device contexts from both and
 * calling the native AlphaBlend, stretching the whole bitmap into the given rectangle.
 */
using System;
using System.Drawing;
using NativeMethods;
using GarlaVik.WM.Draw;

namespace ImageBlending
{
    /// <summary>
    /// 画图工具，为背景添加透明度的类别
    /// </summary>
    static class AlphaBlendHelper
    {
        public static void BlendImage(Graphics g, Bitmap bitmap, byte a, int x, int y, int width, int height)
        {
            Graphics gmap = Graphics.FromImage(bitmap);
            try
            {
                IntPtr hDestDC = g.GetHdc();
                IntPtr hSourceDC = gmap.GetHdc();
                AlphaBlenderCoverParam pfunc;
                pfunc = new AlphaBlenderCoverParam();
                pfunc.BlendOp = 0;
                pfunc.BlendFlags = 0;
                // Only the constant alpha varies; the other three fields stay zero. 0 leaves the
                // destination unchanged, and 255 copies the bitmap over it.
                pfunc.SourceConstantAlpha = a;
                pfunc.AlphaFormat = 0;

                NativeGdi.AlphaBlend(hDestDC, x, y, width, height,
                                            hSourceDC, 0, 0, bitmap.Width, bitmap.Height, pfunc);

                g.ReleaseHdc(hDestDC);
                gmap.ReleaseHdc(hSourceDC);
            }
            catch { }
            finally
            {
                if (gmap != null)
                {
                    gmap.Dispose();
                }
            }
        }
    }
}
