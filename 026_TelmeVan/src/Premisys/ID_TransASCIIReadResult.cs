/*
 * Maps a result row that pairs a required BigInt transaction id with an optional text column of up
 * to 100 characters. LINQ to SQL fills the backing fields named in each Storage argument and does
 * not go through the setters.
 */
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_TransASCIIReadResult
    {
        private long _Transaction_ID;
        private string _CharBuffer;

        public ID_TransASCIIReadResult()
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
        /// NVarChar(100) without NOT NULL, so CharBuffer is null when the column is SQL NULL. The
        /// string != in the setter compares contents, not references.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CharBuffer", DbType = "NVarChar(100)")]
        public string CharBuffer
        {
            get
            {
                return this._CharBuffer;
            }
            set
            {
                if ((this._CharBuffer != value))
                {
                    this._CharBuffer = value;
                }
            }
        }
    }
}
