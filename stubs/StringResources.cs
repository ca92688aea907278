// Stand-in for the library's hidden string table: the numbered strings are not had here, so every
// number answers an empty string. An empty font name falls back to the default font and an empty
// string measures 0 high, so the callers run.
namespace GarlaVik.WM
{
    internal static class StringResources
    {
        internal static string GetString(int id)
        {
            return string.Empty;
        }
    }
}
