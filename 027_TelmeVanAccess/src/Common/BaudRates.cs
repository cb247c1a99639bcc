/*
 * Serial speeds whose numeric value is the rate itself, for example 9600.
 */
namespace TelmeVan.Access.Common;

public enum BaudRates
{
    Baud24 = 2400,
    Baud96 = 9600,
    Baud192 = 19200,
    Baud384 = 38400,
    Baud1152 = 115200
}
