namespace AdOverlay
{
    /// <summary>
    /// What the renderer's loop plays: Start a new ad's transition, Complete the still banner,
    /// Loading the loading line after a click, Scrolling and Switching a long caption.
    /// </summary>
    internal enum RenderState
    {
        Start,
        Complete,
        Loading,
        Scrolling,
        Switching
    }
}
