/*
 * Exercises AdManager directly against the configured server, without a control: ad requests,
 * impression and click reports, connection failures, and AdContent's image loading. Static events
 * are unsubscribed and ServerUrl restored in finally blocks, because they outlive each test.
 */
using System;
using System.Threading;
using AdModel;
using GarlaVik.WM.Net;
using Xunit;

public class AdManagerTests
{
    [Fact]
    public void RequestAd_GetsTheNextAdWithItsFields_AndItsImpressionIsAccepted()
    {
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 100);
        AdContent ad = null;
        // A ref that stays null would mean the server sent a Message line instead of an ad.
        Assert.Equal(AdRequestResult.Success, AdManager.RequestAd(ref ad));
        Assert.NotNull(ad);
        Assert.NotEqual(string.Empty, ad.SlotId);
        Assert.StartsWith(AdManager.ServerUrl, ad.LinkUrl);
        Assert.NotEqual(string.Empty, AdManager.NetworkName);
        // The impression is expected to be accepted both directly and through the ad's own
        // RegisterImpression.
        Assert.True(AdManager.ReportImpression(ad));
        Assert.True(ad.RegisterImpression());
    }

    [Fact]
    public void Click_Accepted_OpensTheLinkThenRaisesClickCompleted()
    {
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 100);
        AdContent ad = null;
        AdManager.RequestAd(ref ad);
        ManualResetEvent completed = new ManualResetEvent(false);
        // ClickCompleted is posted through a SynchronizationContext after the link opens, so the
        // test waits on an event for it instead of checking as soon as ReportClick returns.
        EventHandler handler = delegate { completed.Set(); };
        AdManager.ClickCompleted += handler;
        try
        {
            Assert.True(ad.ReportClick());
            Assert.True(completed.WaitOne(10000));
        }
        finally
        {
            AdManager.ClickCompleted -= handler;
        }
    }

    [Fact]
    public void NoServer_RequestFailsToConnect_AndReportsRaiseConnectFailedWithAMessage()
    {
        AdManager.SetAppInfo("YOUR_APP_ID", "secret", false, 100);
        AdContent ad = null;
        AdManager.RequestAd(ref ad);
        string server = AdManager.ServerUrl;
        string message = null;
        EventHandler<ConnectFailEventArgs> handler = delegate(object sender, ConnectFailEventArgs e) { message = e.Message; };
        AdManager.ConnectFailed += handler;
        AdManager.ServerUrl = "http://127.0.0.1:1";
        try
        {
            AdContent none = null;
            // A failed request returns ConnectFailed without raising ConnectFailed, so message is
            // still null here.
            Assert.Equal(AdRequestResult.ConnectFailed, AdManager.RequestAd(ref none));
            Assert.Null(none);
            Assert.Null(message);
            Assert.False(ad.RegisterImpression());
            Assert.False(string.IsNullOrEmpty(message));
            // Cleared so the click report must raise ConnectFailed on its own.
            message = null;
            Assert.False(ad.ReportClick());
            Assert.False(string.IsNullOrEmpty(message));
        }
        finally
        {
            AdManager.ServerUrl = server;
            AdManager.ConnectFailed -= handler;
        }
    }

    [Fact]
    public void PrimaryImage_IsFetchedOnceAndRetriedAfterAFailure_NeverForACaptionedAd()
    {
        AdContent ad = new AdContent();
        ad.ImageUrl = AdManager.ServerUrl + "/missing.png";
        // The missing image gives null, and the next load retries rather than keeping the failure.
        Assert.Null(ad.LoadPrimaryImage());
        ad.ImageUrl = AdManager.ServerUrl + "/banner.png";
        System.Drawing.Image image = ad.LoadPrimaryImage();
        Assert.NotNull(image);
        ad.ImageUrl = AdManager.ServerUrl + "/missing.png";
        // Once an image is loaded it is kept: the changed URL is not fetched again.
        Assert.Same(image, ad.LoadPrimaryImage());
        ad.Caption = "caption";
        Assert.Null(ad.LoadPrimaryImage());
    }

    [Fact]
    public void Images_AReplyWithoutALengthGivesNone_AndFreesItsConnection()
    {
        using (Ui.Serve(0, "no length"))
        {
            int none = 0;
            // Two connections at most are open to a server: a third load waits on any left open.
            Thread loads = new Thread(delegate()
            {
                for (int n = 0; n < 3; n++)
                {
                    AdContent ad = new AdContent();
                    ad.ImageUrl = ad.FallbackImageUrl = Ui.ServedUrl + "/banner.png";
                    // The reply carries no Content-Length, so both loads are expected to give
                    // null.
                    if (ad.LoadPrimaryImage() == null && ad.LoadFallbackImage() == null)
                        none++;
                }
            });
            loads.IsBackground = true;
            loads.Start();
            // A load that left its connection open would stall the third one, and Join would time
            // out here instead of hanging the test.
            Assert.True(loads.Join(10000));
            Assert.Equal(3, none);
        }
    }
}
