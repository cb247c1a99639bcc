/*
 * Holds one query result row: a non-null 64-bit Transaction_ID plus twenty-two nullable 16-bit
 * values named Mask_Count, NumActiveMonitorPoints, MP1 to MP10 and Type1 to Type10. Each public
 * property is bound to its private field by a ColumnAttribute whose Storage names that field, so
 * LINQ to SQL fills the fields directly and the setters run only when other code assigns. Every
 * setter compares the incoming value with the stored one and, only on a difference, calls its
 * Changing hook, stores the value, then calls its Changed hook. All hooks, and OnCreated from the
 * constructor, are partial methods that a matching partial class may implement.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    using System;
    
    
    public partial class ID_TransMPGReadResult {
        
        /// <summary>
        /// Non-nullable because the column is declared BigInt NOT NULL; a fresh instance holds 0
        /// until a row or a caller sets it.
        /// </summary>
        private long _Transaction_ID;
        
        /// <summary>
        /// Nullable so a database NULL survives the read: a row with NULL in this column reads back
        /// as null, not 0, and the two stay distinct.
        /// </summary>
        private System.Nullable<short> _Mask_Count;
        
        /// <summary>
        /// Like every short field here it spans -32768 to 32767 and is null when the SmallInt
        /// column is NULL; nothing in this class checks it against how many MP slots are filled.
        /// </summary>
        private System.Nullable<short> _NumActiveMonitorPoints;
        
        /// <summary>
        /// MP1 through MP10 are ten parallel nullable slots, each mapped to its own SmallInt
        /// column; nothing in this class links an MP slot to the Type slot with the same number.
        /// </summary>
        private System.Nullable<short> _MP1;
        
        private System.Nullable<short> _MP2;
        
        private System.Nullable<short> _MP3;
        
        private System.Nullable<short> _MP4;
        
        private System.Nullable<short> _MP5;
        
        private System.Nullable<short> _MP6;
        
        private System.Nullable<short> _MP7;
        
        private System.Nullable<short> _MP8;
        
        private System.Nullable<short> _MP9;
        
        private System.Nullable<short> _MP10;
        
        /// <summary>
        /// Type1 through Type10 have the same shape as the MP slots: ten nullable SmallInt columns,
        /// each read and written on its own.
        /// </summary>
        private System.Nullable<short> _Type1;
        
        private System.Nullable<short> _Type2;
        
        private System.Nullable<short> _Type3;
        
        private System.Nullable<short> _Type4;
        
        private System.Nullable<short> _Type5;
        
        private System.Nullable<short> _Type6;
        
        private System.Nullable<short> _Type7;
        
        private System.Nullable<short> _Type8;
        
        private System.Nullable<short> _Type9;
        
        private System.Nullable<short> _Type10;
        
        /// <summary>
        /// The constructor only calls OnCreated, so any defaults an implementation sets there are
        /// in place before LINQ to SQL or an object initializer fills the fields.
        /// </summary>
        public ID_TransMPGReadResult() {
            OnCreated();
        }
        
        /// <summary>
        /// Storage points LINQ to SQL at _Transaction_ID, so reading a row writes the field
        /// directly and skips this setter and its hooks; BigInt NOT NULL matches the non-nullable
        /// long.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
        public long Transaction_ID {
            get {
                return this._Transaction_ID;
            }
            set {
                // Equality guard: assigning the value already held, e.g. 42 over 42, leaves the
                // setter without calling either hook.
                if ((this._Transaction_ID != value)) {
                    // Changing runs before the store, so a hook sees the new value as its argument
                    // while the property still returns the old one; a hook that throws leaves the
                    // field unchanged.
                    this.OnTransaction_IDChanging(value);
                    this._Transaction_ID = value;
                    // Changed runs after the store, so a hook reading Transaction_ID here gets the
                    // new value.
                    this.OnTransaction_IDChanged();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mask_Count", DbType="SmallInt")]
        public System.Nullable<short> Mask_Count {
            get {
                return this._Mask_Count;
            }
            set {
                // Lifted != on Nullable<short>: null over null counts as equal and skips the
                // hooks, while null over 0, or 0 over null, counts as a change and fires them.
                if ((this._Mask_Count != value)) {
                    this.OnMask_CountChanging(value);
                    this._Mask_Count = value;
                    this.OnMask_CountChanged();
                }
            }
        }
        
        /// <summary>
        /// The Storage string must name an existing field exactly; since it is plain text, a
        /// renamed field would surface only when LINQ to SQL builds its mapping, not at build time.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumActiveMonitorPoints", DbType="SmallInt")]
        public System.Nullable<short> NumActiveMonitorPoints {
            get {
                return this._NumActiveMonitorPoints;
            }
            set {
                if ((this._NumActiveMonitorPoints != value)) {
                    // Same order as every other setter: the hook runs first, then the store, then
                    // the Changed hook.
                    this.OnNumActiveMonitorPointsChanging(value);
                    this._NumActiveMonitorPoints = value;
                    this.OnNumActiveMonitorPointsChanged();
                }
            }
        }
        
        /// <summary>
        /// MP1 maps to the SmallInt column of the same name through _MP1; a NULL there keeps MP1
        /// null, and a value outside short range cannot come from a SmallInt column.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP1", DbType="SmallInt")]
        public System.Nullable<short> MP1 {
            get {
                return this._MP1;
            }
            set {
                // Clearing MP1 from 7 to null passes this guard, because 7 and null compare
                // unequal, and so calls OnMP1Changing(null).
                if ((this._MP1 != value)) {
                    this.OnMP1Changing(value);
                    this._MP1 = value;
                    this.OnMP1Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP2", DbType="SmallInt")]
        public System.Nullable<short> MP2 {
            get {
                return this._MP2;
            }
            set {
                if ((this._MP2 != value)) {
                    this.OnMP2Changing(value);
                    this._MP2 = value;
                    this.OnMP2Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP3", DbType="SmallInt")]
        public System.Nullable<short> MP3 {
            get {
                return this._MP3;
            }
            set {
                if ((this._MP3 != value)) {
                    this.OnMP3Changing(value);
                    this._MP3 = value;
                    this.OnMP3Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP4", DbType="SmallInt")]
        public System.Nullable<short> MP4 {
            get {
                return this._MP4;
            }
            set {
                if ((this._MP4 != value)) {
                    this.OnMP4Changing(value);
                    this._MP4 = value;
                    this.OnMP4Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP5", DbType="SmallInt")]
        public System.Nullable<short> MP5 {
            get {
                return this._MP5;
            }
            set {
                if ((this._MP5 != value)) {
                    this.OnMP5Changing(value);
                    this._MP5 = value;
                    this.OnMP5Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP6", DbType="SmallInt")]
        public System.Nullable<short> MP6 {
            get {
                return this._MP6;
            }
            set {
                if ((this._MP6 != value)) {
                    this.OnMP6Changing(value);
                    this._MP6 = value;
                    this.OnMP6Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP7", DbType="SmallInt")]
        public System.Nullable<short> MP7 {
            get {
                return this._MP7;
            }
            set {
                if ((this._MP7 != value)) {
                    this.OnMP7Changing(value);
                    this._MP7 = value;
                    this.OnMP7Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP8", DbType="SmallInt")]
        public System.Nullable<short> MP8 {
            get {
                return this._MP8;
            }
            set {
                if ((this._MP8 != value)) {
                    this.OnMP8Changing(value);
                    this._MP8 = value;
                    this.OnMP8Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP9", DbType="SmallInt")]
        public System.Nullable<short> MP9 {
            get {
                return this._MP9;
            }
            set {
                if ((this._MP9 != value)) {
                    this.OnMP9Changing(value);
                    this._MP9 = value;
                    this.OnMP9Changed();
                }
            }
        }
        
        /// <summary>
        /// MP10 is the last MP slot; the class offers no indexed or collection view over MP1 to
        /// MP10, so code that walks them must name each property in turn.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP10", DbType="SmallInt")]
        public System.Nullable<short> MP10 {
            get {
                return this._MP10;
            }
            set {
                // As with the other slots, setting MP10 to its current value, including null over
                // null, changes nothing and fires no hook.
                if ((this._MP10 != value)) {
                    this.OnMP10Changing(value);
                    this._MP10 = value;
                    this.OnMP10Changed();
                }
            }
        }
        
        /// <summary>
        /// Type1 maps to its own SmallInt column through _Type1, with the same null handling as the
        /// MP slots.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type1", DbType="SmallInt")]
        public System.Nullable<short> Type1 {
            get {
                return this._Type1;
            }
            set {
                // Setting Type1 to 3 when it holds 3 is skipped; setting it to 3 when it holds
                // null fires both hooks.
                if ((this._Type1 != value)) {
                    this.OnType1Changing(value);
                    this._Type1 = value;
                    this.OnType1Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type2", DbType="SmallInt")]
        public System.Nullable<short> Type2 {
            get {
                return this._Type2;
            }
            set {
                if ((this._Type2 != value)) {
                    this.OnType2Changing(value);
                    this._Type2 = value;
                    this.OnType2Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type3", DbType="SmallInt")]
        public System.Nullable<short> Type3 {
            get {
                return this._Type3;
            }
            set {
                if ((this._Type3 != value)) {
                    this.OnType3Changing(value);
                    this._Type3 = value;
                    this.OnType3Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type4", DbType="SmallInt")]
        public System.Nullable<short> Type4 {
            get {
                return this._Type4;
            }
            set {
                if ((this._Type4 != value)) {
                    this.OnType4Changing(value);
                    this._Type4 = value;
                    this.OnType4Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type5", DbType="SmallInt")]
        public System.Nullable<short> Type5 {
            get {
                return this._Type5;
            }
            set {
                if ((this._Type5 != value)) {
                    this.OnType5Changing(value);
                    this._Type5 = value;
                    this.OnType5Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type6", DbType="SmallInt")]
        public System.Nullable<short> Type6 {
            get {
                return this._Type6;
            }
            set {
                if ((this._Type6 != value)) {
                    this.OnType6Changing(value);
                    this._Type6 = value;
                    this.OnType6Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type7", DbType="SmallInt")]
        public System.Nullable<short> Type7 {
            get {
                return this._Type7;
            }
            set {
                if ((this._Type7 != value)) {
                    this.OnType7Changing(value);
                    this._Type7 = value;
                    this.OnType7Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type8", DbType="SmallInt")]
        public System.Nullable<short> Type8 {
            get {
                return this._Type8;
            }
            set {
                if ((this._Type8 != value)) {
                    this.OnType8Changing(value);
                    this._Type8 = value;
                    this.OnType8Changed();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type9", DbType="SmallInt")]
        public System.Nullable<short> Type9 {
            get {
                return this._Type9;
            }
            set {
                if ((this._Type9 != value)) {
                    this.OnType9Changing(value);
                    this._Type9 = value;
                    this.OnType9Changed();
                }
            }
        }
        
        /// <summary>
        /// Type10 is the last mapped property; the class maps twenty-three columns in all, counting
        /// Transaction_ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type10", DbType="SmallInt")]
        public System.Nullable<short> Type10 {
            get {
                return this._Type10;
            }
            set {
                if ((this._Type10 != value)) {
                    this.OnType10Changing(value);
                    this._Type10 = value;
                    this.OnType10Changed();
                }
            }
        }
        
        /// <summary>
        /// OnCreated and every Changing and Changed pair below are partial void methods: with no
        /// implementing declaration the language drops them along with every call to them, so the
        /// setters then only compare and store.
        /// </summary>
        partial void OnCreated();
        
        /// <summary>
        /// Changing hooks receive the incoming value but, being void, cannot replace it; they can
        /// inspect it or throw to stop the store.
        /// </summary>
        partial void OnTransaction_IDChanging(long value);
        
        /// <summary>
        /// Changed hooks take no argument; they read the new value back through the property.
        /// </summary>
        partial void OnTransaction_IDChanged();
        
        partial void OnMask_CountChanging(System.Nullable<short> value);
        
        partial void OnMask_CountChanged();
        
        partial void OnNumActiveMonitorPointsChanging(System.Nullable<short> value);
        
        partial void OnNumActiveMonitorPointsChanged();
        
        /// <summary>
        /// MP and Type hooks take Nullable&lt;short&gt;, so an implementation must accept null
        /// arriving as the new value.
        /// </summary>
        partial void OnMP1Changing(System.Nullable<short> value);
        
        partial void OnMP1Changed();
        
        partial void OnMP2Changing(System.Nullable<short> value);
        
        partial void OnMP2Changed();
        
        partial void OnMP3Changing(System.Nullable<short> value);
        
        partial void OnMP3Changed();
        
        partial void OnMP4Changing(System.Nullable<short> value);
        
        partial void OnMP4Changed();
        
        partial void OnMP5Changing(System.Nullable<short> value);
        
        partial void OnMP5Changed();
        
        partial void OnMP6Changing(System.Nullable<short> value);
        
        partial void OnMP6Changed();
        
        partial void OnMP7Changing(System.Nullable<short> value);
        
        partial void OnMP7Changed();
        
        partial void OnMP8Changing(System.Nullable<short> value);
        
        partial void OnMP8Changed();
        
        partial void OnMP9Changing(System.Nullable<short> value);
        
        partial void OnMP9Changed();
        
        partial void OnMP10Changing(System.Nullable<short> value);
        
        partial void OnMP10Changed();
        
        partial void OnType1Changing(System.Nullable<short> value);
        
        partial void OnType1Changed();
        
        partial void OnType2Changing(System.Nullable<short> value);
        
        partial void OnType2Changed();
        
        partial void OnType3Changing(System.Nullable<short> value);
        
        partial void OnType3Changed();
        
        partial void OnType4Changing(System.Nullable<short> value);
        
        partial void OnType4Changed();
        
        partial void OnType5Changing(System.Nullable<short> value);
        
        partial void OnType5Changed();
        
        partial void OnType6Changing(System.Nullable<short> value);
        
        partial void OnType6Changed();
        
        partial void OnType7Changing(System.Nullable<short> value);
        
        partial void OnType7Changed();
        
        partial void OnType8Changing(System.Nullable<short> value);
        
        partial void OnType8Changed();
        
        partial void OnType9Changing(System.Nullable<short> value);
        
        partial void OnType9Changed();
        
        partial void OnType10Changing(System.Nullable<short> value);
        
        /// <summary>
        /// Last hook pair; an implementation of any hook must match its signature here exactly, or
        /// it does not bind to the declaration.
        /// </summary>
        partial void OnType10Changed();
    }
}
