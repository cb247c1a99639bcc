/*
 * Result row that carries only a required BigInt Transaction_ID, filled by LINQ to SQL through the
 * Storage field named in its column mapping. The setter writes only when the value changes.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransActivateReadResult
    {
        private long _Transaction_ID;

        public ID_TransActivateReadResult()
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
