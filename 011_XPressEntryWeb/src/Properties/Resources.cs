using System.Drawing;

namespace XPressEntryWeb.My.Resources
{
    // The splash image, embedded from Resources/xpe.png (a blank placeholder).
    internal static class Resources
    {
        internal static Bitmap xpe =>
            new Bitmap(typeof(Resources).Assembly.GetManifestResourceStream("XPressEntryWeb.Resources.xpe.png"));
    }
}
