/*
 * Card format kind stored as a short: none, Wiegand or ABA magstripe.
 */
namespace TelmeVan.Access.Common;

public enum CardFormats : short
{
    NoFormat = 0,
    Wiegand = 1,
    ABAMagstripe = 2
}
