/*
 * Declares plain row classes that LINQ to SQL fills from query results, one property per returned
 * column. Each ColumnAttribute names a private field in Storage, and LINQ to SQL writes that field
 * directly while loading a row, so the setters run only when other code assigns a property. The
 * classes share no state and need no call order. A new instance holds defaults (0, false,
 * Guid.Empty, null) until a row fills it. The Lookup shapes repeat the columns of the matching
 * Read shape and add Name, plus Description for the alarm one.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;
using TelmeVan.Premisys;


namespace TelmeVan.Premisys
{
	/// <summary>
	/// Five-column row shape. AlarmAckPriorityLevel_ID and UserID are non-nullable value types that
	/// match their NOT NULL DbTypes, so neither can hold a missing value.
	/// </summary>
	public class ID_AlarmAckPriorityLevelReadResult
	{
		
		/// <summary>
		/// This field is named as a string in the Storage setting below and is resolved by
		/// reflection, so renaming it without changing that string breaks loading at run time.
		/// </summary>
		private int _AlarmAckPriorityLevel_ID;
		
		private System.Nullable<int> _PriorityLevel_ID;
		
		private System.Nullable<int> _AlarmAckPriorityFlags;
		
		private System.Guid _UserID;
		
		private string _SoundFile;

        /// <summary>
        /// LINQ to SQL needs this parameterless constructor to create the instance before it writes
        /// the fields.
        /// </summary>
        public ID_AlarmAckPriorityLevelReadResult()
		{
		}
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityLevel_ID", DbType="Int NOT NULL")]
		public int AlarmAckPriorityLevel_ID
		{
			get
			{
				return this._AlarmAckPriorityLevel_ID;
			}
			set
			{
				// Writes only on a change. No notification follows, so skipping an equal value has
				// no visible effect.
				if ((this._AlarmAckPriorityLevel_ID != value))
				{
					this._AlarmAckPriorityLevel_ID = value;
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
				// This is a lifted comparison on int?. Replacing null with 5 counts as a change
				// and is written, while null over null counts as equal and is skipped.
				if ((this._PriorityLevel_ID != value))
				{
					this._PriorityLevel_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityFlags", DbType="Int")]
		public System.Nullable<int> AlarmAckPriorityFlags
		{
			get
			{
				return this._AlarmAckPriorityFlags;
			}
			set
			{
				if ((this._AlarmAckPriorityFlags != value))
				{
					this._AlarmAckPriorityFlags = value;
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
				// Guid inequality compares all 16 bytes by value, so an equal Guid built
				// separately leaves the field untouched.
				if ((this._UserID != value))
				{
					this._UserID = value;
				}
			}
		}
		
		/// <summary>
		/// The 255 length exists only in the attribute. The setter accepts and stores a longer
		/// string without complaint.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SoundFile", DbType="NVarChar(255)")]
		public string SoundFile
		{
			get
			{
				return this._SoundFile;
			}
			set
			{
				// String inequality is ordinal and case-sensitive, so "a" replacing "A" counts as
				// a change and is written.
				if ((this._SoundFile != value))
				{
					this._SoundFile = value;
				}
			}
		}
    }

    /// <summary>
    /// Repeats the five columns and types of ID_AlarmAckPriorityLevelReadResult and adds Name and
    /// Description. A DbType change to a shared column must be made in both classes to keep them
    /// matching.
    /// </summary>
    public class ID_AlarmAckPriorityLevelLookupResult
	{
		
		private int _AlarmAckPriorityLevel_ID;
		
		private System.Nullable<int> _PriorityLevel_ID;
		
		private System.Nullable<int> _AlarmAckPriorityFlags;
		
		private System.Guid _UserID;
		
		private string _SoundFile;
		
		private string _Name;
		
		private string _Description;

        public ID_AlarmAckPriorityLevelLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityLevel_ID", DbType="Int NOT NULL")]
		public int AlarmAckPriorityLevel_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityFlags", DbType="Int")]
		public System.Nullable<int> AlarmAckPriorityFlags
		{
			get
			{
				return this._AlarmAckPriorityFlags;
			}
			set
			{
				if ((this._AlarmAckPriorityFlags != value))
				{
					this._AlarmAckPriorityFlags = value;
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SoundFile", DbType="NVarChar(255)")]
		public string SoundFile
		{
			get
			{
				return this._SoundFile;
			}
			set
			{
				if ((this._SoundFile != value))
				{
					this._SoundFile = value;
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
	}
	
	/// <summary>
	/// Map row keyed by a SmallInt. ID_MapReadResult carries the same four columns without Name.
	/// </summary>
	public class ID_MapLookupResult
	{
		
		/// <summary>
		/// A short matches SmallInt exactly, covering -32768 to 32767, so a stored 300 arrives as
		/// 300 with no conversion.
		/// </summary>
		private short _Map_ID;
		
		private string _FileName;
		
		private string _FullPath;
		
		/// <summary>
		/// Bit NOT NULL maps to a plain bool, which reads false on a new instance until a row is
		/// loaded.
		/// </summary>
		private bool _DBStore;
		
		private string _Name;


		public ID_MapLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Map_ID", DbType="SmallInt NOT NULL")]
		public short Map_ID
		{
			get
			{
				return this._Map_ID;
			}
			set
			{
				if ((this._Map_ID != value))
				{
					this._Map_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileName", DbType="NVarChar(255)")]
		public string FileName
		{
			get
			{
				return this._FileName;
			}
			set
			{
				if ((this._FileName != value))
				{
					this._FileName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FullPath", DbType="NVarChar(255)")]
		public string FullPath
		{
			get
			{
				return this._FullPath;
			}
			set
			{
				if ((this._FullPath != value))
				{
					this._FullPath = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBStore", DbType="Bit NOT NULL")]
		public bool DBStore
		{
			get
			{
				return this._DBStore;
			}
			set
			{
				if ((this._DBStore != value))
				{
					this._DBStore = value;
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
    }
	
	/// <summary>
	/// Same Map_ID, FileName, FullPath and DBStore columns and types as ID_MapLookupResult, without
	/// Name.
	/// </summary>
	public class ID_MapReadResult
	{
		private short _Map_ID;
		
		private string _FileName;
		
		private string _FullPath;
		
		private bool _DBStore;


		public ID_MapReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Map_ID", DbType="SmallInt NOT NULL")]
		public short Map_ID
		{
			get
			{
				return this._Map_ID;
			}
			set
			{
				if ((this._Map_ID != value))
				{
					this._Map_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileName", DbType="NVarChar(255)")]
		public string FileName
		{
			get
			{
				return this._FileName;
			}
			set
			{
				if ((this._FileName != value))
				{
					this._FileName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FullPath", DbType="NVarChar(255)")]
		public string FullPath
		{
			get
			{
				return this._FullPath;
			}
			set
			{
				if ((this._FullPath != value))
				{
					this._FullPath = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBStore", DbType="Bit NOT NULL")]
		public bool DBStore
		{
			get
			{
				return this._DBStore;
			}
			set
			{
				if ((this._DBStore != value))
				{
					this._DBStore = value;
				}
			}
		}
	}

    /// <summary>
    /// Single-column shape. NextDatabaseID is NOT NULL and non-nullable, so an unfilled instance
    /// reads 0.
    /// </summary>
    public class ID_GetNextGlobalDatabaseIDResult
	{
		private int _NextDatabaseID;


		public ID_GetNextGlobalDatabaseIDResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NextDatabaseID", DbType="Int NOT NULL")]
		public int NextDatabaseID
		{
			get
			{
				return this._NextDatabaseID;
			}
			set
			{
				if ((this._NextDatabaseID != value))
				{
					this._NextDatabaseID = value;
				}
			}
		}
    }

    /// <summary>
    /// Both Node_ID and NameSpace_ID are SmallInt, but only Node_ID is nullable.
    /// </summary>
    public class ID_HardwareTemplateReadResult
	{
		
		private short _NameSpace_ID;
		
		private string _UI_ID;
		
		private string _TypeName;
		
		private System.Nullable<short> _Node_ID;
		
		private string _Name;
		
		private string _Description;


		public ID_HardwareTemplateReadResult()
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
		
		/// <summary>
		/// This is the only member in these classes that sets CanBeNull=false, matching its NOT
		/// NULL DbType. TypeName, Name and Description allow NULL.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string UI_ID
		{
			get
			{
				return this._UI_ID;
			}
			set
			{
				if ((this._UI_ID != value))
				{
					this._UI_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeName", DbType="NVarChar(255)")]
		public string TypeName
		{
			get
			{
				return this._TypeName;
			}
			set
			{
				if ((this._TypeName != value))
				{
					this._TypeName = value;
				}
			}
		}
		
		/// <summary>
		/// With short?, a NULL Node_ID stays null instead of collapsing to 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt")]
		public System.Nullable<short> Node_ID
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
	
	/// <summary>
	/// One nullable BigInt column. A NULL IpAddress is kept as null and is never turned into 0.
	/// </summary>
	public class ID_SioAssignIPResult
	{
		
		private System.Nullable<long> _IpAddress;


		public ID_SioAssignIPResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpAddress", DbType="BigInt")]
		public System.Nullable<long> IpAddress
		{
			get
			{
				return this._IpAddress;
			}
			set
			{
				if ((this._IpAddress != value))
				{
					this._IpAddress = value;
				}
			}
		}
    }
}
