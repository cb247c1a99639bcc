using System;

namespace TelmeVan.Sydero
{
    /// <summary>The configuration card of an ENGAGE lock: the card data formats its reader accepts.</summary>
    public static class ConfigCard
    {
        /// <summary>
        /// One bit a format, kept together in the lock's CardDataFormatFlag. ConfigCard, the lock's
        /// configuration-card mode, is chosen alone (NdeLockProperties.GetUserSelectedCardformats).
        /// </summary>
        [Flags]
        public enum CardDataFormats
        {
            None = 0,
            SchageHid = 0x0001,
            Awid = 0x0002,
            GeCasi16 = 0x0004,
            Ge4001 = 0x0008,
            Ge4002 = 0x0010,
            Iso14443UidCsn = 0x0020,
            Iso14443SecureMifare = 0x0040,
            Iso14443SecureMifarePlus = 0x0080,
            Iso14443P4Ev1Noc = 0x0100,
            Iso15693UidCsn = 0x0200,
            IClass40BitUidCsn = 0x0400,
            ConfigCard = 0x0800,
        }
    }
}
