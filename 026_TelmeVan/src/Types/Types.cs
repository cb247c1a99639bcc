using System;

namespace TelmeVan.Types
{
    /// <summary>
    /// Each member is its own bit, so they combine with |; e.g. RequiresNotes | AllowOneStepClear
    /// is 0x6. No member is zero, so 0 means nothing set.
    /// </summary>
    [Flags]
    public enum AlarmAckPriorityFlags
    {
        AllowOneStepAcknowledge = 0x1,
        AllowOneStepClear = 0x2,
        RequiresNotes = 0x4,
        RequireUsernameAndPasswordToAcknowledge = 0x8,
        RequireUsernameAndPasswordToClear = 0x10,
    }

    /// <summary>
    /// No member is zero, so a default value matches no named type.
    /// </summary>
    public enum AuthenticationType
    {
        Application = 0x1,
        LDAP = 0x2,
        // The authentication methods that the KeystoneAuthMethod setting names; they are told
        // apart by name (ToString("f")), so each takes the next free value.
        Keystone = 0x4,
        ActiveDirectory = 0x8,
        Hybrid = 0x10,
        SQLDB = 0x20
    }

    /// <summary>
    /// Unknown is 0, so an unset value reads as Unknown, never as Clear.
    /// </summary>
    public enum BuildingMode
    {
        Unknown = 0x0,
        Clear = 0x1,
        Lockout = 0x2,
        Lockdown = 0x3,
        // The access UI's name for the mode that ends a lockdown.
        Normal = Clear
    }

    public enum CardholderGroupLevelEnum
    {
        BaseLevel = 0x0,
        FirstName = 0x1,
        LastName = 0x2,
        BottomLevel = 0x3,
        ExtraInfo1 = 0x4,
        ExtraInfo2 = 0x5
    }

    public enum DataChangeType
    {
        Unspecified = 0x0,
        Add = 0x1,
        Update = 0x2,
        Delete = 0x3
    }

    [Serializable]
    public enum DesignerSaveEnum
    {
        Fileshare = 0x1,
        Database = 0x2
    }

    public enum FileshareTypeEnum
    {
        Icon = 0x1,
        Map = 0x2,
        ScreenDesign = 0x3,
        CardDesign = 0x4,
        Photo = 0x5,
        Signature = 0x6,
        FileCallUp = 0x7,
        // The names the access UI reads the icon and map image shares under.
        Icons = Icon,
        MapImageLocation = Map,
        Images = Map,
        // A share given as a local absolute path: the next free number.
        LocalAbsolute = 0x8
    }

    public enum GroupTypeEnum
    {
        Alphabetical = 0x1,
        Distinct = 0x2
    }

    public enum IAProductVersion
    {
        Developer = 0x0,
        Imaging = 0x1,
        Access = 0x2,
        ImagingAccess = 0x3,
        // The further editions the access UI tells apart; they take the next free numbers.
        Design = 0x4,
        Enterprise = 0x5,
        Masterstation = 0x6,
        SE = 0x7
    }

    public enum LogicOperatorEnum
    {
        Equals = 0x1,
        NotEquals = 0x2,
        LessThan = 0x3,
        GreaterThan = 0x4,
        LessThanOrEqual = 0x5,
        GreaterThanOrEqual = 0x6,
        Like = 0x7,
        IsNull = 0x8,
        IsNotNull = 0x9
    }

    public enum ServiceState
    {
        Stopped = 0x0,
        Running = 0x1,
        Paused = 0x2,
        Starting = 0x3,
        Stopping = 0x4,
        Pausing = 0x5,
        Restarting = 0x6,
        Continuing = 0x7,
        InError = 0x8
    }

    public enum UserType
    {
        ApplicationUser = 0x1,
        LDAPUser = 0x2
    }
}
