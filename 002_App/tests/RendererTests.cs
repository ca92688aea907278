/*
 * Tests AdOverlayRenderer on a control of a shown form, setting its internal ad, state and running
 * flag directly and pumping messages while its loop draws. The transition renderers are tested
 * apart: each draws one step of ten onto a transparent bitmap, and counting the pixels with any
 * alpha shows how much of the banner that step reveals.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using AdModel;
using AdOverlay;
using App.Rendering;
using Xunit;

public class RendererTests
{
    /// <summary>
    /// Two opaque colours far apart, so a single pixel tells whether the banner or the icon was
    /// drawn.
    /// </summary>
    static readonly Color Banner = Color.FromArgb(255, 200, 0, 0);
    static readonly Color Icon = Color.FromArgb(255, 0, 160, 0);

    static Bitmap Solid(int width, int height, Color color)
    {
        Bitmap bitmap = new Bitmap(width, height);
        using (Graphics g = Graphics.FromImage(bitmap))
        {
            g.Clear(color);
        }
        return bitmap;
    }

    /// <summary>
    /// A renderer over a 240 by 48 control on the shown form.
    /// </summary>
    static AdOverlayRenderer Renderer(Form form)
    {
        // The form is shown before the renderer is made, so the host already has its window.
        Control host = new Control();
        host.Size = new Size(240, 48);
        form.Controls.Add(host);
        form.Show();
        return new AdOverlayRenderer(host);
    }

    /// <summary>
    /// Plays a new ad on a renderer and waits until the transition ends.
    /// </summary>
    static RenderState Play(AdContent ad, Action<AdOverlayRenderer> check)
    {
        using (Form form = new Form())
        {
            AdOverlayRenderer renderer = Renderer(form);
            renderer.adContent = ad;
            renderer.currentState = RenderState.Start;
            Assert.True(Ui.PumpUntil(() => renderer.currentState != RenderState.Start));
            // Lets the first still or scrolling frame be drawn, then the renderer stop drawing.
            Ui.PumpUntil(() => false, 400);
            // Stopping the loop leaves the last frame in displayImage for the check.
            renderer.isRunning = false;
            Ui.PumpUntil(() => false, 300);
            check(renderer);
            return renderer.currentState;
        }
    }

    [Theory]
    [InlineData("", false)]
    [InlineData("短", false)]
    [InlineData("一条很长很长的广告标题，比控件宽得多，所以它要一遍又一遍地滚动着显示", true)]
    public void NewAd_PlaysATransitionThenTheStillBanner_OrScrollsACaptionTooWide(string caption, bool scrolls)
    {
        AdContent ad = new AdContent();
        ad.Caption = caption;
        // The banner fills the 240 by 48 host and the icon is a 16 pixel square.
        ad.SetPrimaryImage(Solid(240, 48, Banner));
        ad.SetFallbackImage(Solid(16, 16, Icon));
        // Empty and one character captions fit the host and end still; the long one is wider than
        // 240 pixels and scrolls.
        Assert.Equal(scrolls ? RenderState.Scrolling : RenderState.Complete, Play(ad, renderer =>
        {
            Bitmap shown = (Bitmap)renderer.displayImage;
            // An ad without caption draws its image; one with a caption, its icon in the square
            // inset by Padding.
            Assert.Equal(caption == "" ? Banner.ToArgb() : Icon.ToArgb(), shown.GetPixel(10, 10).ToArgb());
        }));
    }

    [Fact]
    public void Loading_TakesOverATransition_AnimatesUntilTheClickCompletes_AndOutlivesItsHost()
    {
        AdContent ad = new AdContent();
        ad.Caption = "短";
        AdOverlayRenderer renderer;
        using (Form form = new Form())
        {
            renderer = Renderer(form);
            renderer.adContent = ad;
            renderer.currentState = RenderState.Start;
            // The transition's first frame is kept to see Loading replace it.
            Assert.True(Ui.PumpUntil(() => renderer.displayImage != null));
            Image transition = renderer.displayImage;
            renderer.currentState = RenderState.Loading;
            Assert.True(Ui.PumpUntil(() => renderer.displayImage != transition));
            // Half a second later the state must still be Loading: nothing but a new state ends
            // it.
            Ui.PumpUntil(() => false, 500);
            Assert.Equal(RenderState.Loading, renderer.currentState);
            // Start after Loading plays the transition again and ends still, as after a completed
            // click.
            renderer.currentState = RenderState.Start;
            Assert.True(Ui.PumpUntil(() => renderer.currentState == RenderState.Complete));
            renderer.currentState = RenderState.Loading;
        }
        // The host closes while the busy mark is drawn: those frames are dropped.
        Ui.PumpUntil(() => false, 500);
        renderer.isRunning = false;

        // Each frame of the busy mark differs from the one before; the text starts right of its square.
        Bitmap[] frames = new Bitmap[2];
        for (int step = 0; step < 2; step++)
        {
            frames[step] = Solid(240, 48, Color.Gray);
            using (Graphics g = Graphics.FromImage(frames[step]))
            {
                // Padding 3 and height 48 give the text's x as 3 + 48 = 51, and a mark square of
                // side 48 - 6 = 42 at (3, 3).
                Assert.Equal(3 + 48, new TextLayout().DrawBusyMark(g, step, 3, 48));
            }
        }
        bool differs = false;
        // The loops cover exactly that square, 3 to 44 both ways; step 0 draws the quarter from 0
        // degrees and step 1 from 45, so some pixels differ.
        for (int x = 3; x < 45; x++)
            for (int y = 3; y < 45; y++)
                differs |= frames[0].GetPixel(x, y) != frames[1].GetPixel(x, y);
        Assert.True(differs);
    }

    static int Drawn(IAdEffect effect, int step, Point at, out bool atDrawn)
    {
        // A new Bitmap starts fully transparent, so any pixel with alpha was drawn by the effect.
        using (Bitmap image = Solid(100, 40, Banner))
        using (Bitmap target = new Bitmap(100, 40))
        {
            using (Graphics g = Graphics.FromImage(target))
            {
                effect.Render(step, 10, image, g);
            }
            int count = 0;
            for (int x = 0; x < 100; x++)
                for (int y = 0; y < 40; y++)
                    if (target.GetPixel(x, y).A != 0)
                        count++;
            atDrawn = target.GetPixel(at.X, at.Y).A != 0;
            return count;
        }
    }

    /// <summary>
    /// Every transition draws nothing for a step outside 0 to 9, shows one slice more at each step,
    /// and at step 1 shows the side it comes from (near) and not the other (far).
    /// </summary>
    [Theory]
    [InlineData(typeof(BottomSliceStyle.BottomSliceRenderer), 0, 0, 0, 39)]
    [InlineData(typeof(LeftSliceStyle.LeftSliceRenderer), 0, 0, 99, 0)]
    [InlineData(typeof(RightSliceStyle.RightSliceRenderer), 99, 0, 0, 0)]
    [InlineData(typeof(SlideFromBelowStyle.SlideFromBelowRenderer), 0, 39, 0, 0)]
    [InlineData(typeof(RevealFromTopStyle.RevealFromTopRenderer), 0, 0, 0, 39)]
    [InlineData(typeof(RevealFromBottomStyle.RevealFromBottomRenderer), 0, 39, 0, 0)]
    [InlineData(typeof(SlideFromLeftStyle.SlideFromLeftRenderer), 0, 0, 99, 0)]
    [InlineData(typeof(SlideFromRightStyle.SlideFromRightRenderer), 99, 0, 0, 0)]
    public void Transition_StepRules(Type type, int nearX, int nearY, int farX, int farY)
    {
        IAdEffect effect = (IAdEffect)Activator.CreateInstance(type);
        bool drawn;
        // Steps -1 and 10 lie outside 0 to 9 and must draw no pixel.
        Assert.Equal(0, Drawn(effect, -1, Point.Empty, out drawn));
        Assert.Equal(0, Drawn(effect, 10, Point.Empty, out drawn));
        // Starting below zero lets step 0 pass with any count; each later step must draw strictly
        // more.
        int previous = -1;
        for (int step = 0; step < 10; step++)
        {
            int count = Drawn(effect, step, Point.Empty, out drawn);
            Assert.True(count > previous);
            previous = count;
        }
        // At step 1 with row slices of 40 / 10 = 4, RevealFromTop shows rows 0 to 7, so (0, 0) is
        // near and (0, 39) far; SlideFromRight draws at x = 9 × 10 = 90, covering columns 90 to
        // 99.
        Drawn(effect, 1, new Point(nearX, nearY), out drawn);
        Assert.True(drawn);
        Drawn(effect, 1, new Point(farX, farY), out drawn);
        Assert.False(drawn);
    }

    [Fact]
    public void BaseBanner_StandsWholeAtEveryStepInRange()
    {
        IAdEffect effect = new BaseBannerStyle.BaseBannerRenderer();
        bool drawn;
        Assert.Equal(0, Drawn(effect, -1, Point.Empty, out drawn));
        Assert.Equal(0, Drawn(effect, 10, Point.Empty, out drawn));
        // The whole banner, 100 × 40 = 4000 pixels, is drawn at the first and last step alike.
        Assert.Equal(4000, Drawn(effect, 0, Point.Empty, out drawn));
        Assert.Equal(4000, Drawn(effect, 9, Point.Empty, out drawn));
    }
}
