/*
 * Holds a result row with a non-null 64-bit Transaction_ID and a nullable 16-bit Rex_Number, each
 * bound to its private field by a ColumnAttribute Storage name so LINQ to SQL sets the fields
 * without running the setters. Each setter stores the value and fires its Changing hook, then its
 * Changed hook, only when the value actually changes.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    using System;
    
    
    public partial class ID_TransREXReadResult {
        
        private long _Transaction_ID;
        
        /// <summary>
        /// Null here means the SmallInt column was NULL, while 0 is a real stored value.
        /// </summary>
        private System.Nullable<short> _Rex_Number;
        
        public ID_TransREXReadResult() {
            OnCreated();
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
        public long Transaction_ID {
            get {
                return this._Transaction_ID;
            }
            set {
                if ((this._Transaction_ID != value)) {
                    this.OnTransaction_IDChanging(value);
                    this._Transaction_ID = value;
                    this.OnTransaction_IDChanged();
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rex_Number", DbType="SmallInt")]
        public System.Nullable<short> Rex_Number {
            get {
                return this._Rex_Number;
            }
            set {
                // Lifted comparison: null over null counts as no change and skips the hooks, while
                // null over 5 counts as a change and fires them.
                if ((this._Rex_Number != value)) {
                    this.OnRex_NumberChanging(value);
                    this._Rex_Number = value;
                    this.OnRex_NumberChanged();
                }
            }
        }
        
        partial void OnCreated();
        
        partial void OnTransaction_IDChanging(long value);
        
        partial void OnTransaction_IDChanged();
        
        partial void OnRex_NumberChanging(System.Nullable<short> value);
        
        partial void OnRex_NumberChanged();
    }
}
