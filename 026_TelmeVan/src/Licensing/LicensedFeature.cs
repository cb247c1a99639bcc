namespace TelmeVan.Licensing
{
    /// <summary>
    /// Runs from 1 to 14 without gaps, so a default 0 names no feature.
    /// </summary>
    public enum LicensedFeature
    {
        IdentityOne = 1,
        CardholderAPI = 2,
        TransactionAPI = 3,
        AlarmAcknowledgementAPI = 4,
        QueryAPI = 5,
        StatusAPI = 6,
        ActionAPI = 7,        
        Dashboard = 8,
        SNMP = 9,
        MusterReporting = 10,
        CitrixCompatibility = 11,
        YOUGetItFirst = 12,
        LegacyOEMSupport = 13,
        PremiSysRestApi = 14,

        // The muster zone option of the access areas: the next free number (EnabledFeatures
        // lists every member, so it takes no other member's number).
        EmergencyMuster = 15,
    }
}
