using System;
using System.Drawing;
using System.Net;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using GarlaVik.WM;

/// <summary>
/// Test helpers: pumps the test thread's messages, which the control's threads Invoke through,
/// hosts a control on a form as a program does, and serves the answers the stand-in never gives.
/// </summary>
internal static class Ui
{
    public const string ServedUrl = "http://127.0.0.1:8766";

    /// <summary>
    /// Answers each request at ServedUrl with body after delayMs, sent without a Content-Length,
    /// until the listener is closed.
    /// </summary>
    public static HttpListener Serve(int delayMs, string body)
    {
        HttpListener listener = new HttpListener();
        listener.Prefixes.Add(ServedUrl + "/");
        listener.Start();
        Thread server = new Thread(delegate()
        {
            try
            {
                while (true)
                {
                    HttpListenerResponse response = listener.GetContext().Response;
                    Thread.Sleep(delayMs);
                    byte[] bytes = Encoding.UTF8.GetBytes(body);
                    response.SendChunked = true;
                    response.OutputStream.Write(bytes, 0, bytes.Length);
                    response.Close();
                }
            }
            catch
            {
            }
        });
        server.IsBackground = true;
        server.Start();
        return listener;
    }

    public static bool PumpUntil(Func<bool> done, int timeoutMs = 10000)
    {
        DateTime end = DateTime.Now.AddMilliseconds(timeoutMs);
        while (!done() && DateTime.Now < end)
        {
            Application.DoEvents();
            Thread.Sleep(20);
        }
        return done();
    }

    public static AdControl Host(Form form)
    {
        AdControl control = new AdControl();
        control.Size = new Size(Screen.PrimaryScreen.Bounds.Width / 2 + 20, 48);
        form.ClientSize = control.Size;
        form.Controls.Add(control);
        form.Show();
        return control;
    }
}
