/*
 * Attach takes a ConfigNode and returns an IChainable, so further Attach calls can follow.
 */
namespace App.Fluent
{
    internal interface IChainable
    {
        IChainable Attach(App.Configuration.ConfigNode node);
    }
}
