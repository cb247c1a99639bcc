/*
 * Holds one row of a LINQ to SQL result with a required transaction number, an optional 16-bit
 * count and an optional 64-bit cardholder number, all filled through the private fields that each
 * Column Storage names.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransUseLimitReadResult
    {
        private long _Transaction_ID;

        private short? _Use_Count;

        private long? _Cardholder_ID;

        public ID_TransUseLimitReadResult()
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
        /// The short? type caps the count at 32767, and the class itself adds no bounds check.
        /// </summary>
        [Column(Storage = "_Use_Count", DbType = "SmallInt")]
        public short? Use_Count
        {
            get
            {
                return this._Use_Count;
            }
            set
            {
                if ((this._Use_Count != value))
                {
                    this._Use_Count = value;
                }
            }
        }

        /// <summary>
        /// BigInt without NOT NULL maps to long?, which has the same width as Transaction_ID but
        /// can hold null.
        /// </summary>
        [Column(Storage = "_Cardholder_ID", DbType = "BigInt")]
        public long? Cardholder_ID
        {
            get
            {
                return this._Cardholder_ID;
            }
            set
            {
                if ((this._Cardholder_ID != value))
                {
                    this._Cardholder_ID = value;
                }
            }
        }
    }
}
