namespace LanteNo.Properties
{
    /// <summary>
    /// Strongly typed access to Properties/Resources.resx (as Visual Studio generates it).
    /// </summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("LanteNo.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        internal static System.Drawing.Icon lanteno1 => (System.Drawing.Icon)ResourceManager.GetObject("lanteno1", Culture);
        internal static System.Drawing.Bitmap zip_icon => (System.Drawing.Bitmap)ResourceManager.GetObject("zip_icon", Culture);
        internal static System.Drawing.Bitmap delete_20 => (System.Drawing.Bitmap)ResourceManager.GetObject("delete_20", Culture);
        internal static System.Drawing.Bitmap folder => (System.Drawing.Bitmap)ResourceManager.GetObject("folder", Culture);
        internal static System.Drawing.Bitmap certificate_icon => (System.Drawing.Bitmap)ResourceManager.GetObject("certificate_icon", Culture);
        internal static System.Drawing.Bitmap shield => (System.Drawing.Bitmap)ResourceManager.GetObject("shield", Culture);
        internal static System.Drawing.Bitmap computer => (System.Drawing.Bitmap)ResourceManager.GetObject("computer", Culture);
    }
}
