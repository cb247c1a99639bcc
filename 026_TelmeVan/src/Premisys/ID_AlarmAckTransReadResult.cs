/*
 * Holds one flat result row of IDs, names, local and GMT timestamps, site, channel, source, floor,
 * transaction and card columns, filled through LINQ to SQL column mappings. Each private field is
 * the storage that the matching property's ColumnAttribute names, and each property pairs a plain
 * getter with a setter that writes only when the value differs, with no validation or change
 * events. None of the DbType strings carries NOT NULL, so every value-type column is a Nullable
 * and every text column is a string that may be null. There is no shared or static state, so
 * instances are independent and can be created empty and filled in any order.
 */
namespace TelmeVan.Premisys
{
   using System.Data.Linq;
   using System.Data.Linq.Mapping;
   using System.Data;
   using System.Linq.Expressions;
   using System;
   
   /// <summary>
   /// Carries no TableAttribute, only column mappings on its properties, so it describes the shape
   /// of a returned row rather than a mapped table.
   /// </summary>
   public class ID_AlarmAckTransReadResult
   {
      
      /// <summary>
      /// Backing field for AlarmAck_ID. Because the column attribute names it as Storage, LINQ to
      /// SQL writes loaded values straight into this field, so the property setter is not what runs
      /// when rows are read.
      /// </summary>
      private System.Nullable<long> _AlarmAck_ID;
      
      private System.Nullable<long> _AlarmAckTransaction_ID;
      
      /// <summary>
      /// Typed int? here, while the trigger result type holds a column of the same name as a
      /// non-null int, so a row of this type may carry no trigger value at all.
      /// </summary>
      private System.Nullable<int> _AlarmAckTrigger_ID;
      
      private System.Nullable<int> _Priority_ID;
      
      /// <summary>
      /// A string needs no Nullable wrapper: a NULL column leaves this reference null, so callers
      /// must check it before calling members on it.
      /// </summary>
      private string _PriorityLevelName;
      
      private System.Nullable<int> _AlarmAckPriorityLevel_ID;
      
      private string _AlarmAckPriorityLevelName;
      
      /// <summary>
      /// AckDateTime and AckGMTDateTime are independent fields; nothing in this class converts one
      /// into the other or checks that they agree, so setting one leaves the other unchanged.
      /// </summary>
      private System.Nullable<System.DateTime> _AckDateTime;
      
      private System.Nullable<System.DateTime> _AckGMTDateTime;
      
      private System.Nullable<System.DateTime> _ClearedDateTime;
      
      private System.Nullable<System.DateTime> _ClearedGMTDateTime;
      
      /// <summary>
      /// UserID and ClearedUserID sit apart from the ClearedBy and AcknowledgedBy name strings, and
      /// no code here keeps a Guid and its matching name in step.
      /// </summary>
      private System.Nullable<System.Guid> _UserID;
      
      private System.Nullable<System.Guid> _ClearedUserID;
      
      private string _ClearedBy;
      
      private string _ClearedByFullName;
      
      private string _AcknowledgedBy;
      
      private string _AcknowledgedByFullName;
      
      private System.Nullable<int> _AckCleared_ID;
      
      /// <summary>
      /// SmallInt columns map to short?, so the stored range is -32768 to 32767 and a wider number
      /// cannot be held in this field.
      /// </summary>
      private System.Nullable<short> _SITE_ID;
      
      private string _SITE_Name;
      
      private System.Nullable<short> _Channel_ID;
      
      private string _Channel_Name;
      
      private System.Nullable<short> _SCP_ID;
      
      private string _SCP_Name;
      
      /// <summary>
      /// BigInt maps to long?, giving the full signed 64-bit range.
      /// </summary>
      private System.Nullable<long> _Serial_Number;
      
      /// <summary>
      /// Trans_Time, GMT_Time and Record_Time are three separate timestamps with no derivation
      /// between them in this class.
      /// </summary>
      private System.Nullable<System.DateTime> _Trans_Time;
      
      private System.Nullable<System.DateTime> _GMT_Time;
      
      private System.Nullable<System.DateTime> _Record_Time;
      
      private System.Nullable<short> _SourceType_ID;
      
      private System.Nullable<short> _Source_ID;
      
      private System.Nullable<short> _Source_DB_ID;
      
      private string _Source_Name;
      
      private System.Nullable<short> _FloorNumber;
      
      private string _FloorName;
      
      private System.Nullable<short> _TransactionType_ID;
      
      private System.Nullable<short> _Tran_Code;
      
      /// <summary>
      /// The 150 and 250 character limits of these description columns exist only in the
      /// attributes; the fields accept strings of any length.
      /// </summary>
      private string _SourceDescription;
      
      private string _TypeDescription;
      
      private string _TranCodeDescription;
      
      private System.Nullable<short> _NameSpace_ID;
      
      private System.Nullable<long> _CardHolder_ID;
      
      /// <summary>
      /// Stored as a number, so a card value has no leading zeros and compares numerically.
      /// </summary>
      private System.Nullable<long> _Card_Number;
      
      private string _CardHolder_Name;

      /// <summary>
      /// Leaves every field at its default, null for each Nullable and string field, so a fresh
      /// instance reads as an all-NULL row; LINQ to SQL needs a parameterless constructor like this
      /// to create the object before filling its columns.
      /// </summary>
      public ID_AlarmAckTransReadResult()
      {
      }
      
      /// <summary>
      /// Storage names the private field to fill; BigInt without NOT NULL matches the long? type,
      /// so a NULL column becomes a value whose HasValue is false.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAck_ID", DbType="BigInt")]
      public System.Nullable<long> AlarmAck_ID
      {
         get
         {
            return this._AlarmAck_ID;
         }
         set
         {
            // Lifted != on a Nullable compares HasValue first and then the values: null against
            // null counts as equal and skips the write, while null against 5 or 5 against 6
            // assigns.
            if ((this._AlarmAck_ID != value))
            {
               this._AlarmAck_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckTransaction_ID", DbType="BigInt")]
      public System.Nullable<long> AlarmAckTransaction_ID
      {
         get
         {
            return this._AlarmAckTransaction_ID;
         }
         set
         {
            // Same compare-then-assign pattern as every setter here; with no event raised, the
            // field ends holding value whether or not the branch runs.
            if ((this._AlarmAckTransaction_ID != value))
            {
               this._AlarmAckTransaction_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckTrigger_ID", DbType="Int")]
      public System.Nullable<int> AlarmAckTrigger_ID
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
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Priority_ID", DbType="Int")]
      public System.Nullable<int> Priority_ID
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
      
      /// <summary>
      /// NVarChar(255) declares the column size only; neither the getter nor the setter trims or
      /// rejects a longer string.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PriorityLevelName", DbType="NVarChar(255)")]
      public string PriorityLevelName
      {
         get
         {
            return this._PriorityLevelName;
         }
         set
         {
            // String != compares contents ordinally, so "Lobby" replacing "lobby" counts as a
            // change and is stored, while an equal string held in a different instance is not
            // reassigned.
            if ((this._PriorityLevelName != value))
            {
               this._PriorityLevelName = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityLevel_ID", DbType="Int")]
      public System.Nullable<int> AlarmAckPriorityLevel_ID
      {
         get
         {
            return this._AlarmAckPriorityLevel_ID;
         }
         set
         {
            if ((this._AlarmAckPriorityLevel_ID != value))
            {
               this._AlarmAckPriorityLevel_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityLevelName", DbType="NVarChar(255)")]
      public string AlarmAckPriorityLevelName
      {
         get
         {
            return this._AlarmAckPriorityLevelName;
         }
         set
         {
            if ((this._AlarmAckPriorityLevelName != value))
            {
               this._AlarmAckPriorityLevelName = value;
            }
         }
      }
      
      /// <summary>
      /// A DateTime column mapped to DateTime?; a NULL column gives a value with HasValue false, so
      /// reading .Value without checking throws InvalidOperationException.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckDateTime", DbType="DateTime")]
      public System.Nullable<System.DateTime> AckDateTime
      {
         get
         {
            return this._AckDateTime;
         }
         set
         {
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
            // Setting the GMT value here does not touch AckDateTime; each of the two must be
            // assigned separately.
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
            if ((this._ClearedGMTDateTime != value))
            {
               this._ClearedGMTDateTime = value;
            }
         }
      }
      
      /// <summary>
      /// UniqueIdentifier maps to Guid?; the setter compares Guids by their value, and null against
      /// null skips the write.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="UniqueIdentifier")]
      public System.Nullable<System.Guid> UserID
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
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ClearedBy", DbType="NVarChar(255)")]
      public string ClearedBy
      {
         get
         {
            return this._ClearedBy;
         }
         set
         {
            // ClearedBy is filled independently of ClearedUserID; a row can hold a name with a
            // null Guid or the reverse.
            if ((this._ClearedBy != value))
            {
               this._ClearedBy = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ClearedByFullName", DbType="NVarChar(255)")]
      public string ClearedByFullName
      {
         get
         {
            return this._ClearedByFullName;
         }
         set
         {
            if ((this._ClearedByFullName != value))
            {
               this._ClearedByFullName = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AcknowledgedBy", DbType="NVarChar(255)")]
      public string AcknowledgedBy
      {
         get
         {
            return this._AcknowledgedBy;
         }
         set
         {
            if ((this._AcknowledgedBy != value))
            {
               this._AcknowledgedBy = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AcknowledgedByFullName", DbType="NVarChar(255)")]
      public string AcknowledgedByFullName
      {
         get
         {
            return this._AcknowledgedByFullName;
         }
         set
         {
            if ((this._AcknowledgedByFullName != value))
            {
               this._AcknowledgedByFullName = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckCleared_ID", DbType="Int")]
      public System.Nullable<int> AckCleared_ID
      {
         get
         {
            return this._AckCleared_ID;
         }
         set
         {
            if ((this._AckCleared_ID != value))
            {
               this._AckCleared_ID = value;
            }
         }
      }
      
      /// <summary>
      /// SmallInt maps to short?, the same -32768 to 32767 range as the other ID columns of this
      /// width.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
      public System.Nullable<short> SITE_ID
      {
         get
         {
            return this._SITE_ID;
         }
         set
         {
            if ((this._SITE_ID != value))
            {
               this._SITE_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_Name", DbType="NVarChar(255)")]
      public string SITE_Name
      {
         get
         {
            return this._SITE_Name;
         }
         set
         {
            if ((this._SITE_Name != value))
            {
               this._SITE_Name = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt")]
      public System.Nullable<short> Channel_ID
      {
         get
         {
            return this._Channel_ID;
         }
         set
         {
            if ((this._Channel_ID != value))
            {
               this._Channel_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Name", DbType="NVarChar(255)")]
      public string Channel_Name
      {
         get
         {
            return this._Channel_Name;
         }
         set
         {
            if ((this._Channel_Name != value))
            {
               this._Channel_Name = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
      public System.Nullable<short> SCP_ID
      {
         get
         {
            return this._SCP_ID;
         }
         set
         {
            if ((this._SCP_ID != value))
            {
               this._SCP_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Name", DbType="NVarChar(255)")]
      public string SCP_Name
      {
         get
         {
            return this._SCP_Name;
         }
         set
         {
            if ((this._SCP_Name != value))
            {
               this._SCP_Name = value;
            }
         }
      }
      
      /// <summary>
      /// BigInt maps to long?, so serial numbers up to the signed 64-bit maximum fit.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Serial_Number", DbType="BigInt")]
      public System.Nullable<long> Serial_Number
      {
         get
         {
            return this._Serial_Number;
         }
         set
         {
            if ((this._Serial_Number != value))
            {
               this._Serial_Number = value;
            }
         }
      }
      
      /// <summary>
      /// DateTime column kept as DateTime?; no time zone adjustment is applied between it and
      /// GMT_Time.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Trans_Time", DbType="DateTime")]
      public System.Nullable<System.DateTime> Trans_Time
      {
         get
         {
            return this._Trans_Time;
         }
         set
         {
            if ((this._Trans_Time != value))
            {
               this._Trans_Time = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Time", DbType="DateTime")]
      public System.Nullable<System.DateTime> GMT_Time
      {
         get
         {
            return this._GMT_Time;
         }
         set
         {
            if ((this._GMT_Time != value))
            {
               this._GMT_Time = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Record_Time", DbType="DateTime")]
      public System.Nullable<System.DateTime> Record_Time
      {
         get
         {
            return this._Record_Time;
         }
         set
         {
            if ((this._Record_Time != value))
            {
               this._Record_Time = value;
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
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_ID", DbType="SmallInt")]
      public System.Nullable<short> Source_ID
      {
         get
         {
            return this._Source_ID;
         }
         set
         {
            if ((this._Source_ID != value))
            {
               this._Source_ID = value;
            }
         }
      }
      
      /// <summary>
      /// Source_DB_ID is a separate short? column from Source_ID; the class does not relate the
      /// two.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_DB_ID", DbType="SmallInt")]
      public System.Nullable<short> Source_DB_ID
      {
         get
         {
            return this._Source_DB_ID;
         }
         set
         {
            if ((this._Source_DB_ID != value))
            {
               this._Source_DB_ID = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_Name", DbType="NVarChar(255)")]
      public string Source_Name
      {
         get
         {
            return this._Source_Name;
         }
         set
         {
            if ((this._Source_Name != value))
            {
               this._Source_Name = value;
            }
         }
      }
      
      /// <summary>
      /// FloorNumber is numeric and may be null independently of FloorName, so a row can have a
      /// name without a number.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FloorNumber", DbType="SmallInt")]
      public System.Nullable<short> FloorNumber
      {
         get
         {
            return this._FloorNumber;
         }
         set
         {
            if ((this._FloorNumber != value))
            {
               this._FloorNumber = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FloorName", DbType="NVarChar(255)")]
      public string FloorName
      {
         get
         {
            return this._FloorName;
         }
         set
         {
            if ((this._FloorName != value))
            {
               this._FloorName = value;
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
      
      /// <summary>
      /// Tran_Code is a short? stored apart from TranCodeDescription; nothing here looks one up
      /// from the other.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt")]
      public System.Nullable<short> Tran_Code
      {
         get
         {
            return this._Tran_Code;
         }
         set
         {
            if ((this._Tran_Code != value))
            {
               this._Tran_Code = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDescription", DbType="NVarChar(150)")]
      public string SourceDescription
      {
         get
         {
            return this._SourceDescription;
         }
         set
         {
            if ((this._SourceDescription != value))
            {
               this._SourceDescription = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeDescription", DbType="NVarChar(150)")]
      public string TypeDescription
      {
         get
         {
            return this._TypeDescription;
         }
         set
         {
            if ((this._TypeDescription != value))
            {
               this._TypeDescription = value;
            }
         }
      }
      
      /// <summary>
      /// This description is declared as 250 characters, wider than the 150 of its two neighbours,
      /// though the setter enforces neither size.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TranCodeDescription", DbType="NVarChar(250)")]
      public string TranCodeDescription
      {
         get
         {
            return this._TranCodeDescription;
         }
         set
         {
            if ((this._TranCodeDescription != value))
            {
               this._TranCodeDescription = value;
            }
         }
      }
      
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt")]
      public System.Nullable<short> NameSpace_ID
      {
         get
         {
            return this._NameSpace_ID;
         }
         set
         {
            if ((this._NameSpace_ID != value))
            {
               this._NameSpace_ID = value;
            }
         }
      }
      
      /// <summary>
      /// BigInt holder key kept as long?; a NULL column leaves it without a value, separate from
      /// Card_Number.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt")]
      public System.Nullable<long> CardHolder_ID
      {
         get
         {
            return this._CardHolder_ID;
         }
         set
         {
            if ((this._CardHolder_ID != value))
            {
               this._CardHolder_ID = value;
            }
         }
      }
      
      /// <summary>
      /// Card_Number is BigInt mapped to long?, so it holds only whole numbers within the signed
      /// 64-bit range.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
      public System.Nullable<long> Card_Number
      {
         get
         {
            return this._Card_Number;
         }
         set
         {
            if ((this._Card_Number != value))
            {
               this._Card_Number = value;
            }
         }
      }
      
      /// <summary>
      /// Last mapped column; like every string property here it may be null when the column is
      /// NULL.
      /// </summary>
      [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
      public string CardHolder_Name
      {
         get
         {
            return this._CardHolder_Name;
         }
         set
         {
            // Ordinal string comparison, so only a different sequence of characters triggers the
            // assignment.
            if ((this._CardHolder_Name != value))
            {
               this._CardHolder_Name = value;
            }
         }
      }
   }
}
