namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    using System.ComponentModel;
    using System;

	public partial class ID_LanguageReadResult
	{

		private short _Language_ID;

		private string _Name;

		private string _Description;

		private System.Nullable<int> _LCID;

		private string _LookupServer;

		private string _LookupDatabase;

		private string _LookupUser;

		private string _LookupPassword;

		private System.Nullable<bool> _Available;

		private string _CultureName;

		private System.Nullable<short> _ImageIndex;

		public ID_LanguageReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Language_ID", DbType="SmallInt NOT NULL")]
		public short Language_ID
		{
			get
			{
				return this._Language_ID;
			}
			set
			{
				if ((this._Language_ID != value))
				{
					this._Language_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LCID", DbType="Int")]
		public System.Nullable<int> LCID
		{
			get
			{
				return this._LCID;
			}
			set
			{
				if ((this._LCID != value))
				{
					this._LCID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupServer", DbType="NVarChar(100)")]
		public string LookupServer
		{
			get
			{
				return this._LookupServer;
			}
			set
			{
				if ((this._LookupServer != value))
				{
					this._LookupServer = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupDatabase", DbType="NVarChar(100)")]
		public string LookupDatabase
		{
			get
			{
				return this._LookupDatabase;
			}
			set
			{
				if ((this._LookupDatabase != value))
				{
					this._LookupDatabase = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupUser", DbType="NVarChar(50)")]
		public string LookupUser
		{
			get
			{
				return this._LookupUser;
			}
			set
			{
				if ((this._LookupUser != value))
				{
					this._LookupUser = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupPassword", DbType="NVarChar(50)")]
		public string LookupPassword
		{
			get
			{
				return this._LookupPassword;
			}
			set
			{
				if ((this._LookupPassword != value))
				{
					this._LookupPassword = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Available", DbType="Bit")]
		public System.Nullable<bool> Available
		{
			get
			{
				return this._Available;
			}
			set
			{
				if ((this._Available != value))
				{
					this._Available = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CultureName", DbType="NVarChar(50)")]
		public string CultureName
		{
			get
			{
				return this._CultureName;
			}
			set
			{
				if ((this._CultureName != value))
				{
					this._CultureName = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ImageIndex", DbType="SmallInt")]
		public System.Nullable<short> ImageIndex
		{
			get
			{
				return this._ImageIndex;
			}
			set
			{
				if ((this._ImageIndex != value))
				{
					this._ImageIndex = value;
				}
			}
		}
	}

    public partial class ID_LanguageReadByNameResult
    {

        private short _Language_ID;

        private string _Name;

        private string _Description;

        private System.Nullable<int> _LCID;

        private string _LookupServer;

        private string _LookupDatabase;

        private string _LookupUser;

        private string _LookupPassword;

        private System.Nullable<bool> _Available;

        private string _CultureName;

        private System.Nullable<short> _ImageIndex;

        public ID_LanguageReadByNameResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Language_ID", DbType = "SmallInt NOT NULL")]
        public short Language_ID
        {
            get
            {
                return this._Language_ID;
            }
            set
            {
                if ((this._Language_ID != value))
                {
                    this._Language_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(50)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Description", DbType = "NVarChar(150)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LCID", DbType = "Int")]
        public System.Nullable<int> LCID
        {
            get
            {
                return this._LCID;
            }
            set
            {
                if ((this._LCID != value))
                {
                    this._LCID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LookupServer", DbType = "NVarChar(100)")]
        public string LookupServer
        {
            get
            {
                return this._LookupServer;
            }
            set
            {
                if ((this._LookupServer != value))
                {
                    this._LookupServer = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LookupDatabase", DbType = "NVarChar(100)")]
        public string LookupDatabase
        {
            get
            {
                return this._LookupDatabase;
            }
            set
            {
                if ((this._LookupDatabase != value))
                {
                    this._LookupDatabase = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LookupUser", DbType = "NVarChar(50)")]
        public string LookupUser
        {
            get
            {
                return this._LookupUser;
            }
            set
            {
                if ((this._LookupUser != value))
                {
                    this._LookupUser = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LookupPassword", DbType = "NVarChar(50)")]
        public string LookupPassword
        {
            get
            {
                return this._LookupPassword;
            }
            set
            {
                if ((this._LookupPassword != value))
                {
                    this._LookupPassword = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Available", DbType = "Bit")]
        public System.Nullable<bool> Available
        {
            get
            {
                return this._Available;
            }
            set
            {
                if ((this._Available != value))
                {
                    this._Available = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CultureName", DbType = "NVarChar(50)")]
        public string CultureName
        {
            get
            {
                return this._CultureName;
            }
            set
            {
                if ((this._CultureName != value))
                {
                    this._CultureName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ImageIndex", DbType = "SmallInt")]
        public System.Nullable<short> ImageIndex
        {
            get
            {
                return this._ImageIndex;
            }
            set
            {
                if ((this._ImageIndex != value))
                {
                    this._ImageIndex = value;
                }
            }
        }
    }

    public partial class ID_MonitorPointGroupLookupResult
    {

        private int _MPG_ID;

        private string _Name;

        private string _Description;

        public ID_MonitorPointGroupLookupResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MPG_ID", DbType = "Int NOT NULL")]
        public int MPG_ID
        {
            get
            {
                return this._MPG_ID;
            }
            set
            {
                if ((this._MPG_ID != value))
                {
                    this._MPG_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(255)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Description", DbType = "NVarChar(255)")]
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

    public partial class ID_MonitorPointGroupValueReadResult
    {

        private short _Value_ID;

        private string _Name;

        private string _Description;

        public ID_MonitorPointGroupValueReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Value_ID", DbType = "SmallInt NOT NULL")]
        public short Value_ID
        {
            get
            {
                return this._Value_ID;
            }
            set
            {
                if ((this._Value_ID != value))
                {
                    this._Value_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(50)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Description", DbType = "NVarChar(50)")]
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

    public partial class ID_MonitorPointLookupResult
    {

        private short _MonitorPoint_ID;

        private string _Name;

        private string _Description;

        public ID_MonitorPointLookupResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorPoint_ID", DbType = "SmallInt NOT NULL")]
        public short MonitorPoint_ID
        {
            get
            {
                return this._MonitorPoint_ID;
            }
            set
            {
                if ((this._MonitorPoint_ID != value))
                {
                    this._MonitorPoint_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Name", DbType = "NVarChar(255)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Description", DbType = "NVarChar(255)")]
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

    public partial class ID_MonitorPointReadResult
    {

        private short _MonitorPoint_ID;

        private System.Nullable<short> _Input_ID;

        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _Mercury_MonitorPoint_Index;

        private System.Nullable<short> _MonitorPointMode_ID;

        private System.Nullable<short> _LogFunctionCode_ID;

        private System.Nullable<short> _Entry_Delay;

        private System.Nullable<short> _Exit_Delay;

        public ID_MonitorPointReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorPoint_ID", DbType = "SmallInt NOT NULL")]
        public short MonitorPoint_ID
        {
            get
            {
                return this._MonitorPoint_ID;
            }
            set
            {
                if ((this._MonitorPoint_ID != value))
                {
                    this._MonitorPoint_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Input_ID", DbType = "SmallInt")]
        public System.Nullable<short> Input_ID
        {
            get
            {
                return this._Input_ID;
            }
            set
            {
                if ((this._Input_ID != value))
                {
                    this._Input_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_MonitorPoint_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_MonitorPoint_Index
        {
            get
            {
                return this._Mercury_MonitorPoint_Index;
            }
            set
            {
                if ((this._Mercury_MonitorPoint_Index != value))
                {
                    this._Mercury_MonitorPoint_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorPointMode_ID", DbType = "SmallInt")]
        public System.Nullable<short> MonitorPointMode_ID
        {
            get
            {
                return this._MonitorPointMode_ID;
            }
            set
            {
                if ((this._MonitorPointMode_ID != value))
                {
                    this._MonitorPointMode_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_LogFunctionCode_ID", DbType = "SmallInt")]
        public System.Nullable<short> LogFunctionCode_ID
        {
            get
            {
                return this._LogFunctionCode_ID;
            }
            set
            {
                if ((this._LogFunctionCode_ID != value))
                {
                    this._LogFunctionCode_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Entry_Delay", DbType = "SmallInt")]
        public System.Nullable<short> Entry_Delay
        {
            get
            {
                return this._Entry_Delay;
            }
            set
            {
                if ((this._Entry_Delay != value))
                {
                    this._Entry_Delay = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Exit_Delay", DbType = "SmallInt")]
        public System.Nullable<short> Exit_Delay
        {
            get
            {
                return this._Exit_Delay;
            }
            set
            {
                if ((this._Exit_Delay != value))
                {
                    this._Exit_Delay = value;
                }
            }
        }
    }

    public partial class ID_MPGPointReadResult
    {

        private short _MPG_ID;

        private short _Point_ID;

        private string _UI_ID;

        private System.Nullable<short> _Value_ID;

        public ID_MPGPointReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MPG_ID", DbType = "SmallInt NOT NULL")]
        public short MPG_ID
        {
            get
            {
                return this._MPG_ID;
            }
            set
            {
                if ((this._MPG_ID != value))
                {
                    this._MPG_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Point_ID", DbType = "SmallInt NOT NULL")]
        public short Point_ID
        {
            get
            {
                return this._Point_ID;
            }
            set
            {
                if ((this._Point_ID != value))
                {
                    this._Point_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_UI_ID", DbType = "NVarChar(255) NOT NULL", CanBeNull = false)]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Value_ID", DbType = "SmallInt")]
        public System.Nullable<short> Value_ID
        {
            get
            {
                return this._Value_ID;
            }
            set
            {
                if ((this._Value_ID != value))
                {
                    this._Value_ID = value;
                }
            }
        }
    }

    public partial class ID_MPGReadResult
    {

        private short _MPG_ID;

        private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _Mercury_MPG_Index;

        public ID_MPGReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MPG_ID", DbType = "SmallInt NOT NULL")]
        public short MPG_ID
        {
            get
            {
                return this._MPG_ID;
            }
            set
            {
                if ((this._MPG_ID != value))
                {
                    this._MPG_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_SCP_ID", DbType = "SmallInt")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_MPG_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_MPG_Index
        {
            get
            {
                return this._Mercury_MPG_Index;
            }
            set
            {
                if ((this._Mercury_MPG_Index != value))
                {
                    this._Mercury_MPG_Index = value;
                }
            }
        }
    }

    public partial class ID_NameSpaceReadResult
    {

        private short _NameSpace_ID;

        private string _UI_ID;

        private string _TypeName;

        private string _ChildName;

        private System.Nullable<bool> _DragDrop;

        public ID_NameSpaceReadResult()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NameSpace_ID", DbType = "SmallInt NOT NULL")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_UI_ID", DbType = "NVarChar(255) NOT NULL", CanBeNull = false)]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TypeName", DbType = "NVarChar(255)")]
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

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ChildName", DbType = "NVarChar(255)")]
        public string ChildName
        {
            get
            {
                return this._ChildName;
            }
            set
            {
                if ((this._ChildName != value))
                {
                    this._ChildName = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DragDrop", DbType = "Bit")]
        public System.Nullable<bool> DragDrop
        {
            get
            {
                return this._DragDrop;
            }
            set
            {
                if ((this._DragDrop != value))
                {
                    this._DragDrop = value;
                }
            }
        }
    }
}
