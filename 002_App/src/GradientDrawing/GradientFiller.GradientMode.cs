namespace GradientDrawing
{
    internal sealed partial class GradientFiller
    {
        /// <summary>
        /// The native fill modes; Vertical is a rectangle filled from top to bottom.
        /// </summary>
        internal enum GradientMode
        {
            Vertical = 1
        }
    }
}
