using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// Badge schema field Data Contract
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwBadgeField
    {
        /// <summary>
        /// Kind of value a badge field holds, one for each value member of PwCustomBadgeField.
        /// </summary>
        [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
        public enum pwFieldType
        {
            [EnumMember]
            Text = 0,
            [EnumMember]
            Int = 1,
            [EnumMember]
            Short = 2,
            [EnumMember]
            Blob = 3,
            [EnumMember]
            Money = 4,
            [EnumMember]
            AutoIncrement = 5,
            [EnumMember]
            DropDown = 6,
            [EnumMember]
            Boolean = 7,
            [EnumMember]
            Date = 8,
            [EnumMember]
            DateTime = 9,
            [EnumMember]
            Time = 10,
            [EnumMember]
            Resource = 11
        }
    }
}
