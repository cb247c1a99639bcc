/*
 * Defines six plain row classes that LINQ to SQL fills from query results. Their columns cover
 * node hierarchies, transactions with site and card holder details, card holders with last access
 * times, and card layouts with printer and track settings. Each class pairs private fields with
 * public properties. Each property's ColumnAttribute names its backing field in Storage and its
 * SQL type in DbType, so the mapper can call the empty constructor and then read column values
 * straight into the fields. No class shares state with or calls another, and the only logic is the
 * guard in each setter that skips writing a value equal to the current one.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.Data;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;

    /// <summary>
    /// Holds one row with a node key pair, a name, a nullable parent key pair and a creation time.
    /// The class carries no Table attribute, so it describes the shape of a query result rather
    /// than a mapped table, and nothing here writes rows back to the database.
    /// </summary>
    public class DASH_EnumerateAllowedPointsResult
    {
        
        /// <summary>
        /// Backing field named in the Storage of NameSpace_ID. Because Storage is given, the mapper
        /// writes the column value into this field directly, so logic added to the property setter
        /// does not run while rows are read.
        /// </summary>
        private short _NameSpace_ID;
        
        private short _Node_ID;
        
        private string _Name;
        
        /// <summary>
        /// Nullable because the SmallInt column has no NOT NULL; a SQL NULL arrives here as null
        /// rather than as zero, so readers must check HasValue before using Value.
        /// </summary>
        private System.Nullable<short> _Parent_Node_ID;
        
        private System.Nullable<short> _Parent_NameSpace_ID;
        
        /// <summary>
        /// Non-nullable to match DateTime NOT NULL. On an instance created without the mapper this
        /// keeps default(DateTime), which is DateTime.MinValue, earlier than the SQL DateTime range
        /// starting in 1753, so that value only means something once filled from a row.
        /// </summary>
        private System.DateTime _CreatedTimeStamp;
        
        /// <summary>
        /// Parameterless constructor that LINQ to SQL calls before filling the fields; removing it,
        /// or leaving only constructors with parameters, would stop rows from being materialized
        /// into this type.
        /// </summary>
        public DASH_EnumerateAllowedPointsResult()
        {
        }

        /// <summary>
        /// The Storage string must spell the field name exactly. Renaming _NameSpace_ID without
        /// updating it compiles but makes the mapping fail at run time when this type is first used
        /// for a result.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                // Skips the store when the value is unchanged. With no change notification in
                // these classes, the guard has no effect beyond avoiding a redundant write; any
                // notification code added later would rely on it to fire only on real changes.
                if ((this._NameSpace_ID != value))
                {
                    this._NameSpace_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this._Node_ID = value;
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
                // String != compares contents, so assigning an equal string held in a different
                // instance leaves the old instance in place; assigning null over a non-null name,
                // or the reverse, does store.
                if ((this._Name != value))
                {
                    this._Name = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_Node_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_Node_ID
        {
            get
            {
                return this._Parent_Node_ID;
            }
            set
            {
                // Lifted nullable comparison: stored null and assigned null gives false and no
                // write; stored 3 and assigned null gives true and stores null; stored 3 and
                // assigned 3 gives false.
                if ((this._Parent_Node_ID != value))
                {
                    this._Parent_Node_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_NameSpace_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_NameSpace_ID
        {
            get
            {
                return this._Parent_NameSpace_ID;
            }
            set
            {
                if ((this._Parent_NameSpace_ID != value))
                {
                    this._Parent_NameSpace_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CreatedTimeStamp", DbType="DateTime NOT NULL")]
        public System.DateTime CreatedTimeStamp
        {
            get
            {
                return this._CreatedTimeStamp;
            }
            set
            {
                // DateTime != compares only ticks and ignores Kind, so assigning the same instant
                // marked Utc over a stored Local value is treated as equal and the stored Kind
                // stays.
                if ((this._CreatedTimeStamp != value))
                {
                    this._CreatedTimeStamp = value;
                }
            }
        }
    }

    /// <summary>
    /// Holds one card holder and card row with names, an activity value and the time of the last
    /// granted access. Both IDs are BigInt NOT NULL and so are plain long values, while the
    /// activity value and the access time can be null.
    /// </summary>
    public class DASH_InactiveCardsResult
    {
        
        private long _CardHolder_ID;
        
        private long _Card_Number;
        
        /// <summary>
        /// Kept as a nullable int to mirror the Int column rather than as a bool, so any stored
        /// number, as well as null, passes through unchanged and interpreting it is left to the
        /// reader.
        /// </summary>
        private System.Nullable<int> _IsActive;
        
        private string _FirstName;
        
        private string _LastName;
        
        /// <summary>
        /// Nullable DateTime because the column lacks NOT NULL; a NULL in the row becomes null
        /// here, not DateTime.MinValue.
        /// </summary>
        private System.Nullable<System.DateTime> _LastAccessGranted_Time;
        
        public DASH_InactiveCardsResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt NOT NULL")]
        public long CardHolder_ID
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt NOT NULL")]
        public long Card_Number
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsActive", DbType="Int")]
        public System.Nullable<int> IsActive
        {
            get
            {
                return this._IsActive;
            }
            set
            {
                if ((this._IsActive != value))
                {
                    this._IsActive = value;
                }
            }
        }
        
        /// <summary>
        /// NVarChar(50) describes the column only; neither this property nor its setter checks
        /// length, so a longer string can be assigned in memory without error.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FirstName", DbType="NVarChar(50)")]
        public string FirstName
        {
            get
            {
                return this._FirstName;
            }
            set
            {
                if ((this._FirstName != value))
                {
                    this._FirstName = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LastName", DbType="NVarChar(50)")]
        public string LastName
        {
            get
            {
                return this._LastName;
            }
            set
            {
                if ((this._LastName != value))
                {
                    this._LastName = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LastAccessGranted_Time", DbType="DateTime")]
        public System.Nullable<System.DateTime> LastAccessGranted_Time
        {
            get
            {
                return this._LastAccessGranted_Time;
            }
            set
            {
                // Lifted comparison on DateTime?: two nulls count as equal and skip the write, a
                // null against a time counts as different and stores.
                if ((this._LastAccessGranted_Time != value))
                {
                    this._LastAccessGranted_Time = value;
                }
            }
        }
    }

    /// <summary>
    /// Holds one transaction row: node key, source type, transaction type and code, transaction ID
    /// and time are all NOT NULL, while every site, channel, SCP, serial number and card holder
    /// column is nullable. So a row can carry a complete transaction with any or all of those
    /// related details absent.
    /// </summary>
    public class DASH_RackOpenActionsResult
    {
        
        /// <summary>
        /// Named _Namespace_ID, with a lower-case s, unlike _NameSpace_ID in the other classes; the
        /// Storage string below must use this exact spelling, and code copying between classes must
        /// match the differing property names by hand.
        /// </summary>
        private short _Namespace_ID;
        
        private short _Node_ID;
        
        private short _SourceType_ID;
        
        private short _TransactionType_ID;
        
        private short _Tran_Code;
        
        private long _Transaction_ID;
        
        private System.DateTime _TransactionTime;
        
        /// <summary>
        /// The SITE_ID, Channel_ID and SCP_ID columns allow NULL, so each is read as short? and may
        /// be null independently of the others and of the matching name strings.
        /// </summary>
        private System.Nullable<short> _SITE_ID;
        
        private System.Nullable<short> _Channel_ID;
        
        private System.Nullable<short> _SCP_ID;
        
        private string _SITE_Name;
        
        /// <summary>
        /// BigInt without NOT NULL, hence long? rather than long.
        /// </summary>
        private System.Nullable<long> _Serial_Number;
        
        private string _SCP_Name;
        
        private string _Channel_Name;
        
        /// <summary>
        /// Nullable here, while DASH_InactiveCardsResult declares CardHolder_ID as a non-null long;
        /// moving a value from this class to that one needs an explicit null check or .Value, which
        /// throws InvalidOperationException on null.
        /// </summary>
        private System.Nullable<long> _CardHolder_ID;
        
        private System.Nullable<long> _Card_Number;
        
        private string _CardHolder_Name;
        
        public DASH_RackOpenActionsResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Namespace_ID", DbType="SmallInt NOT NULL")]
        public short Namespace_ID
        {
            get
            {
                return this._Namespace_ID;
            }
            set
            {
                if ((this._Namespace_ID != value))
                {
                    this._Namespace_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this._Node_ID = value;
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt NOT NULL")]
        public short Tran_Code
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionTime", DbType="DateTime NOT NULL")]
        public System.DateTime TransactionTime
        {
            get
            {
                return this._TransactionTime;
            }
            set
            {
                if ((this._TransactionTime != value))
                {
                    this._TransactionTime = value;
                }
            }
        }
        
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
        public string CardHolder_Name
        {
            get
            {
                return this._CardHolder_Name;
            }
            set
            {
                if ((this._CardHolder_Name != value))
                {
                    this._CardHolder_Name = value;
                }
            }
        }
    }
    
    /// <summary>
    /// Holds one row that combines the node columns of DASH_EnumerateAllowedPointsResult (key pair,
    /// name, nullable parent pair) with the source type, transaction code, transaction type and
    /// site name columns of DASH_RackOpenActionsResult. It has no timestamp or transaction ID.
    /// </summary>
    public class DASH_HardwareHealthResult
    {
        
        private short _NameSpace_ID;
        
        private short _Node_ID;
        
        private string _Name;
        
        private System.Nullable<short> _Parent_Node_ID;
        
        private System.Nullable<short> _Parent_NameSpace_ID;
        
        /// <summary>
        /// Three NOT NULL SmallInt columns read as plain short; a fresh instance holds 0 in each
        /// until the mapper fills it.
        /// </summary>
        private short _SourceType_ID;
        
        private short _Tran_Code;
        
        private short _TransactionType_ID;
        
        /// <summary>
        /// The only string here besides Name; it may be null since its column has no NOT NULL.
        /// </summary>
        private string _SITE_Name;
        
        public DASH_HardwareHealthResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
        public short NameSpace_ID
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this._Node_ID = value;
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_Node_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_Node_ID
        {
            get
            {
                return this._Parent_Node_ID;
            }
            set
            {
                if ((this._Parent_Node_ID != value))
                {
                    this._Parent_Node_ID = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Parent_NameSpace_ID", DbType="SmallInt")]
        public System.Nullable<short> Parent_NameSpace_ID
        {
            get
            {
                return this._Parent_NameSpace_ID;
            }
            set
            {
                if ((this._Parent_NameSpace_ID != value))
                {
                    this._Parent_NameSpace_ID = value;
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt NOT NULL")]
        public short Tran_Code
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
    }
    
    /// <summary>
    /// Holds one card layout row with an ID, name, type, stock, binary layout data, printer and
    /// printer type, a rotate flag, three nullable track values, a nullable related ID and barcode
    /// settings text. Property names such as card_name, card_type and rotate are lower case here
    /// but capitalized in ID_GetBackCardDataResult, so copying between them means mapping each name
    /// by hand.
    /// </summary>
    public class ID_GetAllCardsResult
    {
        
        private int _Card_ID;
        
        /// <summary>
        /// Field and property keep the lower-case spelling card_name; Storage refers to this exact
        /// name.
        /// </summary>
        private string _card_name;
        
        private int _card_type;
        
        private string _Card_Stock;
        
        /// <summary>
        /// Binary is the LINQ to SQL wrapper around a byte array and is immutable; ToArray returns
        /// the bytes. The Image column type is the SQL Server large binary type.
        /// </summary>
        private System.Data.Linq.Binary _Card_Data;
        
        private string _Printer;
        
        private string _PrinterType;
        
        /// <summary>
        /// A Bit NOT NULL column read as bool, so it is never null; a fresh instance holds false.
        /// </summary>
        private bool _rotate;
        
        /// <summary>
        /// The three Track columns are independent nullable ints; any of them may be null in a row
        /// while the others hold numbers.
        /// </summary>
        private System.Nullable<int> _Track1;
        
        private System.Nullable<int> _Track2;
        
        private System.Nullable<int> _Track3;
        
        private System.Nullable<int> _related_id;
        
        private string _BarcodeSettings;
        
        public ID_GetAllCardsResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_ID", DbType="Int NOT NULL")]
        public int Card_ID
        {
            get
            {
                return this._Card_ID;
            }
            set
            {
                if ((this._Card_ID != value))
                {
                    this._Card_ID = value;
                }
            }
        }
        
        /// <summary>
        /// CanBeNull=false declares the column as not null only for the mapper; the setter itself
        /// does not reject null, so an instance built in code can still hold null here.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_card_name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string card_name
        {
            get
            {
                return this._card_name;
            }
            set
            {
                if ((this._card_name != value))
                {
                    this._card_name = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_card_type", DbType="Int NOT NULL")]
        public int card_type
        {
            get
            {
                return this._card_type;
            }
            set
            {
                if ((this._card_type != value))
                {
                    this._card_type = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Stock", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string Card_Stock
        {
            get
            {
                return this._Card_Stock;
            }
            set
            {
                if ((this._Card_Stock != value))
                {
                    this._Card_Stock = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Data", DbType="Image NOT NULL", CanBeNull=false)]
        public System.Data.Linq.Binary Card_Data
        {
            get
            {
                return this._Card_Data;
            }
            set
            {
                // Compared through the equality operator of Binary, which checks the bytes, so
                // assigning a different instance with the same contents leaves the current
                // instance stored.
                if ((this._Card_Data != value))
                {
                    this._Card_Data = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Printer", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string Printer
        {
            get
            {
                return this._Printer;
            }
            set
            {
                if ((this._Printer != value))
                {
                    this._Printer = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PrinterType", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string PrinterType
        {
            get
            {
                return this._PrinterType;
            }
            set
            {
                if ((this._PrinterType != value))
                {
                    this._PrinterType = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_rotate", DbType="Bit NOT NULL")]
        public bool rotate
        {
            get
            {
                return this._rotate;
            }
            set
            {
                if ((this._rotate != value))
                {
                    this._rotate = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track1", DbType="Int")]
        public System.Nullable<int> Track1
        {
            get
            {
                return this._Track1;
            }
            set
            {
                if ((this._Track1 != value))
                {
                    this._Track1 = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track2", DbType="Int")]
        public System.Nullable<int> Track2
        {
            get
            {
                return this._Track2;
            }
            set
            {
                if ((this._Track2 != value))
                {
                    this._Track2 = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track3", DbType="Int")]
        public System.Nullable<int> Track3
        {
            get
            {
                return this._Track3;
            }
            set
            {
                if ((this._Track3 != value))
                {
                    this._Track3 = value;
                }
            }
        }
        
        /// <summary>
        /// Nullable int with no NOT NULL; the row may carry no related ID, in which case this is
        /// null rather than 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_related_id", DbType="Int")]
        public System.Nullable<int> related_id
        {
            get
            {
                return this._related_id;
            }
            set
            {
                if ((this._related_id != value))
                {
                    this._related_id = value;
                }
            }
        }
        
        /// <summary>
        /// NVarChar(1000) allows a longer text than the 50-character columns here; the setter
        /// stores any length, and null when the column is NULL.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BarcodeSettings", DbType="NVarChar(1000)")]
        public string BarcodeSettings
        {
            get
            {
                return this._BarcodeSettings;
            }
            set
            {
                if ((this._BarcodeSettings != value))
                {
                    this._BarcodeSettings = value;
                }
            }
        }
    }
    
    /// <summary>
    /// Holds one card layout row with the same columns and SQL types as ID_GetAllCardsResult, minus
    /// Card_ID and related_id, and with capitalized names Card_Name, Card_Type and Rotate. A row of
    /// this type therefore cannot be linked back to a card ID from its own fields.
    /// </summary>
    public class ID_GetBackCardDataResult
    {
        
        private string _Card_Name;
        
        /// <summary>
        /// Same Image NOT NULL mapping as Card_Data in ID_GetAllCardsResult, so the bytes read the
        /// same way through Binary.
        /// </summary>
        private System.Data.Linq.Binary _Card_Data;
        
        private string _Printer;
        
        private string _PrinterType;
        
        private int _Card_Type;
        
        private string _Card_Stock;
        
        /// <summary>
        /// Capitalized as _Rotate here, unlike _rotate in ID_GetAllCardsResult; each Storage string
        /// must match its own class's field.
        /// </summary>
        private bool _Rotate;
        
        private System.Nullable<int> _Track1;
        
        private System.Nullable<int> _Track2;
        
        private System.Nullable<int> _Track3;
        
        private string _BarcodeSettings;
        
        public ID_GetBackCardDataResult()
        {
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string Card_Name
        {
            get
            {
                return this._Card_Name;
            }
            set
            {
                if ((this._Card_Name != value))
                {
                    this._Card_Name = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Data", DbType="Image NOT NULL", CanBeNull=false)]
        public System.Data.Linq.Binary Card_Data
        {
            get
            {
                return this._Card_Data;
            }
            set
            {
                if ((this._Card_Data != value))
                {
                    this._Card_Data = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Printer", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string Printer
        {
            get
            {
                return this._Printer;
            }
            set
            {
                if ((this._Printer != value))
                {
                    this._Printer = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PrinterType", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string PrinterType
        {
            get
            {
                return this._PrinterType;
            }
            set
            {
                if ((this._PrinterType != value))
                {
                    this._PrinterType = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Type", DbType="Int NOT NULL")]
        public int Card_Type
        {
            get
            {
                return this._Card_Type;
            }
            set
            {
                if ((this._Card_Type != value))
                {
                    this._Card_Type = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Stock", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string Card_Stock
        {
            get
            {
                return this._Card_Stock;
            }
            set
            {
                if ((this._Card_Stock != value))
                {
                    this._Card_Stock = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rotate", DbType="Bit NOT NULL")]
        public bool Rotate
        {
            get
            {
                return this._Rotate;
            }
            set
            {
                if ((this._Rotate != value))
                {
                    this._Rotate = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track1", DbType="Int")]
        public System.Nullable<int> Track1
        {
            get
            {
                return this._Track1;
            }
            set
            {
                if ((this._Track1 != value))
                {
                    this._Track1 = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track2", DbType="Int")]
        public System.Nullable<int> Track2
        {
            get
            {
                return this._Track2;
            }
            set
            {
                if ((this._Track2 != value))
                {
                    this._Track2 = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track3", DbType="Int")]
        public System.Nullable<int> Track3
        {
            get
            {
                return this._Track3;
            }
            set
            {
                if ((this._Track3 != value))
                {
                    this._Track3 = value;
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BarcodeSettings", DbType="NVarChar(1000)")]
        public string BarcodeSettings
        {
            get
            {
                return this._BarcodeSettings;
            }
            set
            {
                // Last setter of the file; like every other one it compares with != first, so
                // assigning the current string again, or null over null, does not write.
                if ((this._BarcodeSettings != value))
                {
                    this._BarcodeSettings = value;
                }
            }
        }
    }
}
