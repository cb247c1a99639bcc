// Stand-in for the ENGAGE SDK's card formats, which are not to be had: the formats an ENGAGE (NDE) lock
// reads, as the card's NDE card-format field stores them, and the names the card dialog lists them by.
// The formats are those that the access UI names; the stored numbers are this stand-in's.
using System.Collections.Generic;
using EngageCardFormats.Nde;

namespace EngageCardFormats.Nde
{
    public enum LockCardFormat : short
    {
        Nde108 = 0,
        MifareClassicEvenParity128Bit = 1,
        MifareClassicOddParity128Bit = 2,
        SEOSExtractAccessControlDataLibrary = 3
    }
}

namespace EngageCardFormats
{
    /// <summary>The lock card formats by display name.</summary>
    public static class SyderoLookup
    {
        public static Dictionary<string, LockCardFormat> CardFormats { get; } = new Dictionary<string, LockCardFormat>
        {
            { "NDE 108", LockCardFormat.Nde108 },
            { "MIFARE Classic 128-bit even parity", LockCardFormat.MifareClassicEvenParity128Bit },
            { "MIFARE Classic 128-bit odd parity", LockCardFormat.MifareClassicOddParity128Bit },
            { "SEOS access control data", LockCardFormat.SEOSExtractAccessControlDataLibrary }
        };
    }
}
