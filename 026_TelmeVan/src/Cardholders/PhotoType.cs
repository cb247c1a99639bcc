/*
 * Distinguishes a full image from its thumbnail, stored as 0 and 1.
 */
namespace TelmeVan.Cardholders
{
    public enum PhotoType
    {
        Image = 0,
        Thumbnail = 1,
    }
}
