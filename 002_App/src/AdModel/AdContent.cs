/*
 * Holds one ad's text, links and images, and reports its impressions and clicks to AdManager.
 * Images are fetched over HTTP on first request and cached in fields, so later calls return the
 * same object without network traffic. The Set methods can fill those caches directly with copies.
 * The primary image exists only for ads whose caption is empty, and PrimaryImageWidth and
 * PrimaryImageHeight go through LoadPrimaryImage so they share its cache. Once an impression
 * report succeeds it is not sent again, while every click call is sent.
 */
using System;

using System.Drawing;

namespace AdModel
{
    internal class AdContent
    {
        ////////////////////////////////////////////////////////////////////////
        #region 成员变量的定义
        private string headline = string.Empty;
        private string caption = string.Empty;
        private string label = string.Empty;
        private string imageUrl = string.Empty;
        private string fallbackImageUrl = string.Empty;
        private string linkUrl = string.Empty;

        /// <summary>
        /// Caches for the downloaded or supplied images; null means not loaded yet, so a load is
        /// tried on the next call.
        /// </summary>
        private System.Drawing.Image primaryImage = null;
        private System.Drawing.Image fallbackImage = null;
        private string slotId = string.Empty;
        /// <summary>
        /// Set only after AdManager accepts an impression and never cleared, so later
        /// RegisterImpression calls skip the report.
        /// </summary>
        private bool impressionRegistered = false;
        #endregion
        ////////////////////////////////////////////////////////////////////////
        #region 属性定义
        internal string SlotId
        {
            get
            {
                return slotId;
            }
            set
            {
                slotId = value;
            }
        }

        public string Headline
        {
            get
            {
                return headline;
            }
            internal set
            {
                headline = value;
            }
        }

        public string Caption
        {
            get
            {
                return caption;
            }
            internal set
            {
                caption = value;
            }
        }

        /// <summary>
        /// Only null and the exact empty string count as empty; a caption of a single space is not
        /// empty, so such an ad gets no primary image.
        /// </summary>
        public bool IsCaptionEmpty()
        {
            if (caption == null)
            {
                return true;
            }
            if (caption == string.Empty)
            {
                return true;
            }
            return false;
        }

        internal string Label
        {
            get
            {
                return label;
            }
            set
            {
                label = value;
            }
        }

        internal string ImageUrl
        {
            get
            {
                return imageUrl;
            }
            set
            {
                imageUrl = value;
            }
        }

        internal string FallbackImageUrl
        {
            get
            {
                return fallbackImageUrl;
            }
            set
            {
                fallbackImageUrl = value;
            }
        }

        public string LinkUrl
        {
            get
            {
                return linkUrl;
            }
            internal set
            {
                linkUrl = value;
            }
        }

        public int PrimaryImageWidth
        {
            get
            {
                // The first call may download the image and the second returns the cached one;
                // gives 0 when the ad has a caption or the download fails.
                if (LoadPrimaryImage() != null)
                {
                    return LoadPrimaryImage().Width;
                }
                return 0;
            }
        }
        public int PrimaryImageHeight
        {
            get
            {
                if (LoadPrimaryImage() != null)
                {
                    return LoadPrimaryImage().Height;
                }
                return 0;
            }
        }

        /// <summary>
        /// Returns null for an ad with caption text, which never gets a primary image.
        /// </summary>
        public System.Drawing.Image LoadPrimaryImage()
        {
            if (!IsCaptionEmpty())
            {
                return null;
            }

            // Cached result from an earlier download or from SetPrimaryImage.
            if (primaryImage != null)
            {
                return primaryImage;
            }

            try
            {
                // A URL that does not yield an HTTP request leaves request null, and the
                // still-null cache is returned.
                System.Net.HttpWebRequest request = System.Net.WebRequest.Create(
                    imageUrl) as System.Net.HttpWebRequest;
                if (request != null)
                {
                    // The response is closed whatever it holds, so its connection is freed.
                    using (System.Net.HttpWebResponse response =
                        request.GetResponse() as System.Net.HttpWebResponse)
                    if (response != null)
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            // A response without a positive length leaves the cache null, so the
                            // next call sends a new request.
                            if (response.ContentLength > 0)
                            {
                                using (System.IO.Stream stream =
                                    response.GetResponseStream())
                                {
                                    primaryImage = new System.Drawing.Bitmap(stream);
                                }
                            }
                        }
                    }
                }

                return primaryImage;
            }
            catch
            {
                // Any failure, from a bad URL to undecodable image data, yields null rather than
                // an exception.
                return null;
            }
        }

        internal void SetFallbackImage(System.Drawing.Image image)
        {
            if (image != null)
            {
                // Stores a new Bitmap copied from the image, so the cache does not depend on the
                // caller's object; a null argument keeps the current cache.
                fallbackImage = new System.Drawing.Bitmap(image);
            }
        }
        internal void SetPrimaryImage(System.Drawing.Image image)
        {
            if (image != null)
            {
                primaryImage = new System.Drawing.Bitmap(image);
            }
        }

        public System.Drawing.Image LoadFallbackImage()
        {
            if (fallbackImage != null)
            {
                return fallbackImage;
            }

            // With no fallback URL there is nothing to fetch, so no request is made.
            if (fallbackImageUrl == null)
            {
                return null;
            }
            if (fallbackImageUrl == string.Empty)
            {
                return null;
            }

            try
            {
                // Unlike the primary image, the string is parsed into a Uri first; a failure to
                // parse or to create a request ends in the catch below.
                System.Uri uri = new System.Uri(FallbackImageUrl,
                    UriKind.RelativeOrAbsolute);

                System.Net.HttpWebRequest request = System.Net.WebRequest
                    .Create(uri) as System.Net.HttpWebRequest;
                if (request != null)
                {
                    // The response is closed whatever it holds, so its connection is freed.
                    using (System.Net.HttpWebResponse response =
                        request.GetResponse() as System.Net.HttpWebResponse)
                    if (response != null)
                    {
                        if (response.StatusCode == System.Net.HttpStatusCode.OK)
                        {
                            if (response.ContentLength > 0)
                            {
                                using (System.IO.Stream stream =
                                    response.GetResponseStream())
                                {
                                    fallbackImage = new System.Drawing.Bitmap(stream);
                                }
                            }
                        }
                    }
                }
                return fallbackImage;
            }
            catch
            {
                return null;
            }
        }
        #endregion
        ////////////////////////////////////////////////////////////////////////
        #region 公共方法定义
        public bool RegisterImpression()
        {
            // Already counted: returns true without contacting AdManager again.
            if (impressionRegistered)
            {
                return true;
            }
            try
            {
                if (GarlaVik.WM.Net.AdManager.ReportImpression(this))
                {
                    impressionRegistered = true;
                    return true;
                }
                // A refused or failed report leaves the flag unset, so a later call tries again.
                return false;
            }
            catch
            {
                return false;
            }
        }

        public bool ReportClick()
        {
            try
            {
                // No flag here: each call sends a report, and an exception becomes false.
                return GarlaVik.WM.Net.AdManager.ReportClick(this);
            }
            catch
            {
                return false;
            }
        }
        #endregion
    }
}
