/*
 * Holds one row of a LINQ to SQL query result with the columns ACR_ID and TimeZone_ID. There is no
 * TableAttribute, so no table is mapped. Each ColumnAttribute names a private field as Storage,
 * which LINQ to SQL fills directly when it builds the row.
 */
using System;
using System.Data;
using System.Linq.Expressions;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_AccessGroupDoorAssignmentsResult
    {
        private short _ACR_ID;

        private System.Nullable<short> _TimeZone_ID;

        public ID_AccessGroupDoorAssignmentsResult()
        {
        }

        /// <summary>
        /// The NOT NULL in DbType matches the non-nullable short, so a NULL in this column has no
        /// short value to land in.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ACR_ID", DbType = "SmallInt NOT NULL")]
        public short ACR_ID
        {
            get
            {
                return this._ACR_ID;
            }
            set
            {
                if ((this._ACR_ID != value))
                {
                    this._ACR_ID = value;
                }
            }
        }

        /// <summary>
        /// This column allows NULL, so it is a Nullable&lt;short&gt;. A database NULL arrives as a
        /// value with HasValue false, not as 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TimeZone_ID", DbType = "SmallInt")]
        public System.Nullable<short> TimeZone_ID
        {
            get
            {
                return this._TimeZone_ID;
            }
            set
            {
                if ((this._TimeZone_ID != value))
                {
                    this._TimeZone_ID = value;
                }
            }
        }
    }
}
