/*
 * Input wiring type codes 0 to 3, stored as short.
 */
namespace TelmeVan.Access.Common;

public enum InputType : short
{
    NormallyClosed = 0,
    NormallyOpen = 1,
    Standard_1KNormal_2KActive = 2,
    Standard_2KNormal_1KActive = 3
}
