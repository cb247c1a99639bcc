/*
 * Holds one stored constructor argument: its own id, the ServicesServerServicesId it belongs
 * under, a type name, the value as a string and a description.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class ServicesConstructorArgTable
    {
        /// <summary>
        /// All three strings are marked Localizable(false). The value stays text whatever dbType
        /// names, so any conversion to that type happens outside this class.
        /// </summary>
        public ServicesConstructorArgTable(
            int servicesConstructorArgId,
            int servicesServerServicesId,
            [Localizable(false)]
            string dbType,
            [Localizable(false)]
            string value,
            [Localizable(false)]
            string description)
        {
            ServicesConstructorArgId = servicesConstructorArgId;
            ServicesServerServicesId = servicesServerServicesId;
            DbType = dbType;
            Value = value;
            Description = description;
        }

        public int ServicesConstructorArgId { get; private set; }
        public int ServicesServerServicesId { get; private set; }
        public string DbType { get; private set; }
        public string Value { get; private set; }
        public string Description { get; private set; }
    }
}
