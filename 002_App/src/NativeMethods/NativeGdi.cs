using System;
using System.Runtime.InteropServices;
using GarlaVik.WM.Draw;

namespace NativeMethods
{
    /// <summary>
    /// P/Invokes for Windows Mobile devices.
    /// </summary>
    internal class NativeGdi
    {
        [DllImport("coredll.dll")]
        public static extern bool BitBlt(IntPtr hdcDest, int xoriginDest, int yoriginDest, int wDest, int hDest, IntPtr hdcSrc, int xoriginSrc, int yoriginSrc, uint dwRop);
        /// <summary>
        /// GDI raster code that copies the source rectangle directly to the destination.
        /// </summary>
        public const uint SourceCopy = 0x00CC0020;

        /// <summary>
        /// The blend settings are passed by value. The struct must keep the four-byte layout of the
        /// native blend function.
        /// </summary>
        [DllImport("coredll.dll")]
        public static extern bool AlphaBlend(IntPtr hdcDest, int xoriginDest, int yoriginDest, int wDest, int hDest, IntPtr hdcSrc, int xoriginSrc, int yoriginSrc, int wSrc, int hSrc, AlphaBlenderCoverParam blendFunction);

        /// <summary>
        /// Fills each rectangle between its two vertices' colours.
        /// </summary>
        [DllImport("coredll.dll")]
        public static extern bool GradientFill(IntPtr hdc, GradientVertex[] vertices, uint vertexCount, GradientRect[] rects, uint rectCount, uint mode);

        /// <summary>
        /// Laid out as the native TRIVERTEX: each colour channel is 16 bits, a byte shifted up by 8.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct GradientVertex
        {
            public int X;
            public int Y;
            public ushort Red;
            public ushort Green;
            public ushort Blue;
            public ushort Alpha;

            public GradientVertex(int x, int y, System.Drawing.Color color)
            {
                X = x;
                Y = y;
                Red = (ushort)(color.R << 8);
                Green = (ushort)(color.G << 8);
                Blue = (ushort)(color.B << 8);
                Alpha = (ushort)(color.A << 8);
            }
        }

        /// <summary>
        /// Laid out as the native GRADIENT_RECT: the indexes of its upper left and lower right vertices.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct GradientRect
        {
            public uint UpperLeft;
            public uint LowerRight;

            public GradientRect(uint upperLeft, uint lowerRight)
            {
                UpperLeft = upperLeft;
                LowerRight = lowerRight;
            }
        }
    }
}
