/*
 * Maps a result row of three optional text columns with no id column: Name of up to 50 characters,
 * Name1 of up to 75 and Description of up to 150. LINQ to SQL writes the Storage fields directly,
 * and the setters assign only when the value differs.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_transactionSourcetypeLookupResult
    {
        private string _Name;
        private string _Name1;
        private string _Description;

        public ID_transactionSourcetypeLookupResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(50)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        /// <summary>
        /// Name1 binds by member name to a result column called Name1, which is separate from Name
        /// and has a different width. Both may be null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name1", DbType = "NVarChar(75)")]
        public string Name1
        {
            get
            {
                return this._Name1;
            }
            set
            {
                if ((this._Name1 != value))
                {
                    this._Name1 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Description", DbType = "NVarChar(150)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this._Description = value;
                }
            }
        }
    }
}
