/*
 * Holds one row of a LINQ to SQL result with eleven columns: identifiers, acknowledge and clear
 * timestamps in two forms each, a user Guid for each, and an int AckCleared_ID. Every property's
 * Column attribute names a private Storage field, which LINQ to SQL populates directly when it
 * builds rows. Unlike in the instruction and response results, UserID here is nullable. The
 * setters do a compare-then-assign with no notification, so they act as plain storage.
 */
namespace TelmeVan.Premisys
{
    using System;

    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    
    public partial class ID_AlarmAckReadResult
    {
        
        /// <summary>
        /// AlarmAck_ID and Transaction_ID are BigInt NOT NULL columns held as long, while the
        /// trigger and priority columns are Int NOT NULL held as int.
        /// </summary>
        private long _AlarmAck_ID;
        
        private long _Transaction_ID;
        
        private int _AlarmAckTrigger_ID;
        
        private int _Priority_ID;
        
        /// <summary>
        /// The four timestamp columns allow NULL, so a row whose column is NULL yields null here
        /// rather than DateTime.MinValue.
        /// </summary>
        private System.Nullable<System.DateTime> _AckDateTime;
        
        private System.Nullable<System.DateTime> _AckGMTDateTime;
        
        private System.Nullable<System.DateTime> _ClearedDateTime;
        
        private System.Nullable<System.DateTime> _ClearedGMTDateTime;
        
        /// <summary>
        /// UniqueIdentifier without NOT NULL maps to Guid?, so unlike the non-nullable UserID in
        /// the note result, a row may carry no user here.
        /// </summary>
        private System.Nullable<System.Guid> _UserID;
        
        private System.Nullable<System.Guid> _ClearedUserID;
        
        /// <summary>
        /// This NOT NULL column is held as a plain int, so it has a value in every materialized row
        /// even where the nullable columns are null.
        /// </summary>
        private int _AckCleared_ID;

        public ID_AlarmAckReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAck_ID", DbType="BigInt NOT NULL")]
        public long AlarmAck_ID
        {
            get
            {
                return this._AlarmAck_ID;
            }
            set
            {
                if ((this._AlarmAck_ID != value))
                {
                    this._AlarmAck_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                if ((this._Transaction_ID != value))
                {
                    this._Transaction_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckTrigger_ID", DbType="Int NOT NULL")]
        public int AlarmAckTrigger_ID
        {
            get
            {
                return this._AlarmAckTrigger_ID;
            }
            set
            {
                if ((this._AlarmAckTrigger_ID != value))
                {
                    this._AlarmAckTrigger_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Priority_ID", DbType="Int NOT NULL")]
        public int Priority_ID
        {
            get
            {
                return this._Priority_ID;
            }
            set
            {
                if ((this._Priority_ID != value))
                {
                    this._Priority_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckDateTime", DbType="DateTime")]
        public System.Nullable<System.DateTime> AckDateTime
        {
            get
            {
                return this._AckDateTime;
            }
            set
            {
                // DateTime? inequality ignores Kind: a Utc value and a Local value with equal
                // ticks compare equal, so the setter keeps the earlier Kind.
                if ((this._AckDateTime != value))
                {
                    this._AckDateTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckGMTDateTime", DbType="DateTime")]
        public System.Nullable<System.DateTime> AckGMTDateTime
        {
            get
            {
                return this._AckGMTDateTime;
            }
            set
            {
                if ((this._AckGMTDateTime != value))
                {
                    this._AckGMTDateTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ClearedDateTime", DbType="DateTime")]
        public System.Nullable<System.DateTime> ClearedDateTime
        {
            get
            {
                return this._ClearedDateTime;
            }
            set
            {
                if ((this._ClearedDateTime != value))
                {
                    this._ClearedDateTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ClearedGMTDateTime", DbType="DateTime")]
        public System.Nullable<System.DateTime> ClearedGMTDateTime
        {
            get
            {
                return this._ClearedGMTDateTime;
            }
            set
            {
                // Each GMT field pairs with a non-GMT field but is set on its own, and the class
                // does not keep the two consistent.
                if ((this._ClearedGMTDateTime != value))
                {
                    this._ClearedGMTDateTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="UniqueIdentifier")]
        public System.Nullable<System.Guid> UserID
        {
            get
            {
                return this._UserID;
            }
            set
            {
                // The Guid? comparison is lifted: assigning null over a stored Guid differs and
                // clears it, while null over null does nothing.
                if ((this._UserID != value))
                {
                    this._UserID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ClearedUserID", DbType="UniqueIdentifier")]
        public System.Nullable<System.Guid> ClearedUserID
        {
            get
            {
                return this._ClearedUserID;
            }
            set
            {
                if ((this._ClearedUserID != value))
                {
                    this._ClearedUserID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckCleared_ID", DbType="Int NOT NULL")]
        public int AckCleared_ID
        {
            get
            {
                return this._AckCleared_ID;
            }
            set
            {
                // This is an int comparison, so writing the current AckCleared_ID again, for
                // example 2 over 2, leaves the field untouched.
                if ((this._AckCleared_ID != value))
                {
                    this._AckCleared_ID = value;
                }
            }
        }
    }
}
