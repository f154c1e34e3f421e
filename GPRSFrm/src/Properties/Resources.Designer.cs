namespace GPRSFrm.Properties {
    using System.Drawing;
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// Strongly typed access to the images in Resources.resx.
    /// </summary>
    internal class Resources {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager {
            get {
                if (resourceMan == null) {
                    resourceMan = new ResourceManager("GPRSFrm.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static CultureInfo Culture { get; set; }

        private static Bitmap GetBitmap(string name) {
            return (Bitmap)ResourceManager.GetObject(name, Culture);
        }

        internal static Bitmap SystemSetting_On { get { return GetBitmap("SystemSetting_On"); } }
        internal static Bitmap SystemSetting_Off { get { return GetBitmap("SystemSetting_Off"); } }
        internal static Bitmap 广告选中 { get { return GetBitmap("广告选中"); } }
        internal static Bitmap 广告未选中 { get { return GetBitmap("广告未选中"); } }
        internal static Bitmap 横阴影 { get { return GetBitmap("横阴影"); } }
        internal static Bitmap 竖阴影 { get { return GetBitmap("竖阴影"); } }
        internal static Bitmap 右边框 { get { return GetBitmap("右边框"); } }
        internal static Bitmap 图标投影 { get { return GetBitmap("图标投影"); } }
    }
}
