/*
 * Holds one LINQ to SQL result row of activity figures for a single point. The row carries an
 * optional namespace and node ID pair, a transaction count, a non-Unicode name, a short HighLow
 * text, a one-decimal percentage, a Unicode controller name, and a second count. All columns are
 * nullable, so any of them can come back empty. LINQ to SQL fills the private fields through
 * Storage, and the properties only expose them.
 */
namespace TelmeVan.Premisys {
    
    
    public class DASH_PointActivityResult {
        
        /// <summary>
        /// Here NameSpace_ID and Node_ID are nullable, matching SmallInt columns that lack NOT
        /// NULL, so a row may carry no node identity at all.
        /// </summary>
        private System.Nullable<short> _NameSpace_ID;
        
        private System.Nullable<short> _Node_ID;
        
        /// <summary>
        /// TxCount is null rather than 0 when the column is NULL.
        /// </summary>
        private System.Nullable<int> _TxCount;
        
        /// <summary>
        /// Name maps to VarChar(255), a non-Unicode column, while ControllerName maps to
        /// NVarChar(255); the two name fields differ in column type.
        /// </summary>
        private string _Name;
        
        /// <summary>
        /// HighLow maps to VarChar(4), so a stored value holds at most four characters; the
        /// property does not check this.
        /// </summary>
        private string _HighLow;
        
        /// <summary>
        /// Decimal(4,1) means four digits, one of them after the point, so the column holds values
        /// from -999.9 to 999.9, for example 42.5.
        /// </summary>
        private System.Nullable<decimal> _Percentage;
        
        private string _ControllerName;
        
        private System.Nullable<int> _TotalTxForType;

        /// <summary>
        /// LINQ to SQL uses this parameterless constructor to create each row object.
        /// </summary>
        public DASH_PointActivityResult() {
        }

        /// <summary>
        /// Storage points LINQ to SQL at _NameSpace_ID, so loading a row does not go through the
        /// setter.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt")]
        public System.Nullable<short> NameSpace_ID {
            get {
                return this._NameSpace_ID;
            }
            set {
                if ((this._NameSpace_ID != value)) {
                    this._NameSpace_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt")]
        public System.Nullable<short> Node_ID {
            get {
                return this._Node_ID;
            }
            set {
                if ((this._Node_ID != value)) {
                    this._Node_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TxCount", DbType="Int")]
        public System.Nullable<int> TxCount {
            get {
                return this._TxCount;
            }
            set {
                if ((this._TxCount != value)) {
                    this._TxCount = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="VarChar(255)")]
        public string Name {
            get {
                return this._Name;
            }
            set {
                if ((this._Name != value)) {
                    this._Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_HighLow", DbType="VarChar(4)")]
        public string HighLow {
            get {
                return this._HighLow;
            }
            set {
                if ((this._HighLow != value)) {
                    this._HighLow = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Percentage", DbType="Decimal(4,1)")]
        public System.Nullable<decimal> Percentage {
            get {
                return this._Percentage;
            }
            set {
                // Decimal equality ignores scale, so assigning 42.50m when 42.5m is held compares
                // equal and the field keeps 42.5m with its original scale.
                if ((this._Percentage != value)) {
                    this._Percentage = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ControllerName", DbType="NVarChar(255)")]
        public string ControllerName {
            get {
                return this._ControllerName;
            }
            set {
                if ((this._ControllerName != value)) {
                    this._ControllerName = value;
                }
            }
        }

        /// <summary>
        /// TotalTxForType is a separate nullable int; nothing in this class computes it from
        /// TxCount or Percentage, or relates it to them.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TotalTxForType", DbType="Int")]
        public System.Nullable<int> TotalTxForType {
            get {
                return this._TotalTxForType;
            }
            set {
                if ((this._TotalTxForType != value)) {
                    this._TotalTxForType = value;
                }
            }
        }
    }
}
