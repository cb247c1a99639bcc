/*
 * Represents one row of a LINQ to SQL result that combines an int response identifier, Name and
 * Description text, two nullable SmallInt type columns, the response data and a required user
 * Guid. Column attributes bind each property to a private Storage field, which LINQ to SQL writes
 * directly while materializing, skipping the setters. The setters assign only on inequality and
 * raise no events.
 */
namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    using System;

    
    public partial class ID_AlarmAckResponseLookupResult
    {
        
        /// <summary>
        /// The column is Int NOT NULL, so this is a plain int rather than int?, unlike the nullable
        /// type columns below.
        /// </summary>
        private int _AlarmAckResponse_ID;
        
        private string _Name;
        
        private string _Description;
        
        /// <summary>
        /// Here SourceType_ID is a SmallInt that allows NULL, whereas the instruction results map
        /// the same name to SmallInt NOT NULL.
        /// </summary>
        private System.Nullable<short> _SourceType_ID;
        
        private System.Nullable<short> _TransactionType_ID;
        
        /// <summary>
        /// ResponseData is NVarChar(4000) while Name and Description are NVarChar(255), and the
        /// setters check neither length.
        /// </summary>
        private string _ResponseData;
        
        private System.Guid _UserID;

        public ID_AlarmAckResponseLookupResult()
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this._Description = value;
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
                // With short? inequality, 3 over null is written, null over 3 clears the field,
                // and null over null is skipped.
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
                // String inequality is by content, so an equal string from another source does not
                // replace the stored reference.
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
                // Guids are compared by value, so only a different identifier is stored.
                if ((this._UserID != value))
                {
                    this._UserID = value;
                }
            }
        }
    }
}
