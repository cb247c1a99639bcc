/*
 * Holds one result row mapped by LINQ to SQL with five nullable columns: two integer identifiers,
 * a start and an end DateTime, and an integer count. LINQ to SQL creates the object through the
 * parameterless constructor and writes each column straight into the private field named by that
 * property's Column Storage. Code that reads the result uses the public properties.
 */
namespace TelmeVan.Premisys {
    
    
    public class DASH_CardActivityResult {
        
        /// <summary>
        /// Every field here is nullable, so a NULL column arrives as null rather than as 0 or a
        /// default date.
        /// </summary>
        private System.Nullable<int> _GroupTypeID;
        
        private System.Nullable<int> _GroupID;
        
        private System.Nullable<System.DateTime> _StartDate;
        
        private System.Nullable<System.DateTime> _EndDate;
        
        private System.Nullable<int> _CardTxCount;

        /// <summary>
        /// LINQ to SQL needs this public parameterless constructor to create the object before it
        /// fills each mapped field.
        /// </summary>
        public DASH_CardActivityResult() {
        }

        /// <summary>
        /// Storage names the backing field, so LINQ to SQL sets _GroupTypeID directly, and the
        /// setter below runs only when other code assigns the property.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GroupTypeID", DbType="Int")]
        public System.Nullable<int> GroupTypeID {
            get {
                return this._GroupTypeID;
            }
            set {
                // The lifted != on Nullable<int> treats two nulls as equal and null versus 0 as
                // different, so assigning null over null, or 5 over 5, leaves the field as it was;
                // no change event is raised in either case.
                if ((this._GroupTypeID != value)) {
                    this._GroupTypeID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GroupID", DbType="Int")]
        public System.Nullable<int> GroupID {
            get {
                return this._GroupID;
            }
            set {
                if ((this._GroupID != value)) {
                    this._GroupID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StartDate", DbType="DateTime")]
        public System.Nullable<System.DateTime> StartDate {
            get {
                return this._StartDate;
            }
            set {
                if ((this._StartDate != value)) {
                    this._StartDate = value;
                }
            }
        }

        /// <summary>
        /// StartDate and EndDate are separate nullables; nothing here checks that both are set or
        /// that EndDate comes after StartDate.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EndDate", DbType="DateTime")]
        public System.Nullable<System.DateTime> EndDate {
            get {
                return this._EndDate;
            }
            set {
                if ((this._EndDate != value)) {
                    this._EndDate = value;
                }
            }
        }

        /// <summary>
        /// CardTxCount is null, not 0, when the column is NULL, so a caller that adds these values
        /// must check HasValue first.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardTxCount", DbType="Int")]
        public System.Nullable<int> CardTxCount {
            get {
                return this._CardTxCount;
            }
            set {
                if ((this._CardTxCount != value)) {
                    this._CardTxCount = value;
                }
            }
        }
    }
}
