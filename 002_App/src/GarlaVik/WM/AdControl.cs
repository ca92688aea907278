/*
 * A Windows Forms control that shows ads fetched by AdManager and drawn by an AdOverlayRenderer.
 * The constructor creates the window handle and starts a background thread. On each pass, at
 * AdManager's refresh interval, that thread checks the control's size, hooks its form's activation
 * events, and, when the form is active and no click is pending, requests an ad and hands it to the
 * renderer. All reads and changes of UI state from that thread go through Invoke onto the
 * control's thread. AdManager's static failure events come back out as this control's own events.
 * A counted click disables the control until AdManager reports ClickCompleted.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using AdModel;
using AdOverlay;
using GarlaVik.WM.Net;

namespace GarlaVik.WM
{
    /// <summary>
    /// 用于Windows Mobile 平台的广告控件
    /// </summary>
    public class AdControl : System.Windows.Forms.Control
    {
        /// <summary>
        /// Created once in StartAdService. The loop sets its adContent and currentState, and
        /// OnPaint draws its displayImage.
        /// </summary>
        private AdOverlayRenderer renderer;
        private Font largeFont;
        private VisibilityHandler visibilityHandler;
        /// <summary>
        /// Kept as fields so that HookFormEvents removes and adds the same delegate instances.
        /// </summary>
        private EventHandler deactivateHandler;
        private EventHandler activatedHandler;
        /// <summary>
        /// Delegates built on first use and reused by each Invoke from the worker thread.
        /// </summary>
        private RefreshHandler widthRefresher;
        private RefreshHandler heightRefresher;
        private RefreshHandler textHeightRefresher;
        private Font textFont;
        private ActivationSetupHandler activationSetup;

        private IContainer components = null;
        /// <summary>
        /// Read by the worker loops on each pass. StartAdService sets it before the thread starts,
        /// and Dispose clears it.
        /// </summary>
        private bool running = false;
        private AdContent currentAd = null;
        /// <summary>
        /// True from a counted click until ClickCompleted. While it is set, the loop skips requests
        /// but still sleeps.
        /// </summary>
        private bool clickPending = false;
        /// <summary>
        /// Written by the top-level form's Activated and Deactivate handlers. Ads are requested
        /// only while it is true.
        /// </summary>
        private bool formActive = false;
        /// <summary>
        /// Lets the control be hidden once, before the first ad arrives.
        /// </summary>
        private bool firstRun = true;
        /// <summary>
        /// Forms whose events are already hooked, so a form is hooked at most once, even after the
        /// control moves to another form.
        /// </summary>
        private List<Form> hookedForms = new List<Form>();
        /// <summary>
        /// These three caches are written on the UI thread by the Update methods and read by the
        /// worker after Invoke returns.
        /// </summary>
        private int cachedWidth = 0;
        private int cachedHeight = 0;
        private float textHeight = 0f;
        /// <summary>
        /// The back colour in place before a press. MouseUp restores it.
        /// </summary>
        private Color savedBackColor = Color.Gray;

        public event EventHandler<GetAdFailEventArgs> GetAdFailed;
        public event EventHandler<ClickedLogFailEventArgs> ClickedLogFailed;
        public event EventHandler<ShowedLogFailEventArgs> ShowedLogFailed;
        public event EventHandler<ConnectFailEventArgs> ConnectFailed;
        /// <summary>
        /// Hides the base event. It is raised only by ApplyVisibility, and only when the visibility
        /// actually changes.
        /// </summary>
        public new event EventHandler VisibleChanged;

        public AdControl()
        {
            InitializeComponent();
            largeFont = new Font(Font.Name, 18f, FontStyle.Regular);
            // Also updated by the Font setter. UpdateTextHeight measures text with it.
            textFont = Font;
            // The window is made on the constructing thread, so the worker's Invoke reaches it.
            CreateHandle();
            StartAdService();
        }

        /// <summary>
        /// Clearing both running flags ends the ad loop and the renderer after their current sleep
        /// or pass. The thread is a background thread, so it does not keep the process alive.
        /// The handlers on AdManager's static events go, so the manager no longer holds the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            // A new delegate on the same target and method compares equal, so these lines remove
            // the handlers that StartAdService added.
            AdManager.ClickCompleted -= new EventHandler(OnAdClickCompleted);
            AdManager.ConnectFailed -= new EventHandler<ConnectFailEventArgs>(OnConnectFailed);
            AdManager.GetAdFailed -= new EventHandler<GetAdFailEventArgs>(OnGetAdFailed);
            AdManager.ShowedLogFailed -= new EventHandler<ShowedLogFailEventArgs>(OnShowedLogFailed);
            AdManager.ClickedLogFailed -= new EventHandler<ClickedLogFailEventArgs>(OnClickedLogFailed);
            largeFont.Dispose();
            running = false;
            // Stops the renderer, in addition to the ad loop.
            renderer.isRunning = false;
            base.Dispose(disposing);
        }

        /// <summary>
        /// Setting Font goes through the override, so textFont follows it. The default size is
        /// 213x39.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            Font = new Font(StringResources.GetString(5074), 10f, FontStyle.Regular);
            Size = new Size(213, 39);
            Click += new EventHandler(AdControl_Click);
            MouseDown += new MouseEventHandler(AdControl_MouseDown);
            MouseUp += new MouseEventHandler(AdControl_MouseUp);
            ResumeLayout(false);
        }

        private void StartAdService()
        {
            if (renderer == null)
            {
                renderer = new AdOverlayRenderer(this);
            }
            // These are static events, so each control instance adds its own handlers, and Dispose
            // removes them.
            AdManager.ClickCompleted += new EventHandler(OnAdClickCompleted);
            AdManager.ConnectFailed += new EventHandler<ConnectFailEventArgs>(OnConnectFailed);
            AdManager.GetAdFailed += new EventHandler<GetAdFailEventArgs>(OnGetAdFailed);
            AdManager.ShowedLogFailed += new EventHandler<ShowedLogFailEventArgs>(OnShowedLogFailed);
            AdManager.ClickedLogFailed += new EventHandler<ClickedLogFailEventArgs>(OnClickedLogFailed);
            formActive = true;
            Thread worker = new Thread(new ThreadStart(RunAdService));
            worker.IsBackground = true;
            // Set before Start, so the worker's first check of running sees true.
            running = true;
            worker.Start();
        }

        /// <summary>
        /// Re-raises AdManager's event with this control as sender. The three handlers below follow
        /// the same pattern.
        /// </summary>
        private void OnGetAdFailed(object sender, GetAdFailEventArgs e)
        {
            if (GetAdFailed != null)
            {
                GetAdFailed(this, e);
            }
        }

        private void OnConnectFailed(object sender, ConnectFailEventArgs e)
        {
            if (ConnectFailed != null)
            {
                ConnectFailed(this, e);
            }
        }

        private void OnShowedLogFailed(object sender, ShowedLogFailEventArgs e)
        {
            if (ShowedLogFailed != null)
            {
                ShowedLogFailed(this, e);
            }
        }

        private void OnClickedLogFailed(object sender, ClickedLogFailEventArgs e)
        {
            if (ClickedLogFailed != null)
            {
                ClickedLogFailed(this, e);
            }
        }

        /// <summary>
        /// Ends a pending click. The loop resumes requests, the renderer restarts from Start, and
        /// input is accepted again.
        /// </summary>
        private void OnAdClickCompleted(object sender, EventArgs e)
        {
            clickPending = false;
            renderer.currentState = RenderState.Start;
            Enabled = true;
        }

        /// <summary>
        /// A host that closes takes the control's window with it, and the Invoke of a pass under
        /// way then throws, under Mono wrapped when the call failed on the control's thread: that
        /// pass ends there, and the loop goes on until Dispose stops it.
        /// </summary>
        private void RunAdService()
        {
            while (running)
            {
                try
                {
                    RunAdLoop();
                }
                catch (Exception e) when (e is InvalidOperationException || e.InnerException is InvalidOperationException)
                {
                    // Waits one interval before restarting the loop, so repeated failures do not
                    // spin.
                    Thread.Sleep(AdManager.GetRefreshInterval());
                }
            }
        }

        private void RunAdLoop()
        {
            while (running)
            {
                // On the first pass with no ad, the control is hidden so that no empty banner
                // shows before the first success.
                if (currentAd == null && firstRun)
                {
                    SetAdVisible(false);
                    firstRun = false;
                }

                if (!clickPending)
                {
                    if (IsSizeSufficient())
                    {
                        // EnsureFormEvents is evaluated first, so the form is hooked even while
                        // inactive. It yields false when the control has no top-level Form yet,
                        // and then no request is made.
                        if (EnsureFormEvents() && formActive)
                        {
                            AdContent ad = null;
                            AdRequestResult result = AdManager.RequestAd(ref ad);
                            switch (result)
                            {
                                // The empty catch keeps an exception thrown by a subscriber from
                                // leaving RunAdLoop. Results other than these two cases change
                                // nothing.
                                case AdRequestResult.ConnectFailed:
                                    try
                                    {
                                        if (ConnectFailed != null)
                                        {
                                            ConnectFailEventArgs args = new ConnectFailEventArgs();
                                            args.SetMessage(StringResources.GetString(5090));
                                            ConnectFailed(this, args);
                                        }
                                    }
                                    catch
                                    {
                                    }
                                    break;
                                case AdRequestResult.Success:
                                    // A success with a null ad keeps the previous ad. If there has
                                    // never been one, nothing is shown.
                                    if (ad != null)
                                    {
                                        currentAd = ad;
                                    }
                                    if (currentAd != null)
                                    {
                                        SetAdVisible(true);
                                        renderer.adContent = currentAd;
                                        renderer.currentState = RenderState.Start;
                                        // Runs on every successful pass that has an ad, so each
                                        // refresh counts one impression.
                                        currentAd.RegisterImpression();
                                    }
                                    break;
                            }
                        }
                    }
                    else
                    {
                        // Too small to show text, so the control is hidden until the size
                        // suffices.
                        SetAdVisible(false);
                    }
                }

                Thread.Sleep(AdManager.GetRefreshInterval());
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // With a renderer but no image yet, nothing is drawn. Base painting runs only when
            // there is no renderer.
            if (renderer != null)
            {
                if (renderer.displayImage != null)
                {
                    e.Graphics.DrawImage(renderer.displayImage, 0, 0);
                }
            }
            else
            {
                base.OnPaint(e);
            }
        }

        private bool IsSizeSufficient()
        {
            int width = GetControlWidth();
            int height = GetControlHeight();
            Rectangle screen = Screen.PrimaryScreen.Bounds;
            // The width must be at least half the screen width: on a 240-pixel screen that is 120
            // or more, which the default 213 meets.
            if (width < screen.Width / 2)
            {
                return false;
            }
            // The text height plus padding on both sides must fit. With text of 13 and padding of
            // 4, the height must be at least 21.
            if (GetTextHeight() + renderer.Padding * 2 > height)
            {
                return false;
            }
            return true;
        }

        private bool EnsureFormEvents()
        {
            if (activatedHandler == null)
            {
                activatedHandler = new EventHandler(Form_Activated);
            }
            if (deactivateHandler == null)
            {
                deactivateHandler = new EventHandler(Form_Deactivate);
            }
            return SetupFormActivation();
        }

        private void ApplyVisibility(bool visible)
        {
            if (Visible != visible)
            {
                Visible = visible;
                if (VisibleChanged != null)
                {
                    VisibleChanged(this, new EventArgs());
                }
            }
        }

        /// <summary>
        /// Called from the worker thread, so the change is marshalled onto the control's thread.
        /// Invoke blocks until it is done.
        /// </summary>
        private void SetAdVisible(bool visible)
        {
            if (visibilityHandler == null)
            {
                visibilityHandler = new VisibilityHandler(ApplyVisibility);
            }
            if (InvokeRequired)
            {
                Invoke(visibilityHandler, new object[] { visible });
            }
            else
            {
                ApplyVisibility(visible);
            }
        }

        private void Form_Deactivate(object sender, EventArgs e)
        {
            Form topForm = TopLevelControl as Form;
            Form senderForm = sender as Form;
            // Only events from the form that currently holds the control change formActive. Events
            // from other hooked forms are ignored.
            if (topForm != null && senderForm != null && topForm == senderForm)
            {
                formActive = false;
            }
        }

        private void Form_Activated(object sender, EventArgs e)
        {
            Form topForm = TopLevelControl as Form;
            Form senderForm = sender as Form;
            if (topForm != null && senderForm != null && topForm == senderForm)
            {
                formActive = true;
            }
        }

        private void UpdateWidth()
        {
            cachedWidth = Width;
        }

        private void UpdateHeight()
        {
            cachedHeight = Height;
        }

        /// <summary>
        /// Invoke runs UpdateWidth on the UI thread and waits, so cachedWidth is current when it is
        /// returned. GetControlHeight and GetTextHeight work the same way.
        /// </summary>
        private int GetControlWidth()
        {
            if (widthRefresher == null)
            {
                widthRefresher = new RefreshHandler(UpdateWidth);
            }
            if (InvokeRequired)
            {
                Invoke(widthRefresher);
            }
            else
            {
                UpdateWidth();
            }
            return cachedWidth;
        }

        private int GetControlHeight()
        {
            if (heightRefresher == null)
            {
                heightRefresher = new RefreshHandler(UpdateHeight);
            }
            if (InvokeRequired)
            {
                Invoke(heightRefresher);
            }
            else
            {
                UpdateHeight();
            }
            return cachedHeight;
        }

        private void UpdateTextHeight()
        {
            // Measures a resource string in textFont. When largeFont is null, textHeight keeps its
            // previous value.
            using (Graphics g = CreateGraphics())
            {
                if (largeFont != null)
                {
                    textHeight = g.MeasureString(StringResources.GetString(5106), textFont).Height;
                }
            }
        }

        private float GetTextHeight()
        {
            if (textHeightRefresher == null)
            {
                textHeightRefresher = new RefreshHandler(UpdateTextHeight);
            }
            if (InvokeRequired)
            {
                Invoke(textHeightRefresher);
            }
            else
            {
                UpdateTextHeight();
            }
            return textHeight;
        }

        /// <summary>
        /// Returns false when the control is not yet on a Form, which stops requests. A form
        /// already in hookedForms returns true without rehooking.
        /// </summary>
        private bool HookFormEvents()
        {
            Form form = TopLevelControl as Form;
            if (form == null)
            {
                return false;
            }
            if (hookedForms.Contains(form))
            {
                return true;
            }
            // Removing before adding leaves a single subscription for each handler on this form.
            form.Activated -= activatedHandler;
            form.Activated += activatedHandler;
            form.Deactivate -= deactivateHandler;
            form.Deactivate += deactivateHandler;
            hookedForms.Add(form);
            return true;
        }

        private bool SetupFormActivation()
        {
            if (activationSetup == null)
            {
                activationSetup = new ActivationSetupHandler(HookFormEvents);
            }
            if (InvokeRequired)
            {
                // The object that Invoke returns is the bool from HookFormEvents.
                return (bool)Invoke(activationSetup);
            }
            return HookFormEvents();
        }

        private Control GetSelf()
        {
            return this;
        }

        /// <summary>
        /// Returns the control itself, fetched through the UI thread when called from another
        /// thread.
        /// </summary>
        private Control GetControl()
        {
            if (InvokeRequired)
            {
                return (Control)Invoke(new ControlGetterHandler(GetSelf));
            }
            return GetSelf();
        }

        private void AdControl_MouseDown(object sender, MouseEventArgs e)
        {
            // Highlights the control while it is pressed. MouseUp restores the saved colour.
            savedBackColor = BackColor;
            BackColor = Color.LightBlue;
            renderer.RefreshAd();
            Invalidate();
        }

        private void AdControl_MouseUp(object sender, MouseEventArgs e)
        {
            BackColor = savedBackColor;
            renderer.RedrawAd();
            Invalidate();
        }

        private void AdControl_Click(object sender, EventArgs e)
        {
            // A click counts only when the click report returns true. The control then stays
            // disabled until AdManager raises ClickCompleted.
            if (currentAd != null && currentAd.ReportClick())
            {
                Enabled = false;
                clickPending = true;
                // The renderer stays in Loading until OnAdClickCompleted sets Start.
                renderer.currentState = RenderState.Loading;
            }
        }

        /// <summary>
        /// The setter keeps textFont in step, so text measurement follows font changes.
        /// </summary>
        public override Font Font
        {
            get { return base.Font; }
            set
            {
                base.Font = value;
                textFont = value;
            }
        }

        /// <summary>
        /// Signatures used to pass these calls to Invoke.
        /// </summary>
        private delegate Control ControlGetterHandler();
        private delegate void VisibilityHandler(bool visible);
        private delegate void RefreshHandler();
        private delegate bool ActivationSetupHandler();
    }
}
