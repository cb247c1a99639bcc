/*
 * Holds one result row of a trigger ID, source and transaction codes, time period, priority level,
 * instruction ID and a user Guid, filled through LINQ to SQL column mappings. Each property reads
 * and writes its private storage field, and setters assign only when the value differs. The
 * trigger ID and the user Guid are declared NOT NULL and use plain value types, while the other
 * columns are Nullable.
 */
namespace TelmeVan.Premisys
{
   using System.Data.Linq;
   using System.Data.Linq.Mapping;
   using System.Data;
   using System.Linq.Expressions;
   using System;
   
   /// <summary>
   /// Has no TableAttribute, so it describes the shape of a returned row rather than a mapped
   /// table.
   /// </summary>
   public class ID_AlarmAckTriggerReadResult
   {
      
      /// <summary>
      /// Plain int because the column is Int NOT NULL; a fresh instance holds the type's default
      /// until a value is set.
      /// </summary>
      private int _AlarmAckTrigger_ID;
      
      private System.Nullable<short> _SourceType_ID;
      
      /// <summary>
      /// Named SourceItemDBID here, unlike Source_DB_ID in the transaction result type; both are
      /// short? columns.
      /// </summary>
      private System.Nullable<short> _SourceItemDBID;
      
      private System.Nullable<short> _TransactionType_ID;
      
      private System.Nullable<short> _TransactionCode;
      
      private System.Nullable<int> _TimePeriod_ID;
      
      private System.Nullable<int> _PriorityLevel_ID;
      
      private System.Nullable<int> _AlarmAckInstruction_ID;
      
      /// <summary>
      /// A non-nullable Guid matching the UniqueIdentifier NOT NULL column, so this field can never
      /// be null.
      /// </summary>
      private System.Guid _UserID;

      /// <summary>
      /// Leaves every field at its default, which LINQ to SQL needs before filling columns into the
      /// storage fields.
      /// </summary>
      public ID_AlarmAckTriggerReadResult()
      {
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
            // A plain int compare, so assigning the current value again skips the write.
            if ((this._AlarmAckTrigger_ID != value))
            {
               this._AlarmAckTrigger_ID = value;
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
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceItemDBID", DbType="SmallInt")]
      public System.Nullable<short> SourceItemDBID
      {
         get
         {
            return this._SourceItemDBID;
         }
         set
         {
            if ((this._SourceItemDBID != value))
            {
               this._SourceItemDBID = value;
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
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionCode", DbType="SmallInt")]
      public System.Nullable<short> TransactionCode
      {
         get
         {
            return this._TransactionCode;
         }
         set
         {
            if ((this._TransactionCode != value))
            {
               this._TransactionCode = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimePeriod_ID", DbType="Int")]
      public System.Nullable<int> TimePeriod_ID
      {
         get
         {
            return this._TimePeriod_ID;
         }
         set
         {
            if ((this._TimePeriod_ID != value))
            {
               this._TimePeriod_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PriorityLevel_ID", DbType="Int")]
      public System.Nullable<int> PriorityLevel_ID
      {
         get
         {
            return this._PriorityLevel_ID;
         }
         set
         {
            if ((this._PriorityLevel_ID != value))
            {
               this._PriorityLevel_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckInstruction_ID", DbType="Int")]
      public System.Nullable<int> AlarmAckInstruction_ID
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
      
      /// <summary>
      /// NOT NULL in DbType matches the Guid type; a NULL in that column cannot be held by this
      /// field.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="UniqueIdentifier NOT NULL")]
      public System.Guid UserID
      {
         get
         {
            return this._UserID;
         }
         set
         {
            // Guid != compares by value, so only a different Guid is written.
            if ((this._UserID != value))
            {
               this._UserID = value;
            }
         }
      }
   }
}
