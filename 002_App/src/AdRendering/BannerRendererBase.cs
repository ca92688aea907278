/*
 * Draws one ad as a banner into a Graphics, and leaves each animation step to subclasses through
 * the abstract Render. DrawBanner chooses by caption: an ad without caption shows its primary
 * image at natural size when one loads. Otherwise the ad gets a square fallback icon, the caption
 * in the title font and the network name at the bottom right. Images come through the ad's Load
 * methods, whose caches make the repeated calls here cheap after the first.
 */
using System;

using System.Drawing;

namespace AdRendering
{
    internal abstract class BannerRendererBase : App.Rendering.IAdEffect
    {
        ////////////////////////////////////////////////////////////////////////
        #region 抽象方法定义
        public abstract void Render(int step, int stepCount, System.Drawing.Image image, System.Drawing.Graphics graphics);
        #endregion
        ////////////////////////////////////////////////////////////////////////
        #region 公共方法定义
        public void DrawBanner(int margin, AdModel.AdContent ad,
            System.Drawing.Rectangle bounds, System.Drawing.Graphics graphics,
            System.Drawing.Font titleFont, System.Drawing.Font smallFont,
            System.Drawing.Brush brush)
        {
            if (ad == null)
            {
                return;
            }

            int x = margin, y = margin;

            // This branch is taken for ads without caption text.
            if (ad.IsCaptionEmpty())
            {
                if (ad.LoadPrimaryImage() != null)
                {
                    // The source rectangle covers the whole image and the unit is pixels, so it is
                    // drawn unscaled at (margin, margin).
                    graphics.DrawImage(ad.LoadPrimaryImage(), x, y,
                        new System.Drawing.Rectangle(0, 0,
                            ad.LoadPrimaryImage().Width, ad.LoadPrimaryImage().Height),
                        System.Drawing.GraphicsUnit.Pixel);
                }
                else
                {
                    // The icon is a square as tall as bounds minus top and bottom margins; with
                    // Height 50 and margin 5 it is 40 by 40 at (5, 5).
                    int textX = margin, iconSize = bounds.Height - (margin * 2);
                    if (ad.LoadFallbackImage() != null)
                    {
                        // A drawing failure is ignored, and the text still moves right as if the
                        // icon were there.
                        try
                        {
                            graphics.DrawImage(ad.LoadFallbackImage(),
                                new System.Drawing.Rectangle(textX, y, iconSize, iconSize),
                                new System.Drawing.Rectangle(0, 0,
                                    ad.LoadFallbackImage().Width, ad.LoadFallbackImage().Height),
                                System.Drawing.GraphicsUnit.Pixel);
                        }
                        catch
                        {
                        }
                        // Moving by the full height leaves two margins after the icon: text starts
                        // at 5 + 50 = 55, while the icon ends at 45.
                        textX += bounds.Height;
                    }
                    // Measured with the title font it is drawn with, so the space test below uses
                    // the caption's own height.
                    System.Drawing.SizeF captionSize = graphics.MeasureString(
                        ad.Caption, titleFont);
                    graphics.DrawString(ad.Caption, titleFont, brush, textX, y);
                    System.Drawing.SizeF tagSize = graphics.MeasureString(
                        GarlaVik.WM.Net.AdManager.NetworkName, smallFont);
                    // The tag is drawn only if the height left under the caption, less three
                    // margins, exceeds the tag's: with Height 50, margin 5, caption 16 and tag 10,
                    // 50 - 16 - 15 = 19 > 10, so it goes at y = 50 - 5 - 10 = 35, one margin from
                    // the right edge.
                    if ((bounds.Height - System.Convert.ToInt32(captionSize.Height)
                        - margin * 3) > tagSize.Height)
                    {
                        y = bounds.Height - margin;
                        y -= System.Convert.ToInt32(tagSize.Height);
                        graphics.DrawString(GarlaVik.WM.Net.AdManager.NetworkName, smallFont, brush,
                            bounds.Width - margin - tagSize.Width, y);
                    }
                }
            }
            else
            {
                int textX = margin, iconSize = bounds.Height - (margin * 2);
                if (ad.LoadFallbackImage() != null)
                {
                    try
                    {
                        graphics.DrawImage(ad.LoadFallbackImage(),
                            new System.Drawing.Rectangle(textX, y, iconSize, iconSize),
                            new System.Drawing.Rectangle(0, 0,
                                ad.LoadFallbackImage().Width, ad.LoadFallbackImage().Height),
                            System.Drawing.GraphicsUnit.Pixel);
                    }
                    catch
                    {
                    }
                    textX += bounds.Height;
                    // One margin more than the other branch, so text starts at 60 for Height 50
                    // and margin 5.
                    textX += margin;
                }
                System.Drawing.SizeF captionSize = graphics.MeasureString(ad.Caption, titleFont);
                graphics.DrawString(ad.Caption, titleFont, brush, textX, y);
                System.Drawing.SizeF tagSize = graphics.MeasureString(
                    GarlaVik.WM.Net.AdManager.NetworkName, smallFont);
                if ((bounds.Height - System.Convert.ToInt32(captionSize.Height) - margin * 3)
                    > tagSize.Height)
                {
                    y = bounds.Height - margin;
                    y -= System.Convert.ToInt32(tagSize.Height);
                    graphics.DrawString(GarlaVik.WM.Net.AdManager.NetworkName, smallFont,
                        brush, bounds.Width - margin - tagSize.Width, y);
                }
            }
        }
        #endregion
    }
}
