/*
 * Holds one row of a LINQ to SQL result with note columns: two BigInt identifiers, a pair of
 * nullable timestamps, a nullable bit and response id, a user Guid and the note text. Each
 * property maps to its private field through the Column attribute's Storage, which LINQ to SQL
 * fills directly. Setters write only when the incoming value compares unequal to the stored one,
 * and they raise no change notification.
 */
namespace TelmeVan.Premisys
{
    using System;

    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    public partial class ID_AlarmAckNoteGetAllNotesForAlarmResult
    {
        /// <summary>
        /// BigInt maps to long, so identifiers beyond int's 2147483647 limit still fit.
        /// </summary>
        private long _AlarmAckNote_ID;

        private long _AlarmAck_ID;

        /// <summary>
        /// This is a nullable DateTime, so a NULL column leaves it null rather than
        /// DateTime.MinValue.
        /// </summary>
        private System.Nullable<System.DateTime> _NoteDateTime;

        /// <summary>
        /// This is a second DateTime column next to NoteDateTime; the type keeps the two values
        /// separate and does no conversion between them.
        /// </summary>
        private System.Nullable<System.DateTime> _NoteGMTDateTime;

        /// <summary>
        /// Bit maps to bool?, which gives three states: true, false, or null when the column is
        /// NULL.
        /// </summary>
        private System.Nullable<bool> _UsedSavedAlarmAckResponse;

        private System.Nullable<int> _AlarmAckResponse_ID;

        private System.Guid _UserID;

        private string _NoteData;

        public ID_AlarmAckNoteGetAllNotesForAlarmResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckNote_ID", DbType="BigInt NOT NULL")]
        public long AlarmAckNote_ID
        {
            get
            {
                return this._AlarmAckNote_ID;
            }
            set
            {
                if ((this._AlarmAckNote_ID != value))
                {
                    this._AlarmAckNote_ID = value;
                }
            }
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NoteDateTime", DbType="DateTime")]
        public System.Nullable<System.DateTime> NoteDateTime
        {
            get
            {
                return this._NoteDateTime;
            }
            set
            {
                // DateTime equality compares ticks only, not Kind, so a value with the same ticks
                // but a different Kind counts as equal and the old value's Kind is kept.
                if ((this._NoteDateTime != value))
                {
                    this._NoteDateTime = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NoteGMTDateTime", DbType="DateTime")]
        public System.Nullable<System.DateTime> NoteGMTDateTime
        {
            get
            {
                return this._NoteGMTDateTime;
            }
            set
            {
                if ((this._NoteGMTDateTime != value))
                {
                    this._NoteGMTDateTime = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UsedSavedAlarmAckResponse", DbType="Bit")]
        public System.Nullable<bool> UsedSavedAlarmAckResponse
        {
            get
            {
                return this._UsedSavedAlarmAckResponse;
            }
            set
            {
                // This is a lifted bool comparison: false over null differs and is written, while
                // null over null is skipped.
                if ((this._UsedSavedAlarmAckResponse != value))
                {
                    this._UsedSavedAlarmAckResponse = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckResponse_ID", DbType="Int")]
        public System.Nullable<int> AlarmAckResponse_ID
        {
            get
            {
                return this._AlarmAckResponse_ID;
            }
            set
            {
                if ((this._AlarmAckResponse_ID != value))
                {
                    this._AlarmAckResponse_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="UniqueIdentifier NOT NULL")]
        public System.Guid UserID
        {
            get
            {
                return this._UserID;
            }
            set
            {
                if ((this._UserID != value))
                {
                    this._UserID = value;
                }
            }
        }
        
        /// <summary>
        /// This column is NVarChar(3000), shorter than the 4000-character data columns in the other
        /// result types; the setter keeps strings of any length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NoteData", DbType="NVarChar(3000)")]
        public string NoteData
        {
            get
            {
                return this._NoteData;
            }
            set
            {
                if ((this._NoteData != value))
                {
                    this._NoteData = value;
                }
            }
        }
    }
}
