/*
 * Declares __LEDMode with no members, so it supplies no names.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __LEDMode
    {
    }
}
