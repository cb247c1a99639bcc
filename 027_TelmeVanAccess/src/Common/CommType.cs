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
    Disabled_NetworkIn = 261
}
