/*
 * Maps a result row with a required SmallInt id, a required Bit flag and three optional text
 * columns of up to 50, 150 and 255 characters. LINQ to SQL fills the fields named in each Storage
 * argument directly. The setters assign only when the incoming value differs.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransactionSourceType_ReadForUIIDResult
    {
        private short _SourceType_ID;
        private string _Name;
        private string _Description;
        /// <summary>
        /// Bit NOT NULL maps to a plain bool, so MonitorDefault is false, never null, when the
        /// column holds 0.
        /// </summary>
        private bool _MonitorDefault;
        private string _UI_ID;

        public ID_TransactionSourceType_ReadForUIIDResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SourceType_ID", DbType = "SmallInt NOT NULL")]
        public short SourceType_ID
        {
            get
            {
                return this._SourceType_ID;
            }
            set
            {
                if ((this._SourceType_ID != value))
                {
                    this._SourceType_ID = value;
                }
            }
        }

        /// <summary>
        /// NVarChar columns are variable-width, so unlike NChar no trailing padding is added. Name,
        /// Description and UI_ID may still be null, because none of them is NOT NULL.
        /// </summary>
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorDefault", DbType = "Bit NOT NULL")]
        public bool MonitorDefault
        {
            get
            {
                return this._MonitorDefault;
            }
            set
            {
                if ((this._MonitorDefault != value))
                {
                    this._MonitorDefault = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_UI_ID", DbType = "NVarChar(255)")]
        public string UI_ID
        {
            get
            {
                return this._UI_ID;
            }
            set
            {
                // String != compares by value, so assigning an equal but separate string instance
                // skips the write.
                if ((this._UI_ID != value))
                {
                    this._UI_ID = value;
                }
            }
        }
    }
}
