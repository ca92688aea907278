/*
 * Drives an AdControl hosted on a shown form against the configured ad server, pumping this
 * thread's messages with Ui.PumpUntil while the control works. Reflection reads the control's
 * private renderer and calls Control's protected input handlers directly. AdManager's app info and
 * ServerUrl are static and shared by every test, so a test that repoints ServerUrl restores it in
 * a finally block.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using AdModel;
using AdOverlay;
using GarlaVik.WM;
using GarlaVik.WM.Net;
using Xunit;

public class AdControlTests
{
    /// <summary>
    /// Reads AdControl's private renderer field, to watch the ad, state and frame shown.
    /// </summary>
    static AdOverlayRenderer Renderer(AdControl control)
    {
        return (AdOverlayRenderer)typeof(AdControl).GetField("renderer", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control);
    }

    /// <summary>
    /// Calls a protected Control handler such as OnClick by name, in place of real input.
    /// </summary>
    static void Raise(AdControl control, string method, EventArgs e)
    {
        typeof(Control).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { e });
    }

    [Fact]
    public void OnAForm_StaysHiddenUntilAnAdArrives_ThenShowsItsBanner()
    {
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 100);
        using (Form form = new Form())
        {
            AdControl control = Ui.Host(form);
            List<bool> visibility = new List<bool>();
            control.VisibleChanged += delegate { visibility.Add(control.Visible); };
            // Two visibility changes and a drawn frame are awaited; the control is expected to
            // hide first and to show only once a banner exists.
            Assert.True(Ui.PumpUntil(() => visibility.Count == 2 && Renderer(control).displayImage != null));
            Assert.Equal(new[] { false, true }, visibility);
        }
    }

    [Fact]
    public void NarrowerThanHalfTheScreen_StaysHidden()
    {
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 100);
        using (Form form = new Form())
        {
            AdControl control = Ui.Host(form);
            // One pixel under half the screen, below the width Host gives, which is half plus 20.
            control.Width = Screen.PrimaryScreen.Bounds.Width / 2 - 1;
            // The condition never holds, so this pumps for the full second.
            Ui.PumpUntil(() => false, 1000);
            Assert.False(control.Visible);
            Assert.Null(Renderer(control).adContent);
        }
    }

    [Fact]
    public void Click_PressedColourThenReported_DisablesUntilTheLinkIsOpened_ThenPlaysTheTransitionAnew()
    {
        // A 60000 ms refresh keeps a new request from restarting the transition during the click.
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 60000);
        using (Form form = new Form())
        {
            AdControl control = Ui.Host(form);
            AdOverlayRenderer renderer = Renderer(control);
            Assert.True(Ui.PumpUntil(() => renderer.adContent != null && renderer.currentState != RenderState.Start));
            Color back = control.BackColor;
            MouseEventArgs press = new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0);
            Raise(control, "OnMouseDown", press);
            Assert.Equal(Color.LightBlue, control.BackColor);
            Raise(control, "OnMouseUp", press);
            Assert.Equal(back, control.BackColor);

            List<bool> enabled = new List<bool>();
            control.EnabledChanged += delegate { enabled.Add(control.Enabled); };
            // The click should disable the control until ClickCompleted arrives after the link
            // opens and enables it again; both changes are awaited by pumping.
            Raise(control, "OnClick", EventArgs.Empty);
            Assert.True(Ui.PumpUntil(() => enabled.Count == 2));
            Assert.Equal(new[] { false, true }, enabled);
            // The ad then plays anew and settles as a still banner or a scrolling caption.
            Assert.True(Ui.PumpUntil(() => renderer.currentState == RenderState.Complete || renderer.currentState == RenderState.Scrolling));
        }
    }

    [Fact]
    public void Failures_ReachTheHostThroughItsEvents_WithTheirMessages()
    {
        // The server is expected to refuse this id with the message unknown app id.
        AdManager.SetAppInfo("UNKNOWN_APP", "secret", false, 100);
        string server = AdManager.ServerUrl;
        using (Form form = new Form())
        {
            AdControl control = Ui.Host(form);
            Dictionary<string, string> messages = new Dictionary<string, string>();
            control.GetAdFailed += delegate(object sender, GetAdFailEventArgs e) { messages["GetAd"] = e.Message; };
            control.ShowedLogFailed += delegate(object sender, ShowedLogFailEventArgs e) { messages["Showed"] = e.Message; };
            control.ClickedLogFailed += delegate(object sender, ClickedLogFailEventArgs e) { messages["Clicked"] = e.Message; };
            control.ConnectFailed += delegate(object sender, ConnectFailEventArgs e) { messages["Connect"] = e.Message; };
            Assert.True(Ui.PumpUntil(() => messages.ContainsKey("GetAd")));
            Assert.Equal("unknown app id", messages["GetAd"]);
            Assert.False(control.Visible);

            // Impression and click reports under this id fail too, each through its own event.
            AdContent ad = new AdContent();
            ad.SlotId = "none";
            Assert.False(ad.RegisterImpression());
            Assert.False(ad.ReportClick());
            Assert.Equal("unknown app id", messages["Showed"]);
            Assert.Equal("unknown app id", messages["Clicked"]);

            AdManager.ServerUrl = "http://127.0.0.1:1";
            try
            {
                Assert.True(Ui.PumpUntil(() => messages.ContainsKey("Connect")));
            }
            finally
            {
                AdManager.ServerUrl = server;
            }
        }
    }

    [Fact]
    public void DisposedDuringARequest_EndsQuietly_AndHearsTheManagerNoMore()
    {
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 100);
        string server = AdManager.ServerUrl;
        bool heard = false;
        // Each request is answered after one second, so the first one is still waiting when the
        // form closes.
        using (Ui.Serve(1000, "Network=slow"))
        {
            AdManager.ServerUrl = Ui.ServedUrl;
            try
            {
                using (Form form = new Form())
                {
                    AdControl control = Ui.Host(form);
                    control.ConnectFailed += delegate { heard = true; };
                    // The form closes while the first pass waits on the slow answer.
                    Ui.PumpUntil(() => false, 500);
                }
                // The slow answer arrives after disposal and must raise nothing.
                Ui.PumpUntil(() => false, 1500);
                AdManager.ServerUrl = "http://127.0.0.1:1";
                // This report raises AdManager.ConnectFailed; heard stays false only if the
                // disposed control no longer forwards it.
                Assert.False(new AdContent().RegisterImpression());
                Assert.False(heard);
            }
            finally
            {
                AdManager.ServerUrl = server;
            }
        }
    }
}
