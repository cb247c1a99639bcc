// Stand-in for WpfCap's CapPlayer, the webcam player of the badge designer (a device; the library
// is not served by any registry). It is the camera capture service the view-model locator
// registers and captures nothing.
using System.Windows.Media.Imaging;
using XPressBadge.Common;

namespace WpfCap
{
    public class CapPlayer : ICamCaptureService<BitmapSource>
    {
    }
}
