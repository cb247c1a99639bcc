/*
 * Holds one row returned for ID_Command_5304: each public property is tied by a ColumnAttribute to
 * a result column of the same name. Its Storage setting tells LINQ to SQL which private field to
 * fill directly when it builds the object from a row. The class has no logic beyond get and set,
 * so callers simply read the values after materialization or assign them by hand. The DbType
 * strings also fix nullability: NOT NULL columns map to plain short, long or int, and the others
 * map to Nullable types, string or Binary.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    /// <summary>
    /// Has only the default constructor, so every field starts at its type default (0 for value
    /// types, null for Nullable, string and Binary) until a row or a caller fills it.
    /// </summary>
    public class ID_Command_5304Result {
        /// <summary>
        /// The column is SmallInt NOT NULL and the field is a plain short, so it can never hold
        /// null and reads 0 on an instance nobody has filled.
        /// </summary>
        private short _SCP_ID;

        /// <summary>
        /// Nullable because the column allows NULL; a database NULL arrives as a Nullable with no
        /// value, not as 0.
        /// </summary>
        private System.Nullable<short> _Flags;

        /// <summary>
        /// BigInt maps to a 64-bit long, so card numbers wider than an int fit without truncation.
        /// </summary>
        private long _Card_Number;

        private System.Nullable<short> _Issue_Code;

        /// <summary>
        /// The database caps this at 15 characters; the class itself checks no length and holds
        /// null when the column is NULL.
        /// </summary>
        private string _PinNumber;

        /// <summary>
        /// Binary wraps the raw bytes of a VarBinary(64) column, at most 64 bytes from the
        /// database; nothing in this class reads or splits them.
        /// </summary>
        private Binary _AccessLevels;

        private System.Nullable<short> _APB_Location;

        private System.Nullable<short> _Use_Count;

        /// <summary>
        /// ActTimeSecs and DeActTimeSecs are both Int NOT NULL, so each holds the stored number as
        /// is, with no conversion, and 0 when unset.
        /// </summary>
        private int _ActTimeSecs;

        private int _DeActTimeSecs;

        /// <summary>
        /// The offset is a nullable int while Vacation_Days below is a non-nullable short, so a row
        /// can carry a day count with no offset, but never an offset with a NULL count.
        /// </summary>
        private System.Nullable<int> _VacDayOffset;

        private short _Vacation_Days;

        private System.Nullable<int> _TempDayOffset;

        private short _TemporaryUpgrade_Days;

        /// <summary>
        /// userlevel (VarBinary(16)) and alvlprec (VarBinary(128)) are opaque byte blocks here,
        /// like AccessLevels, just with different size caps.
        /// </summary>
        private Binary _userlevel;

        private Binary _alvlprec;

        private System.Nullable<short> _Asset_Group;

        private string _ComputerName;

        public ID_Command_5304Result() {
        }

        /// <summary>
        /// Because Storage names _SCP_ID, LINQ to SQL writes the field directly when reading a row,
        /// so this setter runs only when code assigns the property.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
        public short SCP_ID {
            get {
                return this._SCP_ID;
            }
            set {
                // The assignment happens only when the new value differs; there is no change
                // notification, so skipping an equal value leaves the object exactly as assigning
                // would.
                if ((this._SCP_ID != value)) {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Flags", DbType="SmallInt")]
        public System.Nullable<short> Flags {
            get {
                return this._Flags;
            }
            set {
                // Lifted != on Nullable<short> counts null and null as equal but null and 3 as
                // different, so assigning null over 3 does store null.
                if ((this._Flags != value)) {
                    this._Flags = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt NOT NULL")]
        public long Card_Number {
            get {
                return this._Card_Number;
            }
            set {
                if ((this._Card_Number != value)) {
                    this._Card_Number = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Issue_Code", DbType="SmallInt")]
        public System.Nullable<short> Issue_Code {
            get {
                return this._Issue_Code;
            }
            set {
                if ((this._Issue_Code != value)) {
                    this._Issue_Code = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PinNumber", DbType="NVarChar(15)")]
        public string PinNumber {
            get {
                return this._PinNumber;
            }
            set {
                // String != compares contents, so assigning a different string object with the
                // same characters skips the store.
                if ((this._PinNumber != value)) {
                    this._PinNumber = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessLevels", DbType="VarBinary(64)")]
        public Binary AccessLevels {
            get {
                return this._AccessLevels;
            }
            set {
                // Binary defines its own != that compares byte contents, so an equal byte sequence
                // in a new Binary object does not replace the stored one.
                if ((this._AccessLevels != value)) {
                    this._AccessLevels = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_APB_Location", DbType="SmallInt")]
        public System.Nullable<short> APB_Location {
            get {
                return this._APB_Location;
            }
            set {
                if ((this._APB_Location != value)) {
                    this._APB_Location = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Use_Count", DbType="SmallInt")]
        public System.Nullable<short> Use_Count {
            get {
                return this._Use_Count;
            }
            set {
                if ((this._Use_Count != value)) {
                    this._Use_Count = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ActTimeSecs", DbType="Int NOT NULL")]
        public int ActTimeSecs {
            get {
                return this._ActTimeSecs;
            }
            set {
                if ((this._ActTimeSecs != value)) {
                    this._ActTimeSecs = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DeActTimeSecs", DbType="Int NOT NULL")]
        public int DeActTimeSecs {
            get {
                return this._DeActTimeSecs;
            }
            set {
                if ((this._DeActTimeSecs != value)) {
                    this._DeActTimeSecs = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_VacDayOffset", DbType="Int")]
        public System.Nullable<int> VacDayOffset {
            get {
                return this._VacDayOffset;
            }
            set {
                if ((this._VacDayOffset != value)) {
                    this._VacDayOffset = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Vacation_Days", DbType="SmallInt NOT NULL")]
        public short Vacation_Days {
            get {
                return this._Vacation_Days;
            }
            set {
                if ((this._Vacation_Days != value)) {
                    this._Vacation_Days = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TempDayOffset", DbType="Int")]
        public System.Nullable<int> TempDayOffset {
            get {
                return this._TempDayOffset;
            }
            set {
                if ((this._TempDayOffset != value)) {
                    this._TempDayOffset = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TemporaryUpgrade_Days", DbType="SmallInt NOT NULL")]
        public short TemporaryUpgrade_Days {
            get {
                return this._TemporaryUpgrade_Days;
            }
            set {
                if ((this._TemporaryUpgrade_Days != value)) {
                    this._TemporaryUpgrade_Days = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_userlevel", DbType="VarBinary(16)")]
        public Binary userlevel {
            get {
                return this._userlevel;
            }
            set {
                if ((this._userlevel != value)) {
                    this._userlevel = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_alvlprec", DbType="VarBinary(128)")]
        public Binary alvlprec {
            get {
                return this._alvlprec;
            }
            set {
                if ((this._alvlprec != value)) {
                    this._alvlprec = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Asset_Group", DbType="SmallInt")]
        public System.Nullable<short> Asset_Group {
            get {
                return this._Asset_Group;
            }
            set {
                if ((this._Asset_Group != value)) {
                    this._Asset_Group = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
        public string ComputerName {
            get {
                return this._ComputerName;
            }
            set {
                if ((this._ComputerName != value)) {
                    this._ComputerName = value;
                }
            }
        }
    }
}
