namespace TelmeVan.AccessUI
{
    /// <summary>
    /// DataObject that contains information about an Engage device.
    /// </summary>
    public class EngageDeviceInfo
    {
        /// <summary>
        /// The ACR ID
        /// </summary>
        public short AcrId;

        /// <summary>
        /// The name (stored in the DB)
        /// </summary>
        public string Name;

        /// <summary>
        /// The serial number
        /// </summary>
        public string SerialNumber;

        /// <summary>
        /// The UI namespace
        /// </summary>
        public short NamespaceId;

        /// <summary>
        /// The ID of the gateway this device is linked to
        /// </summary>
        public short LinkedGatewayId;

        /// <summary>
        /// The hardware the device is connected to.
        /// </summary>
        public EngageDeviceType DeviceType;

        /// <summary>
        /// The name of the device as per the safe lib.
        /// </summary>
        public string HardwareName;

        /// <summary>
        /// Whether or not this is an "old engage device" (that is, a device that was
        /// installed before engage devices could be linked to gateways)
        /// </summary>
        public bool IsOldDevice;

        /// <summary>
        /// Used to maintain the type of the engage device model.
        /// </summary>
        public enum EngageDeviceType : short
        {
            /// <summary>
            /// Represents the nde gateway lock hardware
            /// </summary>
            NdeLock = 0,

            /// <summary>
            /// Represents the Schlage Control gateway lock hardware
            /// </summary>
            SchlageControl = 1,

            /// <summary>
            /// Represents the aperio locking device
            /// </summary>
            Mt20W = 2,

            /// <summary>
            /// Represents the Schlage LE gateway lock hardware
            /// </summary>
            LeLock = 3,

            /// <summary>
            /// Represents the Rmru device
            /// </summary>
            Rmru = 4,

            /// <summary>
            /// Representes Schlage Control Touchpoint Entry
            /// </summary>
            Cte = 5
        }
    }
}
