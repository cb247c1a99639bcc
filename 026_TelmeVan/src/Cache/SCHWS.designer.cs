#pragma warning disable 1591

namespace TelmeVan.Cache
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ChangeOfStateDoor")]
	public class ChangeOfStateDoor : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _ChangeOfStateDoor_ID;

		private short _ValueID;

		private short _TransactionCode;

		private string _CoSDoorDescription;

		public ChangeOfStateDoor()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfStateDoor_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ChangeOfStateDoor_ID
		{
			get
			{
				return this._ChangeOfStateDoor_ID;
			}
			set
			{
				if ((this._ChangeOfStateDoor_ID != value))
				{
					this.SendPropertyChanging();
					this._ChangeOfStateDoor_ID = value;
					this.SendPropertyChanged("ChangeOfStateDoor_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ValueID", DbType="SmallInt NOT NULL")]
		public short ValueID
		{
			get
			{
				return this._ValueID;
			}
			set
			{
				if ((this._ValueID != value))
				{
					this.SendPropertyChanging();
					this._ValueID = value;
					this.SendPropertyChanged("ValueID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionCode", DbType="SmallInt NOT NULL")]
		public short TransactionCode
		{
			get
			{
				return this._TransactionCode;
			}
			set
			{
				if ((this._TransactionCode != value))
				{
					this.SendPropertyChanging();
					this._TransactionCode = value;
					this.SendPropertyChanged("TransactionCode");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CoSDoorDescription", DbType="NVarChar(100)")]
		public string CoSDoorDescription
		{
			get
			{
				return this._CoSDoorDescription;
			}
			set
			{
				if ((this._CoSDoorDescription != value))
				{
					this.SendPropertyChanging();
					this._CoSDoorDescription = value;
					this.SendPropertyChanged("CoSDoorDescription");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ChangeOfStateFilter")]
	public class ChangeOfStateFilter : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _ChangeOfStateFilter_ID;

		private string _FilterDescription;

		public ChangeOfStateFilter()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfStateFilter_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ChangeOfStateFilter_ID
		{
			get
			{
				return this._ChangeOfStateFilter_ID;
			}
			set
			{
				if ((this._ChangeOfStateFilter_ID != value))
				{
					this.SendPropertyChanging();
					this._ChangeOfStateFilter_ID = value;
					this.SendPropertyChanged("ChangeOfStateFilter_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FilterDescription", DbType="NVarChar(100)")]
		public string FilterDescription
		{
			get
			{
				return this._FilterDescription;
			}
			set
			{
				if ((this._FilterDescription != value))
				{
					this.SendPropertyChanging();
					this._FilterDescription = value;
					this.SendPropertyChanged("FilterDescription");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ChangeOfStateStatus")]
	public class ChangeOfStateStatus : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _ChangeOfState_ID;

		private string _Description;

		public ChangeOfStateStatus()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfState_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ChangeOfState_ID
		{
			get
			{
				return this._ChangeOfState_ID;
			}
			set
			{
				if ((this._ChangeOfState_ID != value))
				{
					this.SendPropertyChanging();
					this._ChangeOfState_ID = value;
					this.SendPropertyChanged("ChangeOfState_ID");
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
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CommunicationStatus")]
	public class CommunicationStatus :  INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _Comm_Sts;

		private string _Description;

		public CommunicationStatus()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Comm_Sts", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Comm_Sts
		{
			get
			{
				return this._Comm_Sts;
			}
			set
			{
				if ((this._Comm_Sts != value))
				{
					this.SendPropertyChanging();
					this._Comm_Sts = value;
					this.SendPropertyChanged("Comm_Sts");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50)")]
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
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ConfigurationSections")]
	public class ConfigurationSection :  INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private int _section_id;

		private string _name;

		private string _type;

		public ConfigurationSection()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_section_id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int section_id
		{
			get
			{
				return this._section_id;
			}
			set
			{
				if ((this._section_id != value))
				{
					this.SendPropertyChanging();
					this._section_id = value;
					this.SendPropertyChanged("section_id");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_name", DbType="NVarChar(50)")]
		public string name
		{
			get
			{
				return this._name;
			}
			set
			{
				if ((this._name != value))
				{
					this.SendPropertyChanging();
					this._name = value;
					this.SendPropertyChanged("name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_type", DbType="NVarChar(20)")]
		public string type
		{
			get
			{
				return this._type;
			}
			set
			{
				if ((this._type != value))
				{
					this.SendPropertyChanging();
					this._type = value;
					this.SendPropertyChanged("type");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.DataType")]
	public class DataType :  INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _DataType_ID;

		private string _SQLName;

		private string _Description;

		private string _WizardText;

		private System.Nullable<bool> _ShowScale;

		private System.Nullable<bool> _ShowPrecision;

		private System.Nullable<bool> _ShowLength;

		private System.Nullable<bool> _ShowAllowNulls;

		private System.Nullable<bool> _ShowDefault;

		private System.Nullable<bool> _SQL2000;

		private System.Nullable<bool> _SQL2005;

		private System.Nullable<short> _ReqdDbVersion;

		private string _DotNetType;

		private object _MinimumValue;

		private object _MaximumValue;

		private System.Nullable<int> _FixedLength;

		private System.Nullable<long> _MaximumLength;

		private System.Nullable<int> _DefaultLength;

		private System.Nullable<int> _DefaultScale;

		private System.Nullable<int> _DefaultPrecision;

		private System.Nullable<char> _TextQualifier;

		private System.Nullable<bool> _Alterable;

		public DataType()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DataType_ID", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long DataType_ID
		{
			get
			{
				return this._DataType_ID;
			}
			set
			{
				if ((this._DataType_ID != value))
				{
					this.SendPropertyChanging();
					this._DataType_ID = value;
					this.SendPropertyChanged("DataType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQLName", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string SQLName
		{
			get
			{
				return this._SQLName;
			}
			set
			{
				if ((this._SQLName != value))
				{
					this.SendPropertyChanging();
					this._SQLName = value;
					this.SendPropertyChanged("SQLName");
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
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WizardText", DbType="NVarChar(255)")]
		public string WizardText
		{
			get
			{
				return this._WizardText;
			}
			set
			{
				if ((this._WizardText != value))
				{
					this.SendPropertyChanging();
					this._WizardText = value;
					this.SendPropertyChanged("WizardText");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowScale", DbType="Bit")]
		public System.Nullable<bool> ShowScale
		{
			get
			{
				return this._ShowScale;
			}
			set
			{
				if ((this._ShowScale != value))
				{
					this.SendPropertyChanging();
					this._ShowScale = value;
					this.SendPropertyChanged("ShowScale");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowPrecision", DbType="Bit")]
		public System.Nullable<bool> ShowPrecision
		{
			get
			{
				return this._ShowPrecision;
			}
			set
			{
				if ((this._ShowPrecision != value))
				{
					this.SendPropertyChanging();
					this._ShowPrecision = value;
					this.SendPropertyChanged("ShowPrecision");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowLength", DbType="Bit")]
		public System.Nullable<bool> ShowLength
		{
			get
			{
				return this._ShowLength;
			}
			set
			{
				if ((this._ShowLength != value))
				{
					this.SendPropertyChanging();
					this._ShowLength = value;
					this.SendPropertyChanged("ShowLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowAllowNulls", DbType="Bit")]
		public System.Nullable<bool> ShowAllowNulls
		{
			get
			{
				return this._ShowAllowNulls;
			}
			set
			{
				if ((this._ShowAllowNulls != value))
				{
					this.SendPropertyChanging();
					this._ShowAllowNulls = value;
					this.SendPropertyChanged("ShowAllowNulls");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowDefault", DbType="Bit")]
		public System.Nullable<bool> ShowDefault
		{
			get
			{
				return this._ShowDefault;
			}
			set
			{
				if ((this._ShowDefault != value))
				{
					this.SendPropertyChanging();
					this._ShowDefault = value;
					this.SendPropertyChanged("ShowDefault");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL2000", DbType="Bit")]
		public System.Nullable<bool> SQL2000
		{
			get
			{
				return this._SQL2000;
			}
			set
			{
				if ((this._SQL2000 != value))
				{
					this.SendPropertyChanging();
					this._SQL2000 = value;
					this.SendPropertyChanged("SQL2000");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL2005", DbType="Bit")]
		public System.Nullable<bool> SQL2005
		{
			get
			{
				return this._SQL2005;
			}
			set
			{
				if ((this._SQL2005 != value))
				{
					this.SendPropertyChanging();
					this._SQL2005 = value;
					this.SendPropertyChanged("SQL2005");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReqdDbVersion", DbType="SmallInt")]
		public System.Nullable<short> ReqdDbVersion
		{
			get
			{
				return this._ReqdDbVersion;
			}
			set
			{
				if ((this._ReqdDbVersion != value))
				{
					this.SendPropertyChanging();
					this._ReqdDbVersion = value;
					this.SendPropertyChanged("ReqdDbVersion");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DotNetType", DbType="VarChar(50)")]
		public string DotNetType
		{
			get
			{
				return this._DotNetType;
			}
			set
			{
				if ((this._DotNetType != value))
				{
					this.SendPropertyChanging();
					this._DotNetType = value;
					this.SendPropertyChanged("DotNetType");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MinimumValue", DbType="Variant", UpdateCheck=UpdateCheck.Never)]
		public object MinimumValue
		{
			get
			{
				return this._MinimumValue;
			}
			set
			{
				if ((this._MinimumValue != value))
				{
					this.SendPropertyChanging();
					this._MinimumValue = value;
					this.SendPropertyChanged("MinimumValue");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaximumValue", DbType="Variant", UpdateCheck=UpdateCheck.Never)]
		public object MaximumValue
		{
			get
			{
				return this._MaximumValue;
			}
			set
			{
				if ((this._MaximumValue != value))
				{
					this.SendPropertyChanging();
					this._MaximumValue = value;
					this.SendPropertyChanged("MaximumValue");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FixedLength", DbType="Int")]
		public System.Nullable<int> FixedLength
		{
			get
			{
				return this._FixedLength;
			}
			set
			{
				if ((this._FixedLength != value))
				{
					this.SendPropertyChanging();
					this._FixedLength = value;
					this.SendPropertyChanged("FixedLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaximumLength", DbType="BigInt")]
		public System.Nullable<long> MaximumLength
		{
			get
			{
				return this._MaximumLength;
			}
			set
			{
				if ((this._MaximumLength != value))
				{
					this.SendPropertyChanging();
					this._MaximumLength = value;
					this.SendPropertyChanged("MaximumLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultLength", DbType="Int")]
		public System.Nullable<int> DefaultLength
		{
			get
			{
				return this._DefaultLength;
			}
			set
			{
				if ((this._DefaultLength != value))
				{
					this.SendPropertyChanging();
					this._DefaultLength = value;
					this.SendPropertyChanged("DefaultLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultScale", DbType="Int")]
		public System.Nullable<int> DefaultScale
		{
			get
			{
				return this._DefaultScale;
			}
			set
			{
				if ((this._DefaultScale != value))
				{
					this.SendPropertyChanging();
					this._DefaultScale = value;
					this.SendPropertyChanged("DefaultScale");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultPrecision", DbType="Int")]
		public System.Nullable<int> DefaultPrecision
		{
			get
			{
				return this._DefaultPrecision;
			}
			set
			{
				if ((this._DefaultPrecision != value))
				{
					this.SendPropertyChanging();
					this._DefaultPrecision = value;
					this.SendPropertyChanged("DefaultPrecision");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TextQualifier", DbType="NChar(1)")]
		public System.Nullable<char> TextQualifier
		{
			get
			{
				return this._TextQualifier;
			}
			set
			{
				if ((this._TextQualifier != value))
				{
					this.SendPropertyChanging();
					this._TextQualifier = value;
					this.SendPropertyChanged("TextQualifier");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alterable", DbType="Bit")]
		public System.Nullable<bool> Alterable
		{
			get
			{
				return this._Alterable;
			}
			set
			{
				if ((this._Alterable != value))
				{
					this.SendPropertyChanging();
					this._Alterable = value;
					this.SendPropertyChanged("Alterable");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.DayFlag")]
	public class DayFlag :  INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _DayFlag1;

		private string _Name;

		private string _Description;

		private string _Abrev;

		private System.Nullable<short> _UsrDefined;

		public DayFlag()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="DayFlag", Storage="_DayFlag1", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short DayFlag1
		{
			get
			{
				return this._DayFlag1;
			}
			set
			{
				if ((this._DayFlag1 != value))
				{
					this.SendPropertyChanging();
					this._DayFlag1 = value;
					this.SendPropertyChanged("DayFlag1");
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
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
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
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Abrev", DbType="NVarChar(50)")]
		public string Abrev
		{
			get
			{
				return this._Abrev;
			}
			set
			{
				if ((this._Abrev != value))
				{
					this.SendPropertyChanging();
					this._Abrev = value;
					this.SendPropertyChanged("Abrev");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UsrDefined", DbType="SmallInt")]
		public System.Nullable<short> UsrDefined
		{
			get
			{
				return this._UsrDefined;
			}
			set
			{
				if ((this._UsrDefined != value))
				{
					this.SendPropertyChanging();
					this._UsrDefined = value;
					this.SendPropertyChanged("UsrDefined");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Default_Icon_State")]
	public class Default_Icon_State :  INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _SubType_ID;

		private short _Display_State_ID;

		private short _Icon_ID;

		private short _NameSpace_ID;

		public Default_Icon_State()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SubType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._SubType_ID = value;
					this.SendPropertyChanged("SubType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Display_State_ID
		{
			get
			{
				return this._Display_State_ID;
			}
			set
			{
				if ((this._Display_State_ID != value))
				{
					this.SendPropertyChanging();
					this._Display_State_ID = value;
					this.SendPropertyChanged("Display_State_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
		public short Icon_ID
		{
			get
			{
				return this._Icon_ID;
			}
			set
			{
				if ((this._Icon_ID != value))
				{
					this.SendPropertyChanging();
					this._Icon_ID = value;
					this.SendPropertyChanged("Icon_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		 
		public event PropertyChangedEventHandler PropertyChanged; 
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
