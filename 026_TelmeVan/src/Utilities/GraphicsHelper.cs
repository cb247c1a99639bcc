namespace TelmeVan.Utilities
{
    using System;
    using System.Drawing;

    public static class GraphicsHelper
    {
        private const int ScaleIncrement = 25;

        /// <summary>
        /// Gets the DPI-based scaling factor.
        /// </summary>
        public static double GetScalingFactor()
        {
            using (var gfx = Graphics.FromHwnd(IntPtr.Zero))
            {
                // 96 DPI is 100%, and the larger axis wins. 144 DPI gives 1.5. 110 DPI gives
                // 1.1458, floored to 114, then stepped down to 100, which is 1.0.
                var scaling = Math.Max(gfx.DpiX, gfx.DpiY) / 96d;

                // Round down to nearest ScaleIncrement step, take decimal value
                return (int)Math.Floor(scaling * 100) / ScaleIncrement * ScaleIncrement / 100d;
            }
        }
    }
}
