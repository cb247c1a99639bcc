/*
 * LED table selectors numbered 1 to 3. default(LEDTableIndex) is 0, which names no member.
 */
namespace TelmeVan.Access.Common;

public enum LEDTableIndex : short
{
    LEDTableOne = 1,
    LEDTableTwo = 2,
    LEDTableThree = 3
}
