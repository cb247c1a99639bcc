/*
 * Driver protocol codes; the values skip from 1 to 14.
 */
namespace TelmeVan.Access.Common;

public enum DriverProtocolTypes
{
    MercuryProtocol = 0,
    PimProtocol = 1, 
    WiQProtocol = 14

}
