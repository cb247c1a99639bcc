/*
 * Models one LINQ to SQL result row with an int response key, two nullable SmallInt type columns,
 * response text and a required user Guid. These are the same columns as the response lookup result
 * without Name and Description. Each Column attribute's Storage points LINQ to SQL at the private
 * field, and caller writes go through setters that assign only when the value changes.
 */
namespace TelmeVan.Premisys
{
    using System;

    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    public partial class ID_AlarmAckResponseReadResult
    {
        /// <summary>
        /// This Int NOT NULL column is held as an int, so an instance built with the empty
        /// constructor reads 0 until it is set.
        /// </summary>
        private int _AlarmAckResponse_ID;

        /// <summary>
        /// This SmallInt allows NULL: it holds a short between -32768 and 32767, or null when the
        /// column is NULL.
        /// </summary>
        private System.Nullable<short> _SourceType_ID;

        private System.Nullable<short> _TransactionType_ID;

        private string _ResponseData;

        private System.Guid _UserID;

        public ID_AlarmAckResponseReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckResponse_ID", DbType="Int NOT NULL")]
        public int AlarmAckResponse_ID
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt")]
        public System.Nullable<short> SourceType_ID
        {
            get
            {
                return this._SourceType_ID;
            }
            set
            {
                if ((this._SourceType_ID != value))
                {
                    this._SourceType_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt")]
        public System.Nullable<short> TransactionType_ID
        {
            get
            {
                return this._TransactionType_ID;
            }
            set
            {
                // This is a lifted comparison on short?, so null replacing 4 counts as a change
                // and is written.
                if ((this._TransactionType_ID != value))
                {
                    this._TransactionType_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ResponseData", DbType="NVarChar(4000)")]
        public string ResponseData
        {
            get
            {
                return this._ResponseData;
            }
            set
            {
                // There is no length check against NVarChar(4000), so the setter stores any
                // string, including null.
                if ((this._ResponseData != value))
                {
                    this._ResponseData = value;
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
    }
}
