/*
 * Holds one color as four mutable byte channels, each ranging from 0 to 255.
 */
namespace App.Graphics.Colors
{
    internal struct ArgbColor
    {
        public byte Red;

        public byte Green;

        public byte Blue;

        public byte Alpha;
    }
}
