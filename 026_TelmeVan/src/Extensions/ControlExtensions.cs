/*
 * Returns the control's size, or 0 by 0 when Visible is false, which is also the case when a
 * parent is hidden.
 */
using System.Drawing;
using System.Windows.Forms;

namespace TelmeVan.Extensions
{
    public static class ControlExtensions
    {
        public static Size VisibleSize(this Control control)
        {
            if (!control.Visible)
                return new Size(0, 0);

            return control.Size;
        }
    }
}
