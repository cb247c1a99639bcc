/*
 * Describes one column of an IDDataTable: its name and type name, whether nulls are allowed, a
 * maximum length and a value held as text.
 */
using System;

namespace TelmeVan.Common.DataContracts
{
    using TelmeVan.Common.AdvanceSearch;

    [System.Runtime.Serialization.DataContract]
    public class IDDataColumn : IDBaseObject
    {
        [System.Runtime.Serialization.DataMember]
        public bool AllowDBNull { get; set; }

        [System.Runtime.Serialization.DataMember]
        public string DataType { get; set; }

        [System.Runtime.Serialization.DataMember]
        public int MaxLength { get; set; }

        [System.Runtime.Serialization.DataMember]
        public string Value { get; set; }

        public IDDataColumn() { }

        public IDDataColumn(FieldEntry columnDefinition)
        {
            // copy over name and data type, we'll serialize the text name of the enum value
            Name = columnDefinition.FieldName;
            // Enum.GetName returns null when the value matches no DataType member, which leaves
            // DataType null. AllowDBNull, MaxLength and Value keep their defaults.
            DataType = Enum.GetName(typeof(DataType), columnDefinition.DataType);
        }
    }
}
