/*
 * Holds one row of a LINQ to SQL result made of a required transaction number, an optional error
 * code and four more optional SmallInt columns. Each Column attribute's Storage names the private
 * field that LINQ to SQL fills directly, so the setters run only on assignments made by other
 * code.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransSysCommReadResult
    {
        private long _Transaction_ID;

        private short? _Error_Code;

        private short? _Curr_Prim_Comm;

        private short? _Prev_Prim_Comm;

        private short? _Curr_Alt_Comm;

        private short? _Prev_Alt_Comm;

        /// <summary>
        /// The parameterless constructor lets LINQ to SQL create instances; the nullable fields
        /// then start as null and Transaction_ID starts as 0.
        /// </summary>
        public ID_TransSysCommReadResult()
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
        /// A NULL Error_Code arrives as null, which this class keeps distinct from a code of 0.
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

        [Column(Storage = "_Curr_Prim_Comm", DbType = "SmallInt")]
        public short? Curr_Prim_Comm
        {
            get
            {
                return this._Curr_Prim_Comm;
            }
            set
            {
                // The comparison goes through lifted equality on short?, so setting the same
                // number twice, or null over null, leaves the field untouched.
                if ((this._Curr_Prim_Comm != value))
                {
                    this._Curr_Prim_Comm = value;
                }
            }
        }

        [Column(Storage = "_Prev_Prim_Comm", DbType = "SmallInt")]
        public short? Prev_Prim_Comm
        {
            get
            {
                return this._Prev_Prim_Comm;
            }
            set
            {
                if ((this._Prev_Prim_Comm != value))
                {
                    this._Prev_Prim_Comm = value;
                }
            }
        }

        [Column(Storage = "_Curr_Alt_Comm", DbType = "SmallInt")]
        public short? Curr_Alt_Comm
        {
            get
            {
                return this._Curr_Alt_Comm;
            }
            set
            {
                if ((this._Curr_Alt_Comm != value))
                {
                    this._Curr_Alt_Comm = value;
                }
            }
        }

        /// <summary>
        /// The four Comm columns are independent, and the class keeps no rule that ties the Curr
        /// values to the Prev ones.
        /// </summary>
        [Column(Storage = "_Prev_Alt_Comm", DbType = "SmallInt")]
        public short? Prev_Alt_Comm
        {
            get
            {
                return this._Prev_Alt_Comm;
            }
            set
            {
                if ((this._Prev_Alt_Comm != value))
                {
                    this._Prev_Alt_Comm = value;
                }
            }
        }
    }
}
