/*
 * Declares a contract for objects that can report a name as a string.
 */
namespace App.Contracts
{
    internal interface INamed
    {
        string GetName();
    }
}
