/*
 * Holds one row returned by a LINQ to SQL query. Each public property carries a ColumnAttribute
 * whose Storage names its private backing field, so the mapper can fill the fields directly while
 * it reads rows, and callers read them back through the getters. The class has only a
 * parameterless constructor and no other logic. Every setter compares before it writes and raises
 * no event, so its only effect is on the stored field. Columns declared NOT NULL map to plain
 * short, int or bool, the rest map to Nullable<short> or string, and a database NULL arrives as a
 * null value rather than zero.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	/// <summary>
	/// Carries no Table attribute, so it only describes the shape of returned rows and declares no
	/// key or table mapping.
	/// </summary>
	public class ID_DownloadPointCountResult
    {
        /// <summary>
        /// Nullable because the SITE_ID column allows NULL, so a missing value leaves HasValue
        /// false instead of storing 0.
        /// </summary>
        private System.Nullable<short> _SITE_ID;

        /// <summary>
        /// _Channel_ID, _SCP_ID, _SIO_ID and _Mercury_SIO_Index are plain short because their
        /// columns are SmallInt NOT NULL, and a new instance holds 0 in each until a row is loaded.
        /// </summary>
        private short _Channel_ID;

        private short _SCP_ID;

        private System.Nullable<short> _SCPType_ID;

        private short _SIO_ID;

        private short _Mercury_SIO_Index;

        /// <summary>
        /// _InputCnt, _OutputCnt and _ReaderCnt may be null. Reading .Value on a null one throws
        /// InvalidOperationException, so callers check HasValue or use GetValueOrDefault first.
        /// </summary>
        private System.Nullable<short> _InputCnt;

        private System.Nullable<short> _OutputCnt;

        private System.Nullable<short> _ReaderCnt;

        private System.Nullable<short> _SIOType_ID;

        /// <summary>
        /// _Revision, _SER_NUM_LOW and _SER_NUM_HIGH are separate 32-bit Int columns, and nothing
        /// in this class combines the two SER_NUM fields.
        /// </summary>
        private int _Revision;

        private int _SER_NUM_LOW;

        private int _SER_NUM_HIGH;

        /// <summary>
        /// Bit NOT NULL maps to bool, so _Enable, like _Reverse, reads false until a row sets it.
        /// </summary>
        private bool _Enable;

        private System.Nullable<short> _Port;

        private System.Nullable<short> _Channel_out;

        private System.Nullable<short> _Channel_In;

        private System.Nullable<short> _PhysicalAddress;

        private System.Nullable<short> _MaxSIORetryCount;

        private bool _Reverse;

        /// <summary>
        /// The three NumOfSioNext fields and the matching Mercury_SIO_Next*_Index fields are all
        /// nullable, and the class does not require a count and its index to be set together.
        /// </summary>
        private System.Nullable<short> _NumOfSioNextIn;

        private System.Nullable<short> _Mercury_SIO_NextInput_Index;

        private System.Nullable<short> _NumOfSioNextOut;

        private System.Nullable<short> _Mercury_SIO_NextOutput_Index;

        private System.Nullable<short> _NumOfSioNextRdr;

        private System.Nullable<short> _Mercury_SIO_NextReader_Index;

        /// <summary>
        /// A null reference stands for a NULL column. The NVarChar(255) limit in the attribute is
        /// not checked here.
        /// </summary>
        private string _ComputerName;

        /// <summary>
        /// LINQ to SQL creates each result object through this public parameterless constructor and
        /// then writes the mapped fields, so it must stay public and take no arguments.
        /// </summary>
        public ID_DownloadPointCountResult()
        {
        }

        /// <summary>
        /// Storage directs the mapper to _SITE_ID, so loaded rows go straight into the field
        /// without running this setter. The DbType lacks NOT NULL, which is why the property is
        /// nullable.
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
                // Both sides are widened to Nullable<int> and compared with the lifted !=
                // operator. It yields true when the numbers differ or when exactly one side is
                // null, and false when both are null, and the HasValue test gives the same answer
                // in the mixed case. Example: stored null with value 7 gives null != 7, which is
                // true, so 7 is written; stored null with value null makes both tests false, so
                // nothing is written.
                if ((((System.Nullable<int>)(this._SITE_ID) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._SITE_ID.HasValue != value.HasValue)))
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
                // Plain value comparison. Assigning the current number skips the write, which
                // looks the same from outside because no change event exists.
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
                // Same null-aware change test as SITE_ID: 3 to 3 skips the write, 3 to null writes
                // null, and null to null skips.
                if ((((System.Nullable<int>)(this._SCPType_ID) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._SCPType_ID.HasValue != value.HasValue)))
                {
                    this._SCPType_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
        public short SIO_ID
        {
            get
            {
                return this._SIO_ID;
            }
            set
            {
                if ((this._SIO_ID != value))
                {
                    this._SIO_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
        public short Mercury_SIO_Index
        {
            get
            {
                return this._Mercury_SIO_Index;
            }
            set
            {
                if ((this._Mercury_SIO_Index != value))
                {
                    this._Mercury_SIO_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InputCnt", DbType="SmallInt")]
        public System.Nullable<short> InputCnt
        {
            get
            {
                return this._InputCnt;
            }
            set
            {
                // A count moving from null to 0 is treated as a change: null != 0 is true under
                // lifted comparison, so 0 replaces null rather than being taken as equal.
                if ((((System.Nullable<int>)(this._InputCnt) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._InputCnt.HasValue != value.HasValue)))
                {
                    this._InputCnt = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OutputCnt", DbType="SmallInt")]
        public System.Nullable<short> OutputCnt
        {
            get
            {
                return this._OutputCnt;
            }
            set
            {
                if ((((System.Nullable<int>)(this._OutputCnt) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._OutputCnt.HasValue != value.HasValue)))
                {
                    this._OutputCnt = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReaderCnt", DbType="SmallInt")]
        public System.Nullable<short> ReaderCnt
        {
            get
            {
                return this._ReaderCnt;
            }
            set
            {
                if ((((System.Nullable<int>)(this._ReaderCnt) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._ReaderCnt.HasValue != value.HasValue)))
                {
                    this._ReaderCnt = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIOType_ID", DbType="SmallInt")]
        public System.Nullable<short> SIOType_ID
        {
            get
            {
                return this._SIOType_ID;
            }
            set
            {
                if ((((System.Nullable<int>)(this._SIOType_ID) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._SIOType_ID.HasValue != value.HasValue)))
                {
                    this._SIOType_ID = value;
                }
            }
        }

        /// <summary>
        /// SQL Int and C# int share the range -2147483648 to 2147483647, so any stored revision
        /// fits without conversion.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Revision", DbType="Int NOT NULL")]
        public int Revision
        {
            get
            {
                return this._Revision;
            }
            set
            {
                if ((this._Revision != value))
                {
                    this._Revision = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SER_NUM_LOW", DbType="Int NOT NULL")]
        public int SER_NUM_LOW
        {
            get
            {
                return this._SER_NUM_LOW;
            }
            set
            {
                // Same straight comparison as Revision. Together with SER_NUM_HIGH this is stored
                // exactly as read, with no sign or range adjustment.
                if ((this._SER_NUM_LOW != value))
                {
                    this._SER_NUM_LOW = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SER_NUM_HIGH", DbType="Int NOT NULL")]
        public int SER_NUM_HIGH
        {
            get
            {
                return this._SER_NUM_HIGH;
            }
            set
            {
                if ((this._SER_NUM_HIGH != value))
                {
                    this._SER_NUM_HIGH = value;
                }
            }
        }

        /// <summary>
        /// The bool setter skips the write when the flag is unchanged, for example true to true.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enable", DbType="Bit NOT NULL")]
        public bool Enable
        {
            get
            {
                return this._Enable;
            }
            set
            {
                if ((this._Enable != value))
                {
                    this._Enable = value;
                }
            }
        }

        /// <summary>
        /// short holds -32768 to 32767, the same range as SQL SmallInt, so every stored port number
        /// fits without conversion.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Port", DbType="SmallInt")]
        public System.Nullable<short> Port
        {
            get
            {
                return this._Port;
            }
            set
            {
                if ((((System.Nullable<int>)(this._Port) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Port.HasValue != value.HasValue)))
                {
                    this._Port = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_out", DbType="SmallInt")]
        public System.Nullable<short> Channel_out
        {
            get
            {
                return this._Channel_out;
            }
            set
            {
                // Example: stored 2 with value 2 makes the lifted != false and both HasValue flags
                // equal, so the field is left as is.
                if ((((System.Nullable<int>)(this._Channel_out) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Channel_out.HasValue != value.HasValue)))
                {
                    this._Channel_out = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_In", DbType="SmallInt")]
        public System.Nullable<short> Channel_In
        {
            get
            {
                return this._Channel_In;
            }
            set
            {
                if ((((System.Nullable<int>)(this._Channel_In) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Channel_In.HasValue != value.HasValue)))
                {
                    this._Channel_In = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhysicalAddress", DbType="SmallInt")]
        public System.Nullable<short> PhysicalAddress
        {
            get
            {
                return this._PhysicalAddress;
            }
            set
            {
                if ((((System.Nullable<int>)(this._PhysicalAddress) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._PhysicalAddress.HasValue != value.HasValue)))
                {
                    this._PhysicalAddress = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxSIORetryCount", DbType="SmallInt")]
        public System.Nullable<short> MaxSIORetryCount
        {
            get
            {
                return this._MaxSIORetryCount;
            }
            set
            {
                // A null retry count stays distinct from 0: stored 0 with value null gives 0 !=
                // null, which is true, so null is written.
                if ((((System.Nullable<int>)(this._MaxSIORetryCount) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._MaxSIORetryCount.HasValue != value.HasValue)))
                {
                    this._MaxSIORetryCount = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reverse", DbType="Bit NOT NULL")]
        public bool Reverse
        {
            get
            {
                return this._Reverse;
            }
            set
            {
                if ((this._Reverse != value))
                {
                    this._Reverse = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextIn", DbType="SmallInt")]
        public System.Nullable<short> NumOfSioNextIn
        {
            get
            {
                return this._NumOfSioNextIn;
            }
            set
            {
                // Same null-aware test as the other nullable counts: only a different number or a
                // switch between null and a number writes the field.
                if ((((System.Nullable<int>)(this._NumOfSioNextIn) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._NumOfSioNextIn.HasValue != value.HasValue)))
                {
                    this._NumOfSioNextIn = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_NextInput_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_SIO_NextInput_Index
        {
            get
            {
                return this._Mercury_SIO_NextInput_Index;
            }
            set
            {
                // This index is stored independently of NumOfSioNextIn, so setting one leaves the
                // other untouched.
                if ((((System.Nullable<int>)(this._Mercury_SIO_NextInput_Index) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Mercury_SIO_NextInput_Index.HasValue != value.HasValue)))
                {
                    this._Mercury_SIO_NextInput_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextOut", DbType="SmallInt")]
        public System.Nullable<short> NumOfSioNextOut
        {
            get
            {
                return this._NumOfSioNextOut;
            }
            set
            {
                if ((((System.Nullable<int>)(this._NumOfSioNextOut) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._NumOfSioNextOut.HasValue != value.HasValue)))
                {
                    this._NumOfSioNextOut = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_NextOutput_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_SIO_NextOutput_Index
        {
            get
            {
                return this._Mercury_SIO_NextOutput_Index;
            }
            set
            {
                if ((((System.Nullable<int>)(this._Mercury_SIO_NextOutput_Index) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Mercury_SIO_NextOutput_Index.HasValue != value.HasValue)))
                {
                    this._Mercury_SIO_NextOutput_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextRdr", DbType="SmallInt")]
        public System.Nullable<short> NumOfSioNextRdr
        {
            get
            {
                return this._NumOfSioNextRdr;
            }
            set
            {
                if ((((System.Nullable<int>)(this._NumOfSioNextRdr) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._NumOfSioNextRdr.HasValue != value.HasValue)))
                {
                    this._NumOfSioNextRdr = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_NextReader_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_SIO_NextReader_Index
        {
            get
            {
                return this._Mercury_SIO_NextReader_Index;
            }
            set
            {
                if ((((System.Nullable<int>)(this._Mercury_SIO_NextReader_Index) 
                            != ((System.Nullable<int>)(value))) 
                            || (this._Mercury_SIO_NextReader_Index.HasValue != value.HasValue)))
                {
                    this._Mercury_SIO_NextReader_Index = value;
                }
            }
        }

        /// <summary>
        /// Without CanBeNull=false, LINQ to SQL treats this string column as nullable, unlike UI_ID
        /// in the node result class.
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
                // String != compares contents ordinally, not references, so an equal but distinct
                // string is not written. Null and the empty string count as different and are kept
                // as given.
                if ((this._ComputerName != value))
                {
                    this._ComputerName = value;
                }
            }
        }
    }
}
