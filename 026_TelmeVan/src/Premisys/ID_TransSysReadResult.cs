/*
 * Holds one row of a LINQ to SQL result with a required 64-bit transaction number and an optional
 * 16-bit error code, each filled through the private field named by its Column Storage.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransSysReadResult
    {
        private long _Transaction_ID;

        private short? _Error_Code;

        public ID_TransSysReadResult()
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
        /// A SmallInt column without NOT NULL becomes short?, so a missing code reads as null
        /// rather than 0.
        /// </summary>
        [Column(Storage = "_Error_Code", DbType = "SmallInt")]
        public short? Error_Code
        {
            get
            {
                return this._Error_Code;
            }
            set
            {
                if ((this._Error_Code != value))
                {
                    this._Error_Code = value;
                }
            }
        }
    }
}
