/*
 * Holds one row read for a control point: its required SmallInt ControlPoint_ID and four nullable
 * SmallInt columns. LINQ to SQL fills each property's Storage field directly from the matching
 * column, and the setters only matter when code assigns values itself.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_ControlPointReadResult {
        /// <summary>
        /// The only NOT NULL column here, so it is the one property guaranteed to carry a value
        /// from the database.
        /// </summary>
        private short _ControlPoint_ID;

        /// <summary>
        /// Output_ID, SCP_ID, Mercury_ControlPoint_Index and DefaultPulse are all nullable shorts;
        /// a NULL column leaves HasValue false rather than 0.
        /// </summary>
        private System.Nullable<short> _Output_ID;

        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _Mercury_ControlPoint_Index;

        private System.Nullable<short> _DefaultPulse;

        public ID_ControlPointReadResult() {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ControlPoint_ID", DbType="SmallInt NOT NULL")]
        public short ControlPoint_ID {
            get {
                return this._ControlPoint_ID;
            }
            set {
                if ((this._ControlPoint_ID != value)) {
                    this._ControlPoint_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="SmallInt")]
        public System.Nullable<short> Output_ID {
            get {
                return this._Output_ID;
            }
            set {
                if ((this._Output_ID != value)) {
                    this._Output_ID = value;
                }
            }
        }

        /// <summary>
        /// Unlike ID_Command_5304Result, where SCP_ID is NOT NULL, this SCP_ID is
        /// Nullable&lt;short&gt;, so code moving a value between the two must handle the null case.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
        public System.Nullable<short> SCP_ID {
            get {
                return this._SCP_ID;
            }
            set {
                if ((this._SCP_ID != value)) {
                    this._SCP_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ControlPoint_Index", DbType="SmallInt")]
        public System.Nullable<short> Mercury_ControlPoint_Index {
            get {
                return this._Mercury_ControlPoint_Index;
            }
            set {
                if ((this._Mercury_ControlPoint_Index != value)) {
                    this._Mercury_ControlPoint_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultPulse", DbType="SmallInt")]
        public System.Nullable<short> DefaultPulse {
            get {
                return this._DefaultPulse;
            }
            set {
                if ((this._DefaultPulse != value)) {
                    this._DefaultPulse = value;
                }
            }
        }
    }
}
