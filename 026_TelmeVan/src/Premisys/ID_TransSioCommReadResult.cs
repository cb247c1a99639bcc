/*
 * Carries one row of a LINQ to SQL result that pairs a required transaction number with thirteen
 * optional numeric columns. When rows are loaded, LINQ to SQL writes each value straight into the
 * private field named by the Column attribute's Storage, so the property setters run only when
 * other code assigns them. Every column except Transaction_ID lacks NOT NULL and is typed as a
 * nullable, so a SQL NULL shows up as null instead of zero.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq.Mapping;

    public class ID_TransSioCommReadResult
    {
        private long _Transaction_ID;

        private short? _Comm_Sts;

        private short? _Revision;

        private int? _Ser_Num;

        private short? _Model;

        private short? _ExtendedInfoValid;

        private short? _HardwareID;

        private short? _HardwareRevision;

        private short? _ProductID;

        private short? _ProductVersion;

        private short? _FirmwareBoot;

        private short? _FirmwareLoader;

        private short? _FirmwareAppCode;

        private short? _OEMCode;

        /// <summary>
        /// The body is empty because every field starts at its default: 0 for Transaction_ID and
        /// null for the nullable ones.
        /// </summary>
        public ID_TransSioCommReadResult()
        {
        }

        /// <summary>
        /// BigInt NOT NULL maps to a non-nullable long, so the column can never be NULL and a new
        /// instance reads 0 until a value is set.
        /// </summary>
        [Column(Storage = "_Transaction_ID", DbType = "BigInt NOT NULL")]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                // Assigns only when the value differs; the class raises no change events, so
                // skipping equal values has no other effect.
                if ((this._Transaction_ID != value))
                {
                    this._Transaction_ID = value;
                }
            }
        }

        [Column(Storage = "_Comm_Sts", DbType = "SmallInt")]
        public short? Comm_Sts
        {
            get
            {
                return this._Comm_Sts;
            }
            set
            {
                // Uses lifted comparison on short?: with the field at 3 and value null, 3 != null
                // is true and the field becomes null, while null != null is false, so nothing is
                // written.
                if ((this._Comm_Sts != value))
                {
                    this._Comm_Sts = value;
                }
            }
        }

        [Column(Storage = "_Revision", DbType = "SmallInt")]
        public short? Revision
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

        /// <summary>
        /// This is the only Int column in this class, so Ser_Num is int? rather than short? and can
        /// hold values beyond the 16-bit range of -32768 to 32767.
        /// </summary>
        [Column(Storage = "_Ser_Num", DbType = "Int")]
        public int? Ser_Num
        {
            get
            {
                return this._Ser_Num;
            }
            set
            {
                if ((this._Ser_Num != value))
                {
                    this._Ser_Num = value;
                }
            }
        }

        /// <summary>
        /// Model is kept as its raw SmallInt number, and this class does not map it to any name.
        /// </summary>
        [Column(Storage = "_Model", DbType = "SmallInt")]
        public short? Model
        {
            get
            {
                return this._Model;
            }
            set
            {
                if ((this._Model != value))
                {
                    this._Model = value;
                }
            }
        }

        /// <summary>
        /// The column is a SmallInt rather than a Bit, so any 16-bit number can arrive here, not
        /// just 0 or 1.
        /// </summary>
        [Column(Storage = "_ExtendedInfoValid", DbType = "SmallInt")]
        public short? ExtendedInfoValid
        {
            get
            {
                return this._ExtendedInfoValid;
            }
            set
            {
                if ((this._ExtendedInfoValid != value))
                {
                    this._ExtendedInfoValid = value;
                }
            }
        }

        [Column(Storage = "_HardwareID", DbType = "SmallInt")]
        public short? HardwareID
        {
            get
            {
                return this._HardwareID;
            }
            set
            {
                if ((this._HardwareID != value))
                {
                    this._HardwareID = value;
                }
            }
        }

        [Column(Storage = "_HardwareRevision", DbType = "SmallInt")]
        public short? HardwareRevision
        {
            get
            {
                return this._HardwareRevision;
            }
            set
            {
                if ((this._HardwareRevision != value))
                {
                    this._HardwareRevision = value;
                }
            }
        }

        [Column(Storage = "_ProductID", DbType = "SmallInt")]
        public short? ProductID
        {
            get
            {
                return this._ProductID;
            }
            set
            {
                if ((this._ProductID != value))
                {
                    this._ProductID = value;
                }
            }
        }

        [Column(Storage = "_ProductVersion", DbType = "SmallInt")]
        public short? ProductVersion
        {
            get
            {
                return this._ProductVersion;
            }
            set
            {
                if ((this._ProductVersion != value))
                {
                    this._ProductVersion = value;
                }
            }
        }

        /// <summary>
        /// FirmwareBoot, FirmwareLoader and FirmwareAppCode are three separate SmallInt columns,
        /// and each can be null independently of the others.
        /// </summary>
        [Column(Storage = "_FirmwareBoot", DbType = "SmallInt")]
        public short? FirmwareBoot
        {
            get
            {
                return this._FirmwareBoot;
            }
            set
            {
                if ((this._FirmwareBoot != value))
                {
                    this._FirmwareBoot = value;
                }
            }
        }

        [Column(Storage = "_FirmwareLoader", DbType = "SmallInt")]
        public short? FirmwareLoader
        {
            get
            {
                return this._FirmwareLoader;
            }
            set
            {
                if ((this._FirmwareLoader != value))
                {
                    this._FirmwareLoader = value;
                }
            }
        }

        [Column(Storage = "_FirmwareAppCode", DbType = "SmallInt")]
        public short? FirmwareAppCode
        {
            get
            {
                return this._FirmwareAppCode;
            }
            set
            {
                if ((this._FirmwareAppCode != value))
                {
                    this._FirmwareAppCode = value;
                }
            }
        }

        /// <summary>
        /// This is the last of the optional columns; like the others, its setter makes no range or
        /// consistency check against the other fields.
        /// </summary>
        [Column(Storage = "_OEMCode", DbType = "SmallInt")]
        public short? OEMCode
        {
            get
            {
                return this._OEMCode;
            }
            set
            {
                if ((this._OEMCode != value))
                {
                    this._OEMCode = value;
                }
            }
        }
    }
}
