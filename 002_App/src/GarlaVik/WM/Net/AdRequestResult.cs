namespace GarlaVik.WM.Net
{
    /// <summary>
    /// Success: the server answered, with an ad or without one; ConnectFailed: it did not answer.
    /// </summary>
    internal enum AdRequestResult
    {
        Success,
        ConnectFailed
    }
}
