/*
 * Holds one LINQ to SQL result row of four effective permission values, for view, delete, add and
 * view actions. Each comes from an Int NOT NULL column and is kept as a plain int that LINQ to SQL
 * writes through Storage.
 */
namespace TelmeVan.Premisys {
    
    
    public class ID_UserObjectPermissionResult {
        
        /// <summary>
        /// All four fields are int rather than bool, so callers decide what a nonzero value means.
        /// An object built by hand starts with each field at 0.
        /// </summary>
        private int _EffectiveView;
        
        private int _EffectiveDelete;
        
        private int _EffectiveAdd;
        
        private int _EffectiveViewActions;

        /// <summary>
        /// The parameterless constructor lets LINQ to SQL create the row before it fills the
        /// fields.
        /// </summary>
        public ID_UserObjectPermissionResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveView", DbType="Int NOT NULL")]
        public int EffectiveView {
            get {
                return this._EffectiveView;
            }
            set {
                // Assigning the value already held changes nothing, and no notification is raised.
                if ((this._EffectiveView != value)) {
                    this._EffectiveView = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveDelete", DbType="Int NOT NULL")]
        public int EffectiveDelete {
            get {
                return this._EffectiveDelete;
            }
            set {
                if ((this._EffectiveDelete != value)) {
                    this._EffectiveDelete = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveAdd", DbType="Int NOT NULL")]
        public int EffectiveAdd {
            get {
                return this._EffectiveAdd;
            }
            set {
                if ((this._EffectiveAdd != value)) {
                    this._EffectiveAdd = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EffectiveViewActions", DbType="Int NOT NULL")]
        public int EffectiveViewActions {
            get {
                return this._EffectiveViewActions;
            }
            set {
                if ((this._EffectiveViewActions != value)) {
                    this._EffectiveViewActions = value;
                }
            }
        }
    }
}
