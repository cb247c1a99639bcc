using System.Runtime.Serialization;

namespace TelmeVan.WcfClient.CornwallService
{
    /// <summary>The kinds of ENGAGE devices the ENGAGE service reports (locks, gateways and their variants).</summary>
    public enum EngageDeviceType
    {
        Unknown = 0,
        Lock,
        NdeLock,
        LeLock,
        RmruLock,
        DiRmruLock,
        DoRmruLock,
        NDE,
        NDE_Pim,
        LE,
        LE_Mortise,
        LE_Mortise_Dual,
        LE_Programmer,
        LE_Programmer_Mortise,
        LE_Programmer_Mortise_Dual,
        LEL_BLE,
        LEOfficeLock,
        LEROW,
        LEROW_BLE,
        LEXIT,
        LEXIT_BLE,
        RU,
        RM,
        RMRU,
        Rmru,
        CTE,
        Cte,
        Cte1,
        LCte,
        Br40,
        Eru,
        Lro,
        SchlageControl,
    }

    /// <summary>The models of LE lock, which decide the lock functions that a lock offers.</summary>
    public enum EngageLeLockModel
    {
        Unknown = 0,
        ApartmentOfficeLockOne,
        ApartmentOfficeLockTwo,
    }

    /// <summary>An ENGAGE device as the ENGAGE service lists it for linking.</summary>
    [DataContract]
    public class Device
    {
        [DataMember]
        public string SerialNumberShort { get; set; }

        [DataMember]
        public string FriendlyName { get; set; }

        [DataMember]
        public EngageDeviceType DeviceType { get; set; }
    }
}
