/*
 * Holds one row describing a data type: a required BigInt DataType_ID and NVarChar(50) SQLName,
 * then optional descriptive text, Bit flags, size defaults, a one-character qualifier and two
 * Variant bounds. LINQ to SQL fills each field named by Storage from the column of the same name.
 * Every Bit column maps to Nullable<bool>, so a flag can be true, false or unset. The class only
 * stores these values and does not check them against each other, for example minimum against
 * maximum.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_DataTypeReadResult {
        /// <summary>
        /// BigInt NOT NULL maps to a plain long, so the ID is 0 on an unfilled instance.
        /// </summary>
        private long _DataType_ID;

        private string _SQLName;

        private string _Description;

        private string _WizardText;

        /// <summary>
        /// ShowScale, ShowPrecision, ShowLength, ShowAllowNulls and ShowDefault are nullable bools;
        /// code testing them must treat null separately, since a null bool? is neither true nor
        /// false in an if.
        /// </summary>
        private System.Nullable<bool> _ShowScale;

        private System.Nullable<bool> _ShowPrecision;

        private System.Nullable<bool> _ShowLength;

        private System.Nullable<bool> _ShowAllowNulls;

        private System.Nullable<bool> _ShowDefault;

        /// <summary>
        /// SQL2000 and SQL2005 are further nullable Bit flags stored as given; this class attaches
        /// no behaviour to them.
        /// </summary>
        private System.Nullable<bool> _SQL2000;

        private System.Nullable<bool> _SQL2005;

        /// <summary>
        /// A nullable SmallInt; null here means the column was NULL, not 0.
        /// </summary>
        private System.Nullable<short> _ReqdDbVersion;

        private string _DotNetType;

        /// <summary>
        /// Variant columns can hold values of different SQL types, so MinimumValue and MaximumValue
        /// are typed object and arrive boxed; callers must check or cast the runtime type before
        /// use.
        /// </summary>
        private object _MinimumValue;

        private object _MaximumValue;

        private System.Nullable<int> _FixedLength;

        /// <summary>
        /// MaximumLength is a nullable long, wider than the int used by FixedLength and
        /// DefaultLength, so it can hold lengths beyond the int range.
        /// </summary>
        private System.Nullable<long> _MaximumLength;

        private System.Nullable<int> _DefaultLength;

        private System.Nullable<int> _DefaultScale;

        private System.Nullable<int> _DefaultPrecision;

        /// <summary>
        /// Maps an NChar(1) column to Nullable&lt;char&gt;: one character when present, no value
        /// when the column is NULL.
        /// </summary>
        private System.Nullable<char> _TextQualifier;

        private System.Nullable<bool> _Alterable;

        public ID_DataTypeReadResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DataType_ID", DbType="BigInt NOT NULL")]
        public long DataType_ID {
            get {
                return this._DataType_ID;
            }
            set {
                if ((this._DataType_ID != value)) {
                    this._DataType_ID = value;
                }
            }
        }

        /// <summary>
        /// CanBeNull=false marks SQLName as never NULL in the result; the database caps it at 50
        /// characters.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQLName", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string SQLName {
            get {
                return this._SQLName;
            }
            set {
                if ((this._SQLName != value)) {
                    this._SQLName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
        public string Description {
            get {
                return this._Description;
            }
            set {
                if ((this._Description != value)) {
                    this._Description = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WizardText", DbType="NVarChar(255)")]
        public string WizardText {
            get {
                return this._WizardText;
            }
            set {
                if ((this._WizardText != value)) {
                    this._WizardText = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowScale", DbType="Bit")]
        public System.Nullable<bool> ShowScale {
            get {
                return this._ShowScale;
            }
            set {
                // Lifted != on bool? treats null, true and false as three distinct values, so
                // switching null to false does store false.
                if ((this._ShowScale != value)) {
                    this._ShowScale = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowPrecision", DbType="Bit")]
        public System.Nullable<bool> ShowPrecision {
            get {
                return this._ShowPrecision;
            }
            set {
                if ((this._ShowPrecision != value)) {
                    this._ShowPrecision = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowLength", DbType="Bit")]
        public System.Nullable<bool> ShowLength {
            get {
                return this._ShowLength;
            }
            set {
                if ((this._ShowLength != value)) {
                    this._ShowLength = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowAllowNulls", DbType="Bit")]
        public System.Nullable<bool> ShowAllowNulls {
            get {
                return this._ShowAllowNulls;
            }
            set {
                if ((this._ShowAllowNulls != value)) {
                    this._ShowAllowNulls = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowDefault", DbType="Bit")]
        public System.Nullable<bool> ShowDefault {
            get {
                return this._ShowDefault;
            }
            set {
                if ((this._ShowDefault != value)) {
                    this._ShowDefault = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL2000", DbType="Bit")]
        public System.Nullable<bool> SQL2000 {
            get {
                return this._SQL2000;
            }
            set {
                if ((this._SQL2000 != value)) {
                    this._SQL2000 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL2005", DbType="Bit")]
        public System.Nullable<bool> SQL2005 {
            get {
                return this._SQL2005;
            }
            set {
                if ((this._SQL2005 != value)) {
                    this._SQL2005 = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReqdDbVersion", DbType="SmallInt")]
        public System.Nullable<short> ReqdDbVersion {
            get {
                return this._ReqdDbVersion;
            }
            set {
                if ((this._ReqdDbVersion != value)) {
                    this._ReqdDbVersion = value;
                }
            }
        }

        /// <summary>
        /// A plain string limited to 50 characters by the database; this class does not turn it
        /// into a Type.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DotNetType", DbType="VarChar(50)")]
        public string DotNetType {
            get {
                return this._DotNetType;
            }
            set {
                if ((this._DotNetType != value)) {
                    this._DotNetType = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MinimumValue", DbType="Variant")]
        public object MinimumValue {
            get {
                return this._MinimumValue;
            }
            set {
                // For object, != compares references, so assigning a separately boxed equal value
                // such as a new boxed 5 still counts as different and is stored.
                if ((this._MinimumValue != value)) {
                    this._MinimumValue = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaximumValue", DbType="Variant")]
        public object MaximumValue {
            get {
                return this._MaximumValue;
            }
            set {
                if ((this._MaximumValue != value)) {
                    this._MaximumValue = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FixedLength", DbType="Int")]
        public System.Nullable<int> FixedLength {
            get {
                return this._FixedLength;
            }
            set {
                if ((this._FixedLength != value)) {
                    this._FixedLength = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaximumLength", DbType="BigInt")]
        public System.Nullable<long> MaximumLength {
            get {
                return this._MaximumLength;
            }
            set {
                if ((this._MaximumLength != value)) {
                    this._MaximumLength = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultLength", DbType="Int")]
        public System.Nullable<int> DefaultLength {
            get {
                return this._DefaultLength;
            }
            set {
                if ((this._DefaultLength != value)) {
                    this._DefaultLength = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultScale", DbType="Int")]
        public System.Nullable<int> DefaultScale {
            get {
                return this._DefaultScale;
            }
            set {
                if ((this._DefaultScale != value)) {
                    this._DefaultScale = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultPrecision", DbType="Int")]
        public System.Nullable<int> DefaultPrecision {
            get {
                return this._DefaultPrecision;
            }
            set {
                if ((this._DefaultPrecision != value)) {
                    this._DefaultPrecision = value;
                }
            }
        }

        /// <summary>
        /// Nullable&lt;char&gt; != compares the character values, so assigning 'x' over 'x' skips
        /// the store, while null over 'x' replaces it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TextQualifier", DbType="NChar(1)")]
        public System.Nullable<char> TextQualifier {
            get {
                return this._TextQualifier;
            }
            set {
                if ((this._TextQualifier != value)) {
                    this._TextQualifier = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alterable", DbType="Bit")]
        public System.Nullable<bool> Alterable {
            get {
                return this._Alterable;
            }
            set {
                if ((this._Alterable != value)) {
                    this._Alterable = value;
                }
            }
        }
    }
}
