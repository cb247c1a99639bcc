/*
 * Holds one row of a LINQ to SQL query result with three columns: a required 64-bit transaction
 * number, an optional 16-bit length and an optional text of up to 100 characters. Each Column
 * attribute's Storage names the private field that LINQ to SQL fills when it loads a row, and the
 * public properties only read and write those fields.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransSIODiagReadResult
    {
        private long _Transaction_ID;

        private short? _LengthofMessage;

        private string _CharBuffer;

        /// <summary>
        /// LINQ to SQL needs a public parameterless constructor so it can create an instance before
        /// filling its fields.
        /// </summary>
        public ID_TransSIODiagReadResult()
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

        [Column(Storage = "_LengthofMessage", DbType = "SmallInt")]
        public short? LengthofMessage
        {
            get
            {
                return this._LengthofMessage;
            }
            set
            {
                if ((this._LengthofMessage != value))
                {
                    this._LengthofMessage = value;
                }
            }
        }

        [Column(Storage = "_CharBuffer", DbType = "NVarChar(100)")]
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
