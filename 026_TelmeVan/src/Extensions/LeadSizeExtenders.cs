/*
 * Converts a LeadSize to a System.Drawing Size or SizeF, copying width and height unchanged.
 */
using System.Drawing;
using Leadtools;

namespace TelmeVan.Extensions
{
    public static class LeadSizeExtenders
    {
        public static Size ConvertSize(this LeadSize leadSize)
        {
            return new Size(leadSize.Width, leadSize.Height);

        }

        public static SizeF ConvertSizeF(this LeadSize leadSize)
        {
            return new SizeF(leadSize.Width, leadSize.Height);
        }
    }
}
