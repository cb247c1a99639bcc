/*
 * LED drive mode codes; 6 is not assigned, so OsdpReader is 7.
 */
namespace TelmeVan.Access.Common;

public enum LED_DriveModes : short
{
    None = 0,
    GenericOneWireBiColor = 1,
    Format14Reserved = 2,
    TwoWireBiColor = 3,
    Dorado2Wire = 4,
    EnableLCD = 5,
    //6 is not defined.
    OsdpReader = 7
}
