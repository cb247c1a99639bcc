/*
 * Defines numeric codes for reader modes, controller and I/O board models, and firmware
 * advisories; each member's value is explicit, so renumbering changes what an integer cast
 * resolves to.
 */
namespace TelmeVan.APIClient.Status
{
    #region Used Enumerations
    /// <summary>
    /// No member is 0, so default(ReaderModeType) holds an unnamed value.
    /// </summary>
    public enum ReaderModeType
    {
        Disable = 1,
        Unlock = 2,
        Locked = 3,
        FacilityCode = 4,
        Card = 5,
        Pin = 6,
        CardAndPin = 7,
        CardOrPin = 8,
    }

    public enum DeviceVersionType
    {
        /// <summary>
        /// Enum.GetValues returns these sorted by value (0, 1, 2, 3…), not declaration order.
        /// </summary>
        StandardController = 0,
        StandardControllerAES = 3,
        CompactController = 1,
        CompactControllerAES = 4,
        ExpandableController = 2,
        ExpandableControllerAES = 5,
        IpController = 7,
        TwoReaderController = 8,
        PoeOneDoorController = 9,
    }

    public enum IoModelType
    {
        OneReaderBoard = 80,
        InputBoard = 81,
        OutputBoard = 82,
        TwoReaderBoard = 84,
        TwoReaderController = 85,
        PoEOneDoorReaderBoard = 87,
        PoEOneDoorController = 88,
        Rio9000Board = 93,
        Four9000ReaderBoard = 94,
        Two9000ReaderBoard = 95,
    }

    public enum FirmwareAdvisoryType
    {
        /// <summary>
        /// Zero is named here, so default(FirmwareAdvisoryType) equals NoFirmwareAction.
        /// </summary>
        NoFirmwareAction = 0,
        MustResetFirst = 1,
        StartingLoad = 2,
    }
    #endregion
}
