/*
 * Tests how GprsFrm shows a seller and its products, both at start-up from a JSON file named
 * "seller" in the base directory and from InitAd called on another thread. Each cache test deletes
 * the file in finally, so later forms start without it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GPRSFrm;
using Newtonsoft.Json;
using Xunit;

namespace GPRS.Tests
{
    public class PromotionTests
    {
        static readonly string cache = AppDomain.CurrentDomain.BaseDirectory + "seller";

        static Control Field(GprsFrm form, string name)
        {
            return (Control)typeof(GprsFrm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        static SellerInfo Seller()
        {
            // A 4×4 PNG serves as the logo and the first product's image; the second product has
            // no picture bytes.
            MemoryStream png = new MemoryStream();
            new Bitmap(4, 4).Save(png, ImageFormat.Png);
            return new SellerInfo
            {
                SellerName = "经销商",
                FileStream = png.ToArray(),
                Products = new List<ProductResult>
                {
                    new ProductResult { ProductName = "记录仪", Introduce = "四通道", Linkage = "http://ads.example/1", FileStream = png.ToArray() },
                    new ProductResult { ProductName = "水位计", Introduce = "三档", Linkage = "http://ads.example/2" }
                }
            };
        }

        [Fact]
        public void CachedSellerIsShownAtStart()
        {
            File.WriteAllText(cache, JsonConvert.SerializeObject(Seller()));
            try
            {
                using (GprsFrm form = new GprsFrm())
                {
                    Control panel = Field(form, "pl_ad");
                    // There is one uc_Productinfo per product, and the default label is hidden and
                    // removed from the panel.
                    Assert.Equal(2, panel.Controls.OfType<uc_Productinfo>().Count());
                    Assert.False(Field(form, "lbl_Default").Visible);
                    Assert.False(panel.Controls.Contains(Field(form, "lbl_Default")));
                }
            }
            finally
            {
                File.Delete(cache);
            }
        }

        [Fact]
        public void SellerFetchedOnAPoolThreadIsShownThroughTheFormThread()
        {
            // With this flag on, touching a control from any thread other than its creator throws
            // InvalidOperationException. The test therefore fails unless InitAd moves its control
            // work onto the form thread. Because the flag is process-wide, finally turns it back
            // off.
            Control.CheckForIllegalCrossThreadCalls = true;
            try
            {
                using (GprsFrm form = new GprsFrm())
                {
                    form.Show();
                    Exception error = null;
                    Thread fetch = new Thread(() =>
                    {
                        try { form.InitAd(Seller()); }
                        catch (Exception e) { error = e; }
                    });
                    fetch.Start();
                    // Messages are pumped while the worker runs, so any Invoke it makes to the
                    // form thread can complete. Blocking on Join here would leave such a call
                    // waiting.
                    while (fetch.IsAlive)
                        Application.DoEvents();
                    Assert.Null(error);
                    Assert.NotNull(((PictureBox)Field(form, "pb_title")).Image);
                    Assert.Equal(2, Field(form, "pl_ad").Controls.OfType<uc_Productinfo>().Count());
                }
            }
            finally
            {
                Control.CheckForIllegalCrossThreadCalls = false;
            }
        }

        [Theory]
        [InlineData("  \n")]
        [InlineData("null")]
        public void BlankOrNullCacheIsSkipped(string content)
        {
            // Whitespace and the JSON literal null both yield no seller, so no product controls
            // are added and the default label stays in the panel.
            File.WriteAllText(cache, content);
            try
            {
                using (GprsFrm form = new GprsFrm())
                {
                    Control panel = Field(form, "pl_ad");
                    Assert.Empty(panel.Controls.OfType<uc_Productinfo>());
                    Assert.True(panel.Controls.Contains(Field(form, "lbl_Default")));
                }
            }
            finally
            {
                File.Delete(cache);
            }
        }
    }
}
