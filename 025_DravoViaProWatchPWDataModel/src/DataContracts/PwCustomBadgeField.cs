/*
 * Carries one custom badge field value: the column name, the PwBadgeField.pwFieldType, and a set
 * of typed value slots. The slots are listed in fixed order 0 to 13. Most of them skip their
 * default value, so usually only the slot that is actually filled reaches the wire.
 */
using System;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCustomBadgeField
    {
        [DataMember(Order = 0)]
        public string ColumnName { get; set; }

        [DataMember(Order = 1)]
        public PwBadgeField.pwFieldType FieldType { get; set; }

        [DataMember(Order = 2, EmitDefaultValue = false)]
        public string TextValue { get; set; }

        /// <summary>
        /// Because default values are omitted, an IntValue, ShortValue or MoneyValue of 0 is not
        /// written, and on the receiving side it looks the same as unset.
        /// </summary>
        [DataMember(Order = 3, EmitDefaultValue = false)]
        public int IntValue { get; set; }

        [DataMember(Order = 4, EmitDefaultValue = false)]
        public short ShortValue { get; set; }

        [DataMember(Order = 5, EmitDefaultValue = false)]
        public string BlobType { get; set; }

        [DataMember(Order = 6, EmitDefaultValue = false)]
        public decimal MoneyValue { get; set; }

        [DataMember(Order = 7, EmitDefaultValue = false)]
        public string AutoIncrementValue { get; set; }

        [DataMember(Order = 8, EmitDefaultValue = false)]
        public string DropDownValue { get; set; }

        /// <summary>
        /// BooleanValue is nullable and has no EmitDefaultValue setting, so it is always written:
        /// null goes out as a nil element and false as false.
        /// </summary>
        [DataMember(Order = 9)]
        public bool? BooleanValue { get; set; }

        /// <summary>
        /// Unset DateTime slots hold DateTime.MinValue, which is their default, so they are left
        /// out.
        /// </summary>
        [DataMember(Order = 10, EmitDefaultValue = false)]
        public DateTime DateValue { get; set; }

        [DataMember(Order = 11, EmitDefaultValue = false)]
        public DateTime DateTimeValue { get; set; }

        [DataMember(Order = 12, EmitDefaultValue = false)]
        public DateTime TimeValue { get; set; }

        [DataMember(Order = 13, EmitDefaultValue = false)]
        public PwBadgeFieldResource ResourceValue { get; set; }

        /// <summary>
        /// BlobValueID has no DataMember attribute, so DataContractSerializer never writes or reads
        /// it.
        /// </summary>
        public byte[] BlobValueID { get; set; }
    }
}
