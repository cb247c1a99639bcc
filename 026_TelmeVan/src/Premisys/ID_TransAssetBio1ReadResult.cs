/*
 * Maps a result row with a required BigInt Transaction_ID and four optional columns: two SmallInt
 * values, a 128-character fixed-width text column and a BigInt Card_Number. LINQ to SQL sets the
 * Storage fields directly when reading rows. The setters assign only when the incoming value
 * differs.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransAssetBio1ReadResult
    {
        private long _Transaction_ID;
        private System.Nullable<short> _Score;
        /// <summary>
        /// TemplateSize and BioTemplate are separate columns. This class does not check one against
        /// the other.
        /// </summary>
        private System.Nullable<short> _TemplateSize;
        private string _BioTemplate;
        private System.Nullable<long> _Card_Number;

        public ID_TransAssetBio1ReadResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Score", DbType = "SmallInt")]
        public System.Nullable<short> Score
        {
            get
            {
                return this._Score;
            }
            set
            {
                if ((this._Score != value))
                {
                    this._Score = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TemplateSize", DbType = "SmallInt")]
        public System.Nullable<short> TemplateSize
        {
            get
            {
                return this._TemplateSize;
            }
            set
            {
                if ((this._TemplateSize != value))
                {
                    this._TemplateSize = value;
                }
            }
        }

        /// <summary>
        /// NChar(128) is fixed-width, so SQL Server pads shorter stored text with trailing spaces
        /// up to 128 characters. A 10-character value comes back as those 10 characters plus 118
        /// spaces unless the caller trims it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_BioTemplate", DbType = "NChar(128)")]
        public string BioTemplate
        {
            get
            {
                return this._BioTemplate;
            }
            set
            {
                if ((this._BioTemplate != value))
                {
                    this._BioTemplate = value;
                }
            }
        }

        /// <summary>
        /// BigInt without NOT NULL, so a missing card number is null rather than 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Card_Number", DbType = "BigInt")]
        public System.Nullable<long> Card_Number
        {
            get
            {
                return this._Card_Number;
            }
            set
            {
                if ((this._Card_Number != value))
                {
                    this._Card_Number = value;
                }
            }
        }
    }
}
