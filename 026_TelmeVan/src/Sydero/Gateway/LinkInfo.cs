using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    /// <summary>
    /// One device link. The ids and model type stay hex text as received, and nothing here converts
    /// them to numbers.
    /// </summary>
    [DataContract]
    public class LinkInfo
    {
        [DataMember(Name = "linkId", Order = 1)]
        public string LinkId { get; set; }

        //This Id is 16 bit hexadecimal value as a string
        [DataMember(Name = "deviceId", Order = 2)]
        public string DeviceId { get; set; }

        //This is the name of the device (e.g. either an NDE-LOCK name or an Access Unit name)
        [DataMember(Name = "deviceName", Order = 3)]
        public string DeviceName { get; set; }

        //reported communication status of this device
        [DataMember(Name = "linkCommStatus", Order = 4)]
        public string LinkCommStatus { get; set; }

        //It is a 16 bit hex value.
        [DataMember(Name = "modelType", Order = 5)]
        public string ModelType { get; set; }
    }
}
