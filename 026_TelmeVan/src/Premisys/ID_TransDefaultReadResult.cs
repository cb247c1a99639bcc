/*
 * Result row with only a required BigInt Transaction_ID, filled by LINQ to SQL through its Storage
 * field. The setter writes only when the value changes, and the NOT NULL column means the property
 * is never null.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransDefaultReadResult
    {
        private long _Transaction_ID;

        public ID_TransDefaultReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Transaction_ID", DbType = "BigInt NOT NULL")]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                if ((this._Transaction_ID != value))
                {
                    this._Transaction_ID = value;
                }
            }
        }
    }
}
