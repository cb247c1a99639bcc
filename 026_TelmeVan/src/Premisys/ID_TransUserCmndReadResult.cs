// ReSharper disable once CheckNamespace
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    /// <summary>
    /// Holds one row of a LINQ to SQL result with a required 64-bit transaction number, an optional
    /// 16-bit count and optional text of up to 16 characters.
    /// </summary>
    public class ID_TransUserCmndReadResult
    {
        private long _Transaction_ID;

        private short? _NumOfKeys;

        private string _Keys;

        /// <summary>
        /// LINQ to SQL needs this constructor to create instances; the fields start as 0 and null.
        /// </summary>
        public ID_TransUserCmndReadResult()
        {
        }

        [Column(Storage = "_Transaction_ID", DbType = "BigInt NOT NULL")]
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
        /// NumOfKeys and Keys are separate columns, and nothing here checks that the count matches
        /// the length of Keys.
        /// </summary>
        [Column(Storage = "_NumOfKeys", DbType = "SmallInt")]
        public short? NumOfKeys
        {
            get
            {
                return this._NumOfKeys;
            }
            set
            {
                if ((this._NumOfKeys != value))
                {
                    this._NumOfKeys = value;
                }
            }
        }

        [Column(Storage = "_Keys", DbType = "NVarChar(16)")]
        public string Keys
        {
            get
            {
                return this._Keys;
            }
            set
            {
                // String != compares contents, not references, so assigning an equal string leaves
                // the stored instance unchanged.
                if ((this._Keys != value))
                {
                    this._Keys = value;
                }
            }
        }
    }
}
