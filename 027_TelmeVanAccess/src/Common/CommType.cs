namespace TelmeVan.Access.Common;

public enum CommType : short
{
    Serial = 0,
    ModemDialOut = 1,
    ModemDialIn = 2,
    ModemDualDialing = 3,
    NetworkOut = 4,
    NetworkIn = 5,
    /// <summary>
    /// Each disabled type is the matching active type plus 256; Disabled_NetworkIn is 5 + 256 =
    /// 261.
    /// </summary>
    Disabled_Serial = 256,
    Disabled_ModemDialOut = 257,
    Disabled_ModemDialIn = 258,
    Disabled_ModemDualDialing = 259,
    Disabled_NetworkOut = 260,
    Disabled_NetworkIn = 261,

    // The names the access UI's channel and controller dialogs use for the types above.
    RS232 = Serial,
    ModemSerial = Serial,
    DialOutOnly = ModemDialOut,
    ModemTapiIo = ModemDialOut,
    DialIn = ModemDialIn,
    ModemTapiObj = ModemDialIn,
    DialInOut = ModemDualDialing,
    TCPIP = NetworkOut,
    TcpIp = NetworkOut,
    Network = NetworkOut,
    Ethernet = NetworkOut,
    TcpEmbedded = NetworkOut,
    EthernetProcTCP = NetworkIn,
    Virtual = NetworkIn,
    TcpSerialEncapsulation = NetworkIn,

    // A direct link that has no number above; it takes the next free number.
    DirectComm = 6,
}
