/*
 * Describes one selectable field for the mobile client, labels it by its source table, and
 * compares selections case-insensitively by name, table and type.
 */
namespace TelmeVan.Utilities
{
    using System;

    public class MobileFieldSelection
    {
        public string FieldName { get; set; }
        public string TableName { get; set; }
        public string DataType { get; set; }
        public int DisplayOrder { get; set; }
        public bool? Searchable { get; set; }

        /// <summary>
        /// The order matters: CardholderExt is also not Cardholders, so testing it first keeps it
        /// from being labelled as a lookup table. TableName must not be null.
        /// </summary>
        public override string ToString()
        {
            if (this.TableName.Equals("CardholderExt", StringComparison.InvariantCultureIgnoreCase))
            {
                return this.FieldName + " (Custom)";
            }

            if (!this.TableName.Equals("Cardholders", StringComparison.InvariantCultureIgnoreCase) &&
                this.DataType.Equals("RelatedTable", StringComparison.InvariantCultureIgnoreCase))
            {
                return this.FieldName + " (Related Table)";
            }

            if (!this.TableName.Equals("Cardholders", StringComparison.InvariantCultureIgnoreCase))
            {
                return this.FieldName + " (Lookup Table)";
            }

            return this.FieldName;
        }

        /// <summary>
        /// This is an overload rather than an override of Object.Equals. DisplayOrder and
        /// Searchable are ignored, and obj must not be null.
        /// </summary>
        public bool Equals(MobileFieldSelection obj)
        {
            return string.Equals(this.FieldName, obj.FieldName, StringComparison.InvariantCultureIgnoreCase) &&
                string.Equals(this.TableName, obj.TableName, StringComparison.InvariantCultureIgnoreCase) &&
                string.Equals(this.DataType, obj.DataType, StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
