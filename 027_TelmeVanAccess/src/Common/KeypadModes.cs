/*
 * Keypad mode codes 0 to 5, stored as short.
 */
namespace TelmeVan.Access.Common;

public enum KeypadModes : short
{
    None = 0,
    MR20_Tamper = 1,
    HID = 2,
    Motorola = 3,
    MR20_NoTamper = 4,
    OEM_Format = 5
}
