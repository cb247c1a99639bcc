/*
 * Represents one LINQ to SQL result row that pairs the instruction columns with a Name and
 * Description. Every Column attribute names a private field through Storage, so materialized rows
 * bypass the setters. A caller's writes pass through an equality check that skips unchanged
 * values. Columns marked NOT NULL use non-nullable types, while Name, Description and
 * InstructionData are strings that may be null.
 */
namespace TelmeVan.Premisys
{
    using System;

    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    
    public partial class ID_AlarmAckInstructionLookupResult
    {
        
        /// <summary>
        /// This is non-nullable because the column is Int NOT NULL, so a NULL from the database has
        /// no place in this field.
        /// </summary>
        private int _AlarmAckInstruction_ID;
        
        private short _SourceType_ID;
        
        private short _TransactionType_ID;

        private string _InstructionData;
        
        /// <summary>
        /// UniqueIdentifier NOT NULL maps to a non-nullable System.Guid, so every materialized row
        /// carries a value for it.
        /// </summary>
        private System.Guid _UserID;
        
        private string _Name;
        
        private string _Description;

        public ID_AlarmAckInstructionLookupResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckInstruction_ID", DbType="Int NOT NULL")]
        public int AlarmAckInstruction_ID
        {
            get
            {
                return this._AlarmAckInstruction_ID;
            }
            set
            {
                if ((this._AlarmAckInstruction_ID != value))
                {
                    this._AlarmAckInstruction_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL")]
        public short SourceType_ID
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
        public short TransactionType_ID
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

        /// <summary>
        /// InstructionData is sized NVarChar(4000), far wider than Name and Description at 255, but
        /// the setter enforces neither limit.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InstructionData", DbType="NVarChar(4000)")]
        public string InstructionData
        {
            get
            {
                return this._InstructionData;
            }
            set
            {
                if ((this._InstructionData != value))
                {
                    this._InstructionData = value;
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
                // Guid inequality compares the whole value, so only a different identifier
                // triggers the assignment.
                if ((this._UserID != value))
                {
                    this._UserID = value;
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
                // String != compares contents ordinally, not references, so a new string equal to
                // the stored text is not written.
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
    }
}
