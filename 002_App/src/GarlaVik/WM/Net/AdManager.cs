using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using AdModel;

namespace GarlaVik.WM.Net
{
    /// <summary>
    /// The client of the ad network. Each request is an HTTP GET to the server with the app's id,
    /// secret, test flag and slot as query parameters; the answer is UTF-8 name=value lines, and
    /// an answer with a Message line carries no ad, or refuses a report.
    /// </summary>
    public static class AdManager
    {
        private static string appId = string.Empty;
        private static string appSecret = string.Empty;
        private static bool testMode = false;
        private static int refreshInterval = 0;

        /// <summary>
        /// The server's address, from the program's AdServerUrl setting.
        /// </summary>
        internal static string ServerUrl = ConfigurationManager.AppSettings["AdServerUrl"];

        /// <summary>
        /// The network's name, as the server's last ad answer gave it.
        /// </summary>
        public static string NetworkName = string.Empty;

        public static event EventHandler ClickCompleted;
        public static event EventHandler<ConnectFailEventArgs> ConnectFailed;
        public static event EventHandler<GetAdFailEventArgs> GetAdFailed;
        public static event EventHandler<ShowedLogFailEventArgs> ShowedLogFailed;
        public static event EventHandler<ClickedLogFailEventArgs> ClickedLogFailed;

        public static void SetAppInfo(string appId, string appSecret, bool testMode, int refreshInterval)
        {
            AdManager.appId = appId;
            AdManager.appSecret = appSecret;
            AdManager.testMode = testMode;
            AdManager.refreshInterval = refreshInterval;
        }

        /// <summary>
        /// The time between two ad requests, in milliseconds.
        /// </summary>
        public static int GetRefreshInterval()
        {
            return refreshInterval;
        }

        /// <summary>
        /// An answer without an ad raises GetAdFailed and still succeeds, leaving ad null.
        /// </summary>
        internal static AdRequestResult RequestAd(ref AdContent ad)
        {
            Dictionary<string, string> answer;
            try
            {
                answer = Ask("ad", string.Empty);
            }
            catch (WebException)
            {
                return AdRequestResult.ConnectFailed;
            }
            if (answer.ContainsKey("Message"))
            {
                Raise(GetAdFailed, answer["Message"]);
                return AdRequestResult.Success;
            }
            NetworkName = Value(answer, "Network");
            ad = new AdContent();
            ad.Headline = Value(answer, "Headline");
            ad.Caption = Value(answer, "Caption");
            ad.Label = Value(answer, "Label");
            ad.ImageUrl = Value(answer, "ImageUrl");
            ad.FallbackImageUrl = Value(answer, "FallbackImageUrl");
            ad.LinkUrl = Value(answer, "LinkUrl");
            ad.SlotId = Value(answer, "SlotId");
            return AdRequestResult.Success;
        }

        /// <summary>
        /// Reports an impression; true when the server accepts it.
        /// </summary>
        internal static bool ReportImpression(AdContent ad)
        {
            Dictionary<string, string> answer = Report("show", ad);
            if (answer == null)
            {
                return false;
            }
            if (!answer.ContainsKey("Message"))
            {
                return true;
            }
            Raise(ShowedLogFailed, answer["Message"]);
            return false;
        }

        /// <summary>
        /// Reports a click; once the server accepts it, the ad's link is opened on a background
        /// thread, and ClickCompleted follows.
        /// </summary>
        internal static bool ReportClick(AdContent ad)
        {
            Dictionary<string, string> answer = Report("click", ad);
            if (answer == null)
            {
                return false;
            }
            if (!answer.ContainsKey("Message"))
            {
                string linkUrl = ad.LinkUrl;
                // ClickCompleted is posted to the clicking thread, so it follows the click's own
                // handling there.
                SynchronizationContext context = SynchronizationContext.Current ?? new SynchronizationContext();
                Thread opener = new Thread(delegate()
                {
                    try
                    {
                        Process.Start(linkUrl);
                    }
                    catch
                    {
                    }
                    context.Post(delegate
                    {
                        if (ClickCompleted != null)
                        {
                            ClickCompleted(null, EventArgs.Empty);
                        }
                    }, null);
                });
                opener.IsBackground = true;
                opener.Start();
                return true;
            }
            Raise(ClickedLogFailed, answer["Message"]);
            return false;
        }

        /// <summary>
        /// Sends a report and returns the server's answer; no answer raises ConnectFailed and
        /// returns null.
        /// </summary>
        private static Dictionary<string, string> Report(string action, AdContent ad)
        {
            try
            {
                return Ask(action, ad.SlotId);
            }
            catch (WebException e)
            {
                Raise(ConnectFailed, e.Message);
                return null;
            }
        }

        private static void Raise<T>(EventHandler<T> handler, string message) where T : AdFailEventArgs, new()
        {
            if (handler != null)
            {
                T args = new T();
                args.SetMessage(message);
                handler(null, args);
            }
        }

        private static Dictionary<string, string> Ask(string action, string slotId)
        {
            string url = ServerUrl + "/" + action + "?app=" + Uri.EscapeDataString(appId)
                + "&secret=" + Uri.EscapeDataString(appSecret) + "&test=" + (testMode ? "1" : "0")
                + "&slot=" + Uri.EscapeDataString(slotId);
            Dictionary<string, string> answer = new Dictionary<string, string>();
            using (WebResponse response = WebRequest.Create(url).GetResponse())
            using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    int equals = line.IndexOf('=');
                    if (equals > 0)
                    {
                        answer[line.Substring(0, equals)] = line.Substring(equals + 1);
                    }
                }
            }
            return answer;
        }

        private static string Value(Dictionary<string, string> answer, string name)
        {
            string value;
            return answer.TryGetValue(name, out value) ? value : string.Empty;
        }
    }
}
