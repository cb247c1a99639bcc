namespace TelmeVan.Access.Common;

public enum AddressingMode : short
{
    /// <summary>
    /// Zero is the first addressing choice and Static is 2.
    /// </summary>
    MercuryDHCP = 0,
    PublicDHCP = 1,
    Static = 2
}
