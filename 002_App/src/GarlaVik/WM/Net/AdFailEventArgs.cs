using System;

namespace GarlaVik.WM.Net
{
    /// <summary>
    /// Carries to the host the message of an ad request or report that failed.
    /// </summary>
    public class AdFailEventArgs : EventArgs
    {
        private string message = string.Empty;

        public string Message
        {
            get
            {
                return message;
            }
        }

        internal void SetMessage(string message)
        {
            this.message = message;
        }
    }

    public class GetAdFailEventArgs : AdFailEventArgs
    {
    }

    public class ClickedLogFailEventArgs : AdFailEventArgs
    {
    }

    public class ShowedLogFailEventArgs : AdFailEventArgs
    {
    }

    public class ConnectFailEventArgs : AdFailEventArgs
    {
    }
}
