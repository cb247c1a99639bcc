/*
 * Describes one channel: its ID, description, address, type, installed flag and owning site. Order
 * fixes the element sequence 0 to 5. EmitDefaultValue=false on Address, ChannelType and Site means
 * their default values are left out of the payload, while ID, description and Installed are always
 * written. The nested pwChannelType enum defines which numeric channel types can travel over the
 * wire.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwChannel
    {
        [DataMember(IsRequired = false, Order = 0)]
        public string ChannelID { get; set; }
        [DataMember(IsRequired = false, Order = 1)]
        public string Description { get; set; }
        /// <summary>
        /// With EmitDefaultValue=false, an Address of 0 is not written, so the receiver cannot tell
        /// a real address 0 from one that was never set.
        /// </summary>
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 2)]
        public int Address { get; set; }
        /// <summary>
        /// The values are not contiguous, for example 3, 6 and 10 are skipped.
        /// DataContractSerializer only accepts values marked EnumMember, so casting an unlisted
        /// number such as 3 into ChannelType makes serialization fail.
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public enum pwChannelType
        {
            [EnumMember]
            Cardkey_D600AP = 1,
            [EnumMember]
            Cardkey_D620 = 2,
            [EnumMember]
            PW2000 = 4,
            [EnumMember]
            PW5000_PW6000 = 5,
            [EnumMember]
            Burle_CCTV_Switcher = 7,
            [EnumMember]
            Pelco_CCTV_Switcher = 8,
            [EnumMember]
            Vicon_CCTV_Switcher = 9,
            [EnumMember]
            Video_Blox_CCTV_Switcher = 12,
            [EnumMember]
            SeaTac_Cardkey_D600AP = 13,
            [EnumMember]
            Stentofon = 14,
            [EnumMember]
            Log_Printer = 19,
            [EnumMember]
            PW5000_Miniplex = 20,
            [EnumMember]
            WSE_Seep = 21,
            [EnumMember]
            WSE_Chip = 22,
            [EnumMember]
            Generic = 23,
            [EnumMember]
            Vast = 24,
            [EnumMember]
            American_Dynamics_CCTV_Switcher = 25,
            [EnumMember]
            Rapid_Eye = 27,
            [EnumMember]
            Integral = 28,
            [EnumMember]
            Honeywell_DVM = 30,
            [EnumMember]
            Fusion_DVR = 31,
            [EnumMember]
            Ultrack_CCTV_Switcher = 32,
            [EnumMember]
            Loronix = 33,
            [EnumMember]
            Pelco_DVR = 35,
            [EnumMember]
            Watchtower = 36,
            [EnumMember]
            Matrix = 37,
            [EnumMember]
            ContactID = 38,
            [EnumMember]
            Vista = 39,
            [EnumMember]
            Vicon_DVR = 40,
            [EnumMember]
            V5_Server = 41,
            [EnumMember]
            Video = 42,
            [EnumMember]
            SmartPlus_Mobile = 44,
            [EnumMember]
            Galaxy = 45,
            [EnumMember]
            Commend = 46,
            [EnumMember]
            HSDK = 47,
        };
        /// <summary>
        /// No member has the value 0, so an unset ChannelType is not a valid EnumMember.
        /// EmitDefaultValue=false is what keeps that 0 from being written.
        /// </summary>
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 3)]
        public pwChannelType ChannelType { get; set; }
        /// <summary>
        /// Installed has no EmitDefaultValue setting, so false is written explicitly.
        /// </summary>
        [DataMember(IsRequired = false, Order = 4)]
        public bool Installed { get; set; }
        /// <summary>
        /// A null Site is omitted rather than written as a nil element.
        /// </summary>
        [DataMember(IsRequired = false, EmitDefaultValue = false, Order = 5)]
        public PwSite Site { get; set; }
    }
}
