/*
 * Maps a result row that pairs a required BigInt Transaction_ID with a 16-character Asset_ID and
 * three optional CardHolder columns. LINQ to SQL fills rows by writing into the fields named in
 * each Storage argument. The public setters serve other code and assign a value only when it
 * differs from the current one.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransAssetReadResult
    {
        private long _Transaction_ID;
        private string _Asset_ID;
        private System.Nullable<short> _CardHolder_Tran_Type;
        private System.Nullable<short> _CardHolder_Tran_Code;
        private System.Nullable<long> _CardHolder_ID;

        public ID_TransAssetReadResult()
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

        /// <summary>
        /// NChar(16) is fixed-width and nullable: SQL Server pads a shorter id with trailing spaces
        /// to 16 characters. Comparing Asset_ID with an unpadded string fails unless one side is
        /// trimmed; for example "A1" comes back as "A1" plus 14 spaces.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Asset_ID", DbType = "NChar(16)")]
        public string Asset_ID
        {
            get
            {
                return this._Asset_ID;
            }
            set
            {
                if ((this._Asset_ID != value))
                {
                    this._Asset_ID = value;
                }
            }
        }

        /// <summary>
        /// CardHolder_Tran_Type and CardHolder_Tran_Code are separate nullable SmallInt columns.
        /// Either can be null independently of the other and of CardHolder_ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CardHolder_Tran_Type", DbType = "SmallInt")]
        public System.Nullable<short> CardHolder_Tran_Type
        {
            get
            {
                return this._CardHolder_Tran_Type;
            }
            set
            {
                if ((this._CardHolder_Tran_Type != value))
                {
                    this._CardHolder_Tran_Type = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CardHolder_Tran_Code", DbType = "SmallInt")]
        public System.Nullable<short> CardHolder_Tran_Code
        {
            get
            {
                return this._CardHolder_Tran_Code;
            }
            set
            {
                if ((this._CardHolder_Tran_Code != value))
                {
                    this._CardHolder_Tran_Code = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CardHolder_ID", DbType = "BigInt")]
        public System.Nullable<long> CardHolder_ID
        {
            get
            {
                return this._CardHolder_ID;
            }
            set
            {
                if ((this._CardHolder_ID != value))
                {
                    this._CardHolder_ID = value;
                }
            }
        }
    }
}
