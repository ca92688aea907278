/*
 * Declares an empty internal class with no members or state.
 */
namespace App.Configuration
{
    internal class ConfigNode
    {
    }
}
