/*
 * Resolve takes no arguments and yields a ConfigNode from whatever state its implementation holds.
 */
using App.Configuration;

namespace App.Resolution
{
    internal interface IResolver
    {
        ConfigNode Resolve();
    }
}
