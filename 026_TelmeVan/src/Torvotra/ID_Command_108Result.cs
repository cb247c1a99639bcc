/*
 * Holds one row of a query result mapped by LINQ to SQL, with one property per result column. Each
 * ColumnAttribute names a private backing field as its Storage, so LINQ to SQL fills those fields
 * directly when it builds an object from a row, and the public setters come into play only when
 * code assigns values itself. The setters assign only when the new value differs and raise no
 * change notification, so the object behaves as a plain value holder.
 */
namespace TelmeVan.Torvotra
{
    using System;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Linq.Expressions;

    public class ID_Command_108Result
    {

        /// <summary>
        /// Columns declared without NOT NULL are stored as Nullable types, so a database NULL
        /// reaches the caller as null rather than as zero.
        /// </summary>
        private System.Nullable<short> _SITE_ID;

        /// <summary>
        /// Channel_ID and SCP_ID are plain shorts because their columns are NOT NULL; on an
        /// instance built by hand they read 0 until assigned.
        /// </summary>
        private short _Channel_ID;

        private short _SCP_ID;

        private System.Nullable<short> _SCPType_ID;

        private System.Nullable<short> _MSPPort;

        private System.Nullable<short> _SIODriver;

        private System.Nullable<short> _MSPReplyTimeout;

        private System.Nullable<int> _MSPBaudRate;

        private string _ComputerName;

        /// <summary>
        /// LINQ to SQL needs a public parameterless constructor to create an instance for each row
        /// before it fills the storage fields.
        /// </summary>
        public ID_Command_108Result()
        {
        }

        /// <summary>
        /// Because Storage names _SITE_ID, a loaded row sets the field directly, so logic added to
        /// this setter would not run for rows read from the database.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
        public System.Nullable<short> SITE_ID
        {
            get
            {
                return this._SITE_ID;
            }
            set
            {
                // The comparison is lifted: null against null counts as equal and skips the write,
                // while null against 5 counts as unequal and assigns.
                if ((this._SITE_ID != value))
                {
                    this._SITE_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
        public short Channel_ID
        {
            get
            {
                return this._Channel_ID;
            }
            set
            {
                if ((this._Channel_ID != value))
                {
                    this._Channel_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
        public short SCP_ID
        {
            get
            {
                return this._SCP_ID;
            }
            set
            {
                if ((this._SCP_ID != value))
                {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPType_ID", DbType="SmallInt")]
        public System.Nullable<short> SCPType_ID
        {
            get
            {
                return this._SCPType_ID;
            }
            set
            {
                if ((this._SCPType_ID != value))
                {
                    this._SCPType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPPort", DbType="SmallInt")]
        public System.Nullable<short> MSPPort
        {
            get
            {
                return this._MSPPort;
            }
            set
            {
                if ((this._MSPPort != value))
                {
                    this._MSPPort = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIODriver", DbType="SmallInt")]
        public System.Nullable<short> SIODriver
        {
            get
            {
                return this._SIODriver;
            }
            set
            {
                if ((this._SIODriver != value))
                {
                    this._SIODriver = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPReplyTimeout", DbType="SmallInt")]
        public System.Nullable<short> MSPReplyTimeout
        {
            get
            {
                return this._MSPReplyTimeout;
            }
            set
            {
                if ((this._MSPReplyTimeout != value))
                {
                    this._MSPReplyTimeout = value;
                }
            }
        }

        /// <summary>
        /// This is the one numeric property typed as int, matching the Int column type; the others
        /// are SmallInt mapped to short.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPBaudRate", DbType="Int")]
        public System.Nullable<int> MSPBaudRate
        {
            get
            {
                return this._MSPBaudRate;
            }
            set
            {
                if ((this._MSPBaudRate != value))
                {
                    this._MSPBaudRate = value;
                }
            }
        }

        /// <summary>
        /// The setter does not enforce the NVarChar(255) length, so a longer string can be held in
        /// memory.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName
        {
            get
            {
                return this._ComputerName;
            }
            set
            {
                // For strings, != compares contents, so assigning an equal string held in a
                // different instance leaves the field unchanged.
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }
}
