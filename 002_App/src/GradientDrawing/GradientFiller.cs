/*
 * Fills a rectangle with a two-color gradient through native GDI GradientFill, drawing on the
 * Graphics' device context directly. Two vertices carry the start color at the top-left and the
 * end color at the bottom-right, one rectangle joins them, and mode is passed as GradientFill's
 * mode.
 */
using System;

using System.Runtime.InteropServices;

namespace GradientDrawing
{
    internal sealed partial class GradientFiller
    {
        ////////////////////////////////////////////////////////////////////////
        #region 内部方法定义
        internal static bool FillGradient(System.Drawing.Graphics graphics,
            System.Drawing.Rectangle bounds, System.Drawing.Color startColor,
            System.Drawing.Color endColor, GradientMode mode)
        {
            NativeMethods.NativeGdi.GradientVertex[]
                vertices = new NativeMethods.NativeGdi.GradientVertex[2];
            vertices[0] = new NativeMethods.NativeGdi.GradientVertex(
                bounds.X, bounds.Y, startColor);
            vertices[1] = new NativeMethods.NativeGdi.GradientVertex(
                bounds.Right, bounds.Bottom, endColor);

            NativeMethods.NativeGdi.GradientRect[]
                rects = new NativeMethods.NativeGdi.GradientRect[1];
            rects[0] = new NativeMethods.NativeGdi.GradientRect(0, 1);

            // The Graphics cannot be drawn on while its HDC is held, so the HDC is released right
            // after the native call.
            IntPtr hdc = graphics.GetHdc();
            bool result = NativeMethods.NativeGdi.GradientFill(hdc,
                vertices, (uint)vertices.Length, rects, (uint)rects.Length, (uint)mode);
            // Checked only in debug builds; the message includes the last Win32 error code.
            System.Diagnostics.Debug.Assert(result,
                string.Format(GarlaVik.WM.StringResources.GetString(170),
                Marshal.GetLastWin32Error()));
            graphics.ReleaseHdc(hdc);

            return result;
        }
        #endregion
    }
}
