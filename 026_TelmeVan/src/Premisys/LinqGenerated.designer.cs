#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	public class ID_Status_404Result
	{

		private short _SourceDatabaseId;

		private short _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_404Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_Status_404_InputsResult
	{

		private short _SourceDatabaseId;

		private short _Mercury_Index;

		private string _Name;

		public ID_Status_404_InputsResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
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

	public class ID_Status_404_OutputsResult
	{

		private short _SourceDatabaseId;

		private short _Mercury_Index;

		private string _Name;

		public ID_Status_404_OutputsResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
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

	public class ID_Status_404_ReadersResult
	{

		private short _SourceDatabaseId;

		private short _Mercury_Index;

		private string _Name;

		public ID_Status_404_ReadersResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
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

	public class ID_Status_405Result
	{

		private short _SourceDatabaseId;

		private short? _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_405Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt")]
		public short? Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_Status_406Result
	{

		private short _SourceDatabaseId;

		private short? _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_406Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt")]
		public short? Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_Status_407Result
	{

		private short _SourceDatabaseId;

		private short? _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_407Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt")]
		public short? Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_Status_408Result
	{

		private short? _SourceDatabaseId;

		private int? _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_408Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt")]
		public short? SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="Int")]
		public int? Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_Status_410Result
	{

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private short _Mercury_Index;

		private short _SourceDatabaseId;

		private string _Name;

		public ID_Status_410Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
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

	public class ID_Status_411Result
	{

		private short _SourceDatabaseId;

		private short? _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_411Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt NOT NULL")]
		public short SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt")]
		public short? Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_Status_411_NamesResult
	{

		private string _Name;

		public ID_Status_411_NamesResult()
		{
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

	public class ID_Status_412Result
	{

		private short? _SourceDatabaseId;

		private short? _Mercury_Index;

		private short _SITE_ID;

		private short _Channel_ID;

		private short _SCP_ID;

		private string _Name;

		public ID_Status_412Result()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDatabaseId", DbType="SmallInt")]
		public short? SourceDatabaseId
		{
			get
			{
				return this._SourceDatabaseId;
			}
			set
			{
				if ((this._SourceDatabaseId != value))
				{
					this._SourceDatabaseId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt")]
		public short? Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

	public class ID_SubTypeLookupResult
	{

		private short _SubType_ID;

		private string _SubTypeName;

		private short _NameSpace_ID;

		public ID_SubTypeLookupResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubType_ID", DbType="SmallInt NOT NULL")]
		public short SubType_ID
		{
			get
			{
				return this._SubType_ID;
			}
			set
			{
				if ((this._SubType_ID != value))
				{
					this._SubType_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubTypeName", DbType="NVarChar(50)")]
		public string SubTypeName
		{
			get
			{
				return this._SubTypeName;
			}
			set
			{
				if ((this._SubTypeName != value))
				{
					this._SubTypeName = value;
				}
			}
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
	}

	public class ID_ThumbNailReadResult
	{

		private short _Thumbnail_ID;

		private string _TableName;

		private string _FieldName;

		private short _StorageMode_ID;

		public ID_ThumbNailReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Thumbnail_ID", DbType="SmallInt NOT NULL")]
		public short Thumbnail_ID
		{
			get
			{
				return this._Thumbnail_ID;
			}
			set
			{
				if ((this._Thumbnail_ID != value))
				{
					this._Thumbnail_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TableName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string TableName
		{
			get
			{
				return this._TableName;
			}
			set
			{
				if ((this._TableName != value))
				{
					this._TableName = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FieldName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string FieldName
		{
			get
			{
				return this._FieldName;
			}
			set
			{
				if ((this._FieldName != value))
				{
					this._FieldName = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StorageMode_ID", DbType="SmallInt NOT NULL")]
		public short StorageMode_ID
		{
			get
			{
				return this._StorageMode_ID;
			}
			set
			{
				if ((this._StorageMode_ID != value))
				{
					this._StorageMode_ID = value;
				}
			}
		}
	}

	public class ID_TimeIntervalReadResult
	{

		private short _TimeZone_ID;

		private short _Interval_ID;

		private System.Nullable<System.DateTime> _StartTime;

		private System.Nullable<System.DateTime> _EndTime;

		private short _DayMask;

		private bool _Enable;

		public ID_TimeIntervalReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="SmallInt NOT NULL")]
		public short TimeZone_ID
		{
			get
			{
				return this._TimeZone_ID;
			}
			set
			{
				if ((this._TimeZone_ID != value))
				{
					this._TimeZone_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Interval_ID", DbType="SmallInt NOT NULL")]
		public short Interval_ID
		{
			get
			{
				return this._Interval_ID;
			}
			set
			{
				if ((this._Interval_ID != value))
				{
					this._Interval_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StartTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> StartTime
		{
			get
			{
				return this._StartTime;
			}
			set
			{
				if ((this._StartTime != value))
				{
					this._StartTime = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EndTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> EndTime
		{
			get
			{
				return this._EndTime;
			}
			set
			{
				if ((this._EndTime != value))
				{
					this._EndTime = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DayMask", DbType="SmallInt NOT NULL")]
		public short DayMask
		{
			get
			{
				return this._DayMask;
			}
			set
			{
				if ((this._DayMask != value))
				{
					this._DayMask = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enable", DbType="Bit NOT NULL")]
		public bool Enable
		{
			get
			{
				return this._Enable;
			}
			set
			{
				if ((this._Enable != value))
				{
					this._Enable = value;
				}
			}
		}
	}

	public class ID_TimeZoneAccessLevelLookupResult
	{

		private int _TimeZone_ID;

		private string _Name;

		private string _Description;

		public ID_TimeZoneAccessLevelLookupResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="Int NOT NULL")]
		public int TimeZone_ID
		{
			get
			{
				return this._TimeZone_ID;
			}
			set
			{
				if ((this._TimeZone_ID != value))
				{
					this._TimeZone_ID = value;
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

	public class ID_TimeZoneLookupResult
	{

		private short _SCP_ID;

		private short _Mercury_Index;

		private short _DB_ID;

		private string _Name;

		private string _Description;

		public ID_TimeZoneLookupResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Index
		{
			get
			{
				return this._Mercury_Index;
			}
			set
			{
				if ((this._Mercury_Index != value))
				{
					this._Mercury_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DB_ID", DbType="SmallInt NOT NULL")]
		public short DB_ID
		{
			get
			{
				return this._DB_ID;
			}
			set
			{
				if ((this._DB_ID != value))
				{
					this._DB_ID = value;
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
}
#pragma warning restore 1591
