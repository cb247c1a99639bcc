/*
 * Describes one camera record for data-contract serialization. Each DataMember name is the key
 * used in the serialized form, and the C# field holds the same value under a PascalCase name.
 * Extra settings arrive as an array of name/value string pairs in the nested AddParameters type.
 * ScheduleTasks is typed as object[], so its elements are not bound to any contract shown here.
 * Members absent from the input keep their type default: null for strings and arrays, false for
 * flags and 0 for the archive-day counts.
 */
using System.Runtime.Serialization;

namespace TorviTra.DataContracts
{
    [DataContract]
    public class CameraInfo
    {
        /// <summary>
        /// A single extra setting whose name and value are both plain strings, so a caller needing
        /// a number or flag must parse Value itself.
        /// </summary>
        [DataContract]
        public class AddParameters
        {
            [DataMember(Name = "name")]
            public string Name;

            [DataMember(Name = "value")]
            public string Value;
        }

        /// <summary>
        /// Left null, not empty, when the addParams key is missing, so callers should check for
        /// null before looping over it.
        /// </summary>
        [DataMember(Name = "addParams")]
        public AddParameters[] AddParams;

        [DataMember(Name="audioEnabled")]
        public bool AudioEnabled;

        [DataMember(Name="controlEnabled")]
        public bool ControlEnabled;

        [DataMember(Name="dewarpingParams")]
        public string DewarpingParams;

        [DataMember(Name="groupId")]
        public string GroupId;

        [DataMember(Name="groupName")]
        public string GroupName;

        [DataMember(Name="id")]
        public string Id;

        [DataMember(Name="mac")]
        public string Mac;

        [DataMember(Name="manuallyAdded")]
        public bool ManuallyAdded;

        /// <summary>
        /// These archive limits in days are plain ints with no range applied here; a missing key
        /// reads as 0.
        /// </summary>
        [DataMember(Name="maxArchiveDays")]
        public int MaxArchiveDays;

        [DataMember(Name="minArchiveDays")]
        public int MinArchiveDays;

        [DataMember(Name="model")]
        public string Model;

        [DataMember(Name="motionMask")]
        public string MotionMask;

        [DataMember(Name="motionType")]
        public string MotionType;

        [DataMember(Name="name")]
        public string Name;

        [DataMember(Name="parentId")]
        public string ParentId;

        [DataMember(Name="physicalId")]
        public string PhysicalId;

        [DataMember(Name="preferedServerId")]
        public string PreferedServerId;

        [DataMember(Name="scheduleEnabled")]
        public bool ScheduleEnabled;

        [DataMember(Name="scheduleTasks")]
        public object[] ScheduleTasks;

        [DataMember(Name="secondaryStreamQuality")]
        public string SecondaryStreamQuality;

        [DataMember(Name="status")]
        public string Status;

        [DataMember(Name="statusFlags")]
        public string StatusFlags;

        [DataMember(Name="typeId")]
        public string TypeId;

        [DataMember(Name="url")]
        public string Url;

        [DataMember(Name="userDefinedGroupName")]
        public string UserDefinedGroupName;

        [DataMember(Name="vendor")]
        public string Vendor;
    }
}
