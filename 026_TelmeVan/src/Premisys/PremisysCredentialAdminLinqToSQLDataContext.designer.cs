#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	public partial class ID_TransUserCmndXReadResult
	{
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _UserCommandID;
		
		private System.Nullable<long> _UserID;
		
		private System.Nullable<short> _ArgCount;
		
		private System.Nullable<int> _Arg1;
		
		private System.Nullable<int> _Arg2;
		
		private System.Nullable<int> _Arg3;
		
		private System.Nullable<int> _Arg4;
		
		public ID_TransUserCmndXReadResult()
		{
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserCommandID", DbType="SmallInt")]
		public System.Nullable<short> UserCommandID
		{
			get
			{
				return this._UserCommandID;
			}
			set
			{
				if ((this._UserCommandID != value))
				{
					this._UserCommandID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="BigInt")]
		public System.Nullable<long> UserID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ArgCount", DbType="SmallInt")]
		public System.Nullable<short> ArgCount
		{
			get
			{
				return this._ArgCount;
			}
			set
			{
				if ((this._ArgCount != value))
				{
					this._ArgCount = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Arg1", DbType="Int")]
		public System.Nullable<int> Arg1
		{
			get
			{
				return this._Arg1;
			}
			set
			{
				if ((this._Arg1 != value))
				{
					this._Arg1 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Arg2", DbType="Int")]
		public System.Nullable<int> Arg2
		{
			get
			{
				return this._Arg2;
			}
			set
			{
				if ((this._Arg2 != value))
				{
					this._Arg2 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Arg3", DbType="Int")]
		public System.Nullable<int> Arg3
		{
			get
			{
				return this._Arg3;
			}
			set
			{
				if ((this._Arg3 != value))
				{
					this._Arg3 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Arg4", DbType="Int")]
		public System.Nullable<int> Arg4
		{
			get
			{
				return this._Arg4;
			}
			set
			{
				if ((this._Arg4 != value))
				{
					this._Arg4 = value;
				}
			}
		}
	}
	
	public partial class ID_TSFieldActionReadResult
	{
		
		private int _TSAction_ID;
		
		public ID_TSFieldActionReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TSAction_ID", DbType="Int NOT NULL")]
		public int TSAction_ID
		{
			get
			{
				return this._TSAction_ID;
			}
			set
			{
				if ((this._TSAction_ID != value))
				{
					this._TSAction_ID = value;
				}
			}
		}
	}
	
	public partial class ID_UserGroupLookupResult
	{
		
		private int _group_id;
		
		private string _display_name;
		
		private string _description;
		
		public ID_UserGroupLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_group_id", DbType="Int NOT NULL")]
		public int group_id
		{
			get
			{
				return this._group_id;
			}
			set
			{
				if ((this._group_id != value))
				{
					this._group_id = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_display_name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string display_name
		{
			get
			{
				return this._display_name;
			}
			set
			{
				if ((this._display_name != value))
				{
					this._display_name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_description", DbType="NVarChar(255)")]
		public string description
		{
			get
			{
				return this._description;
			}
			set
			{
				if ((this._description != value))
				{
					this._description = value;
				}
			}
		}
	}
	
	public partial class ID_UserGroupLookupNotInResult
	{
		
		private int _group_id;
		
		private string _display_name;
		
		private string _description;
		
		public ID_UserGroupLookupNotInResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_group_id", DbType="Int NOT NULL")]
		public int group_id
		{
			get
			{
				return this._group_id;
			}
			set
			{
				if ((this._group_id != value))
				{
					this._group_id = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_display_name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string display_name
		{
			get
			{
				return this._display_name;
			}
			set
			{
				if ((this._display_name != value))
				{
					this._display_name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_description", DbType="NVarChar(255)")]
		public string description
		{
			get
			{
				return this._description;
			}
			set
			{
				if ((this._description != value))
				{
					this._description = value;
				}
			}
		}
	}
	
	public partial class ID_UserLevelCollectionLookupResult
	{
		
		private short _UserLevel_ID;
		
		private string _Name;
		
		private string _Description;
		
		private string _UI_ID;
		
		public ID_UserLevelCollectionLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserLevel_ID", DbType="SmallInt NOT NULL")]
		public short UserLevel_ID
		{
			get
			{
				return this._UserLevel_ID;
			}
			set
			{
				if ((this._UserLevel_ID != value))
				{
					this._UserLevel_ID = value;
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
	}
	
	public partial class ID_UserLevelReadResult
	{
		
		private short _UserLevel_ID;
		
		public ID_UserLevelReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserLevel_ID", DbType="SmallInt NOT NULL")]
		public short UserLevel_ID
		{
			get
			{
				return this._UserLevel_ID;
			}
			set
			{
				if ((this._UserLevel_ID != value))
				{
					this._UserLevel_ID = value;
				}
			}
		}
	}
	
	public partial class ID_ValidDefaultResult
	{
		
		private System.Nullable<long> _ErrorNum;
		
		private string _ErrorMsg;
		
		public ID_ValidDefaultResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ErrorNum", DbType="BigInt")]
		public System.Nullable<long> ErrorNum
		{
			get
			{
				return this._ErrorNum;
			}
			set
			{
				if ((this._ErrorNum != value))
				{
					this._ErrorNum = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ErrorMsg", DbType="VarChar(2000)")]
		public string ErrorMsg
		{
			get
			{
				return this._ErrorMsg;
			}
			set
			{
				if ((this._ErrorMsg != value))
				{
					this._ErrorMsg = value;
				}
			}
		}
	}
	
	public partial class ID_GetAllLayoutNamesResult
	{
		
		private string _Name;
		
		private int _layout_id;
		
		public ID_GetAllLayoutNamesResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_layout_id", DbType="Int NOT NULL")]
		public int layout_id
		{
			get
			{
				return this._layout_id;
			}
			set
			{
				if ((this._layout_id != value))
				{
					this._layout_id = value;
				}
			}
		}
	}
	
	public partial class ID_UserLevelLookupResult
	{
		
		private short _UserLevel_ID;
		
		private string _Name;
		
		private string _Description;
		
		private string _UI_ID;
		
		public ID_UserLevelLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserLevel_ID", DbType="SmallInt NOT NULL")]
		public short UserLevel_ID
		{
			get
			{
				return this._UserLevel_ID;
			}
			set
			{
				if ((this._UserLevel_ID != value))
				{
					this._UserLevel_ID = value;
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
	}
	
	public partial class ID_DoorAccessRightsResult
	{
		
		private short _TimeZone_ID;
		
		private long _CardNum;
		
		private short _Door_ID;
		
		private long _Cardholder_ID;
		
		public ID_DoorAccessRightsResult()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardNum", DbType="BigInt NOT NULL")]
		public long CardNum
		{
			get
			{
				return this._CardNum;
			}
			set
			{
				if ((this._CardNum != value))
				{
					this._CardNum = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_ID", DbType="SmallInt NOT NULL")]
		public short Door_ID
		{
			get
			{
				return this._Door_ID;
			}
			set
			{
				if ((this._Door_ID != value))
				{
					this._Door_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_ID", DbType="BigInt NOT NULL")]
		public long Cardholder_ID
		{
			get
			{
				return this._Cardholder_ID;
			}
			set
			{
				if ((this._Cardholder_ID != value))
				{
					this._Cardholder_ID = value;
				}
			}
		}
	}
	
	public partial class ID_ElevatorAccessRightsResult
	{
		
		private short _TimeZone_ID;
		
		private long _CardNum;
		
		private System.Nullable<int> _FloorNum;
		
		private short _Elevator_ID;
		
		private long _Cardholder_ID;
		
		public ID_ElevatorAccessRightsResult()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardNum", DbType="BigInt NOT NULL")]
		public long CardNum
		{
			get
			{
				return this._CardNum;
			}
			set
			{
				if ((this._CardNum != value))
				{
					this._CardNum = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FloorNum", DbType="Int")]
		public System.Nullable<int> FloorNum
		{
			get
			{
				return this._FloorNum;
			}
			set
			{
				if ((this._FloorNum != value))
				{
					this._FloorNum = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Elevator_ID", DbType="SmallInt NOT NULL")]
		public short Elevator_ID
		{
			get
			{
				return this._Elevator_ID;
			}
			set
			{
				if ((this._Elevator_ID != value))
				{
					this._Elevator_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_ID", DbType="BigInt NOT NULL")]
		public long Cardholder_ID
		{
			get
			{
				return this._Cardholder_ID;
			}
			set
			{
				if ((this._Cardholder_ID != value))
				{
					this._Cardholder_ID = value;
				}
			}
		}
	}
	
	public partial class ID_GetNextDatabaseIDResult
	{
		
		private int _NextDatabaseID;
		
		public ID_GetNextDatabaseIDResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NextDatabaseID", DbType="Int")]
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
}
#pragma warning restore 1591
