using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using GarlaVik.WM;

/// <summary>
/// Test helpers: pumps the test thread's messages, which the control's threads Invoke through,
/// and hosts a control on a form as a program does.
/// </summary>
internal static class Ui
{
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
