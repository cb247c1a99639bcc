/*
 * Models one LINQ to SQL result row with five columns, all declared NOT NULL except
 * InstructionData. Its columns match the instruction lookup result without Name and Description,
 * but the two types share no base, so a row of one cannot be assigned to the other.
 * Materialization writes the Storage fields directly, and caller writes go through
 * compare-then-assign setters.
 */
namespace TelmeVan.Premisys
{
    using System;

    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    public partial class ID_AlarmAckInstructionReadResult
    {
        private int _AlarmAckInstruction_ID;

        private short _SourceType_ID;

        /// <summary>
        /// SmallInt NOT NULL gives a plain short, and an unset instance reads 0.
        /// </summary>
        private short _TransactionType_ID;

        /// <summary>
        /// This is the only reference-typed column, so it alone can come back null from a row.
        /// </summary>
        private string _InstructionData;

        private System.Guid _UserID;

        public ID_AlarmAckInstructionReadResult()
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InstructionData", DbType="NVarChar(4000)")]
        public string InstructionData
        {
            get
            {
                return this._InstructionData;
            }
            set
            {
                // The string comparison is by content: replacing "abc" with another equal "abc"
                // instance skips the write.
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
                // Setting the same Guid again leaves the field as it is, and any differing byte
                // causes the assignment.
                if ((this._UserID != value))
                {
                    this._UserID = value;
                }
            }
        }
    }
}
