/*
 * Read-only contract for objects that supply a short caption string.
 */
namespace TelmeVan.ObjectItems
{
    public interface IShortCaption_get
    {
        string ShortCaption { get; }
    }
}
