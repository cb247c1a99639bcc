/*
 * Describes one device found in a gateway scan as four text fields whose serialized names and
 * order come from the DataMember attributes; GatewayScanDeviceList carries a sequence of these.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayScanDeviceInfo
    {
        [DataMember(Name = "mainSn", Order = 1)]
        public string MainSn { get; set; }

        
        [DataMember(Name = "deviceName", Order = 2)]
        public string DeviceName { get; set; }

        [DataMember(Name = "signalQuality", Order = 3)]
        public string SignalQuality { get; set; }

        [DataMember(Name = "modelType", Order = 4)]
        public string ModelType { get; set; }

        /// <summary>
        /// Each label is preceded by a space, so the result starts with a space, and a null field
        /// leaves only its label, e.g. " MainSn: DeviceName:…".
        /// </summary>
        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.Append(" MainSn:" + MainSn);
            sb.Append(" DeviceName:" + DeviceName);
            sb.Append(" SignalQuality:" + SignalQuality);
            sb.Append(" ModelType:" + ModelType);
            return sb.ToString();
        }
    }
}
