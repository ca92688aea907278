/*
 * Carries the four blend settings that AlphaBlendHelper passes to the native AlphaBlend call.
 */
namespace GarlaVik.WM.Draw
{
    struct AlphaBlenderCoverParam
    {
        public byte BlendOp;
        public byte BlendFlags;
        public byte SourceConstantAlpha;
        public byte AlphaFormat;
    }
}
