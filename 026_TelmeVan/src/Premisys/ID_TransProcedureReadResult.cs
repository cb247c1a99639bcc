/*
 * Holds a result row with one column, a non-null 64-bit Transaction_ID, bound by a ColumnAttribute
 * Storage name so LINQ to SQL fills the field directly. The setter fires its Changing and Changed
 * hooks only when the value differs, and those hooks, like OnCreated, are dropped if no partial
 * implementation exists.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    
    
    public partial class ID_TransProcedureReadResult {
        
        private long _Transaction_ID;
        
        public ID_TransProcedureReadResult() {
            OnCreated();
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
        public long Transaction_ID {
            get {
                return this._Transaction_ID;
            }
            set {
                // Assigning the value already held returns without calling either hook.
                if ((this._Transaction_ID != value)) {
                    this.OnTransaction_IDChanging(value);
                    this._Transaction_ID = value;
                    this.OnTransaction_IDChanged();
                }
            }
        }
        
        partial void OnCreated();
        
        partial void OnTransaction_IDChanging(long value);
        
        partial void OnTransaction_IDChanged();
    }
}
