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
        public static extern bool AlphaBlend(IntPtr hdcDest, int xoriginDest, int yoriginDest, int wDest, int hDest, IntPtr hdcSrc, int xoriginSrc, int yoriginSrc, int wSrc, int hSrc, AlphaBlenderCoverParam AlphaBlend);
    }
}
