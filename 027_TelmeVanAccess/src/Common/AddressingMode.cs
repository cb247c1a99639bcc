namespace TelmeVan.Access.Common;

public enum AddressingMode : short
{
    /// <summary>
    /// Zero is the first addressing choice and Static is 2.
    /// </summary>
    MercuryDHCP = 0,
    PublicDHCP = 1,
    Static = 2,

    // The names the access UI's controller and board dialogs use for the modes above.
    Dhcp = MercuryDHCP,
    IpDhcp = MercuryDHCP,
    MacAddress = MercuryDHCP,
    AutoIp = PublicDHCP,
    IpFixed = Static,
    IpManual = Static,
    InternetProtocol = Static,

    // No addressing chosen yet: it has no number above and takes the next free one.
    None = 3
}
