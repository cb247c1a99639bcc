/*
 * Holds one query result row with two required SmallInt columns, which LINQ to SQL fills through
 * the ColumnAttribute mappings. Each attribute names a Storage field, so when rows are read the
 * mapper writes _TimeZone_ID and _TimeZoneMode_ID directly instead of calling the setters.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TimeZoneReadResult
    {
        private short _TimeZone_ID;
        private short _TimeZoneMode_ID;

        public ID_TimeZoneReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TimeZone_ID", DbType = "SmallInt NOT NULL")]
        public short TimeZone_ID
        {
            get
            {
                return this._TimeZone_ID;
            }
            set
            {
                // The setter assigns only when the value differs. Nothing else happens on either
                // path, so writing an equal value does nothing, and both columns being NOT NULL
                // means neither property can hold null.
                if ((this._TimeZone_ID != value))
                {
                    this._TimeZone_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TimeZoneMode_ID", DbType = "SmallInt NOT NULL")]
        public short TimeZoneMode_ID
        {
            get
            {
                return this._TimeZoneMode_ID;
            }
            set
            {
                if ((this._TimeZoneMode_ID != value))
                {
                    this._TimeZoneMode_ID = value;
                }
            }
        }
    }
}
