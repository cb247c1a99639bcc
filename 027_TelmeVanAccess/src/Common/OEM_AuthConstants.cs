/*
 * Defines short-backed I/O type and product ID enums and integer OEM code constants; SIOType casts
 * these product IDs to short.
 */
namespace TelmeVan.Access.Common
{
    public enum OEMIOType : short
    {
        SCP = 13,
        SIO = 33,
    }

    public enum OEMAuthProductID : short
    {
        SCP = 1,
        EP = 2,
        Onboard_LP4502 = 86,
        AH30 = 55,
        AH40 = 57,
        MR50 = 80,
        MR16IN = 81,
        MR16OUT = 82,
        MR_DT = 83,
        MR52 = 84,
        Onboard_EP1502 = 85,
        MR51e = 87,
        /// <summary>
        /// Tied to MR51e, so changing MR51e also moves this value and SIOType's Onboard_EP1501.
        /// </summary>
        Onboard_EP1501 = MR51e + 1,      //88
        SchlagePIM = 101,
        Gateway = 102,
        MR62e = 143,
    }

    public static class OEMConstants
    {
        public const int TELMEVAN_OEM_CODE = 2560;
        public const int ACRE_OEM_CODE = 4352;
        public const int OemCodeUnknown = 0;
        public const int OemCodeNotSupported = -1;
    }
}
