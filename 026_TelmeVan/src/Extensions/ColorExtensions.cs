/*
 * Multiplies each channel by the shade's matching channel over 255 and truncates, so red 200 under
 * a shade red of 128 gives 100.
 */
using System.Drawing;

namespace TelmeVan.Extensions
{
    public static class ColorExtensions
    {
        public static Color Blend(this Color color, Color shade)
        {
            byte r = (byte)(color.R * (shade.R / 255f));
            byte g = (byte)(color.G * (shade.G / 255f));
            byte b = (byte)(color.B * (shade.B / 255f));
            // The source alpha is dropped, so the result is opaque.
            return Color.FromArgb(r, g, b);
        }
    }
}
