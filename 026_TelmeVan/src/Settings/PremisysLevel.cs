/*
 * Four levels numbered 1 to 4; zero matches no member.
 */
namespace TelmeVan.Settings
{
    public enum PremisysLevel
    {
        Lite = 1,
        Pro = 2,
        LiteNoPrint = 3,
        ProNoPrint = 4
    }
}
