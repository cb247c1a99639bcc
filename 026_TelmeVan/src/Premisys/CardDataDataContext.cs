#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	/// <summary>
	/// One row per Node_ID, which alone is the primary key, so LINQ to SQL finds and updates a
	/// loaded row by that value; the four Bit NOT NULL columns map to plain bools, so a loaded row
	/// never yields null for them.
	/// </summary>
	[Table(Name="dbo.SecurityRisk")]
	public class SecurityRisk : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Static, so one instance serves every object of this class: each PropertyChanging event
		/// reuses this argument with an empty property name, so listeners learn that the entity is
		/// about to change but not which property.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _Node_ID;

		private bool _Front_Door;

		private bool _Back_Door;

		private bool _Front_Swing_Handle;

		private bool _Back_Swing_Handle;

		/// <summary>
		/// Leaves every field at its type default (0 or false) until a setter runs or LINQ to SQL
		/// fills the fields from a row.
		/// </summary>
		public SecurityRisk()
		{
		}

		/// <summary>
		/// No Name is given, so the column name is taken to be the property's own name; as primary
		/// key, a DataContext keeps at most one tracked object per Node_ID value, so the same key
		/// loaded twice through one context returns the same instance.
		/// </summary>
		[Column(Storage="_Node_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Node_ID
		{
			get
			{
				return this._Node_ID;
			}
			set
			{
				// Assigning the value already held does nothing: setting Node_ID to 7 when it is 7
				// raises no event and does not report the entity as changed.
				if ((this._Node_ID != value))
				{
					// Raised before the field is written so a listener still reads the old value;
					// LINQ to SQL change tracking can take its copy of the original at this point
					// for the later UPDATE.
					this.SendPropertyChanging();
					this._Node_ID = value;
					// Raised after the write, with the property name, so a listener that reads
					// Node_ID now sees the new value.
					this.SendPropertyChanged("Node_ID");
				}
			}
		}

		[Column(Storage="_Front_Door", DbType="Bit NOT NULL")]
		public bool Front_Door
		{
			get
			{
				return this._Front_Door;
			}
			set
			{
				// Plain bool comparison: setting Front_Door to false on a newly constructed object
				// raises nothing, because the field already starts false.
				if ((this._Front_Door != value))
				{
					this.SendPropertyChanging();
					this._Front_Door = value;
					this.SendPropertyChanged("Front_Door");
				}
			}
		}

		[Column(Storage="_Back_Door", DbType="Bit NOT NULL")]
		public bool Back_Door
		{
			get
			{
				return this._Back_Door;
			}
			set
			{
				if ((this._Back_Door != value))
				{
					this.SendPropertyChanging();
					this._Back_Door = value;
					this.SendPropertyChanged("Back_Door");
				}
			}
		}

		[Column(Storage="_Front_Swing_Handle", DbType="Bit NOT NULL")]
		public bool Front_Swing_Handle
		{
			get
			{
				return this._Front_Swing_Handle;
			}
			set
			{
				if ((this._Front_Swing_Handle != value))
				{
					this.SendPropertyChanging();
					this._Front_Swing_Handle = value;
					this.SendPropertyChanged("Front_Swing_Handle");
				}
			}
		}

		[Column(Storage="_Back_Swing_Handle", DbType="Bit NOT NULL")]
		public bool Back_Swing_Handle
		{
			get
			{
				return this._Back_Swing_Handle;
			}
			set
			{
				if ((this._Back_Swing_Handle != value))
				{
					this.SendPropertyChanging();
					this._Back_Swing_Handle = value;
					this.SendPropertyChanged("Back_Swing_Handle");
				}
			}
		}

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Does nothing when no handler is attached, so an object used outside a DataContext and
		/// without bindings costs only the null check; virtual, so a subclass can add its own work
		/// before each change.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		/// <summary>
		/// Builds a new argument object on every call because each carries a different property
		/// name, unlike the single shared changing argument.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}

	}

	/// <summary>
	/// Holds one JSON text value per pair of User_Name and KeyValue; both columns are marked as
	/// primary key, so the pair identifies a row and one user can own many keys.
	/// </summary>
	[Table(Name="dbo.DashboardUserSettings")]
	public class DashboardUserSetting : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		/// <summary>
		/// The only column in this table that may be NULL in the database, hence the nullable Guid.
		/// </summary>
		private System.Nullable<System.Guid> _SessionID;

		private string _User_Name;

		private string _KeyValue;

		private string _JsonData;

		public DashboardUserSetting()
		{
		}

		[Column(Storage="_SessionID", DbType="UniqueIdentifier")]
		public System.Nullable<System.Guid> SessionID
		{
			get
			{
				return this._SessionID;
			}
			set
			{
				// Lifted comparison on nullable Guids: null to null counts as equal and raises
				// nothing, while null to a value, or one value to another, counts as a change and
				// raises both events.
				if ((this._SessionID != value))
				{
					this.SendPropertyChanging();
					this._SessionID = value;
					this.SendPropertyChanged("SessionID");
				}
			}
		}

		/// <summary>
		/// CanBeNull=false tells LINQ to SQL the column holds no NULL, but the setter itself
		/// accepts null, and the NVarChar(50) length is not checked here; any limit is left to the
		/// database column.
		/// </summary>
		[Column(Storage="_User_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false, IsPrimaryKey=true)]
		public string User_Name
		{
			get
			{
				return this._User_Name;
			}
			set
			{
				// String != compares contents, so assigning an equal string taken from elsewhere
				// raises no events.
				if ((this._User_Name != value))
				{
					this.SendPropertyChanging();
					this._User_Name = value;
					this.SendPropertyChanged("User_Name");
				}
			}
		}

		[Column(Storage="_KeyValue", DbType="NVarChar(50) NOT NULL", CanBeNull=false, IsPrimaryKey=true)]
		public string KeyValue
		{
			get
			{
				return this._KeyValue;
			}
			set
			{
				if ((this._KeyValue != value))
				{
					this.SendPropertyChanging();
					this._KeyValue = value;
					this.SendPropertyChanged("KeyValue");
				}
			}
		}

		/// <summary>
		/// Kept as NVarChar(255) text: nothing here parses or checks the JSON, and the setter
		/// neither shortens nor refuses longer text.
		/// </summary>
		[Column(Storage="_JsonData", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string JsonData
		{
			get
			{
				return this._JsonData;
			}
			set
			{
				if ((this._JsonData != value))
				{
					this.SendPropertyChanging();
					this._JsonData = value;
					this.SendPropertyChanged("JsonData");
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

	/// <summary>
	/// One row per transaction, keyed by Transaction_ID alone; the site, channel and SCP
	/// identifiers, the names, serial number and cardholder fields are all nullable, so a row may
	/// carry only the namespace, node, source, type and code identifiers plus its time.
	/// </summary>
	[Table(Name="dbo.PointStatus")]
	public class PointStatus : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _Namespace_ID;

		private short _Node_ID;

		private short _SourceType_ID;

		private short _TransactionType_ID;

		private short _Tran_Code;

		private long _Transaction_ID;

		private System.DateTime _TransactionTime;

		private System.Nullable<short> _SITE_ID;

		private System.Nullable<short> _Channel_ID;

		private System.Nullable<short> _SCP_ID;

		private string _SITE_Name;

		private System.Nullable<long> _Serial_Number;

		private string _SCP_Name;

		private string _Channel_Name;

		private System.Nullable<long> _CardHolder_ID;

		private System.Nullable<long> _Card_Number;

		private string _CardHolder_Name;

		public PointStatus()
		{
		}

		/// <summary>
		/// Namespace_ID is NOT NULL here, while the TxStats table's NameSpace_ID column allows
		/// NULL; the two map to short and short? accordingly.
		/// </summary>
		[Column(Storage="_Namespace_ID", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._Namespace_ID = value;
					this.SendPropertyChanged("Namespace_ID");
				}
			}
		}

		[Column(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._Node_ID = value;
					this.SendPropertyChanged("Node_ID");
				}
			}
		}

		[Column(Storage="_SourceType_ID", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
				}
			}
		}

		[Column(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}

		[Column(Storage="_Tran_Code", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
				}
			}
		}

		/// <summary>
		/// BigInt primary key mapped to long; it is not marked as generated by the database, so the
		/// value assigned here is the one LINQ to SQL uses to identify and write the row.
		/// </summary>
		[Column(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}

		/// <summary>
		/// A TransactionTime left unset stays at DateTime.MinValue, which is earlier than the SQL
		/// Server datetime type can hold, so it has to be assigned before such a row is inserted.
		/// </summary>
		[Column(Storage="_TransactionTime", DbType="DateTime NOT NULL")]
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
					this.SendPropertyChanging();
					this._TransactionTime = value;
					this.SendPropertyChanged("TransactionTime");
				}
			}
		}

		[Column(Storage="_SITE_ID", DbType="SmallInt")]
		public System.Nullable<short> SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				// Changing SITE_ID from null to 3 raises both events, from 3 back to null does
				// too, and from null to null raises neither.
				if ((this._SITE_ID != value))
				{
					this.SendPropertyChanging();
					this._SITE_ID = value;
					this.SendPropertyChanged("SITE_ID");
				}
			}
		}

		[Column(Storage="_Channel_ID", DbType="SmallInt")]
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
					this.SendPropertyChanging();
					this._Channel_ID = value;
					this.SendPropertyChanged("Channel_ID");
				}
			}
		}

		[Column(Storage="_SCP_ID", DbType="SmallInt")]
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
					this.SendPropertyChanging();
					this._SCP_ID = value;
					this.SendPropertyChanged("SCP_ID");
				}
			}
		}

		[Column(Storage="_SITE_Name", DbType="NVarChar(255)")]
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
					this.SendPropertyChanging();
					this._SITE_Name = value;
					this.SendPropertyChanged("SITE_Name");
				}
			}
		}

		/// <summary>
		/// The nullable 64-bit columns load a NULL as null, which stays distinct from a stored 0.
		/// </summary>
		[Column(Storage="_Serial_Number", DbType="BigInt")]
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
					this.SendPropertyChanging();
					this._Serial_Number = value;
					this.SendPropertyChanged("Serial_Number");
				}
			}
		}

		[Column(Storage="_SCP_Name", DbType="NVarChar(255)")]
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
					this.SendPropertyChanging();
					this._SCP_Name = value;
					this.SendPropertyChanged("SCP_Name");
				}
			}
		}

		[Column(Storage="_Channel_Name", DbType="NVarChar(255)")]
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
					this.SendPropertyChanging();
					this._Channel_Name = value;
					this.SendPropertyChanged("Channel_Name");
				}
			}
		}

		[Column(Storage="_CardHolder_ID", DbType="BigInt")]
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
					this.SendPropertyChanging();
					this._CardHolder_ID = value;
					this.SendPropertyChanged("CardHolder_ID");
				}
			}
		}

		[Column(Storage="_Card_Number", DbType="BigInt")]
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
					this.SendPropertyChanging();
					this._Card_Number = value;
					this.SendPropertyChanged("Card_Number");
				}
			}
		}

		[Column(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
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
					this.SendPropertyChanging();
					this._CardHolder_Name = value;
					this.SendPropertyChanged("CardHolder_Name");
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

	/// <summary>
	/// Counts per date and transaction identity: each row has a date, the source, type and code
	/// identifiers, an optional namespace and node, and nullable TxCount and CardCount, with a
	/// separate surrogate Idx as its key.
	/// </summary>
	[Table(Name="dbo.TxStats")]
	public class TxStat : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _Idx;

		private System.DateTime _Trans_Date;

		private System.Nullable<short> _NameSpace_ID;

		private System.Nullable<short> _Node_ID;

		private short _SourceType_ID;

		private short _TransactionType_ID;

		private short _Tran_Code;

		private System.Nullable<int> _TxCount;

		private System.Nullable<int> _CardCount;

		public TxStat()
		{
		}

		/// <summary>
		/// IsDbGenerated makes LINQ to SQL leave Idx out of the INSERT so the IDENTITY column
		/// assigns it; AutoSync.OnInsert then reads the new value back into _Idx, so a new TxStat
		/// shows 0 until submitted and the stored number afterwards.
		/// </summary>
		[Column(Storage="_Idx", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long Idx
		{
			get
			{
				return this._Idx;
			}
			set
			{
				if ((this._Idx != value))
				{
					this.SendPropertyChanging();
					this._Idx = value;
					this.SendPropertyChanged("Idx");
				}
			}
		}

		[Column(Storage="_Trans_Date", DbType="DateTime NOT NULL")]
		public System.DateTime Trans_Date
		{
			get
			{
				return this._Trans_Date;
			}
			set
			{
				if ((this._Trans_Date != value))
				{
					this.SendPropertyChanging();
					this._Trans_Date = value;
					this.SendPropertyChanged("Trans_Date");
				}
			}
		}

		/// <summary>
		/// Spelled with a capital S, and since no Name is given, the mapped column must carry that
		/// exact name; it is nullable, unlike the Namespace_ID of PointStatus.
		/// </summary>
		[Column(Storage="_NameSpace_ID", DbType="SmallInt")]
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
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
				}
			}
		}

		[Column(Storage="_Node_ID", DbType="SmallInt")]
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
					this.SendPropertyChanging();
					this._Node_ID = value;
					this.SendPropertyChanged("Node_ID");
				}
			}
		}

		[Column(Storage="_SourceType_ID", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
				}
			}
		}

		[Column(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}

		[Column(Storage="_Tran_Code", DbType="SmallInt NOT NULL")]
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
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
				}
			}
		}

		/// <summary>
		/// A NULL TxCount loads as null rather than 0, so code summing these values has to decide
		/// how to treat null.
		/// </summary>
		[Column(Storage="_TxCount", DbType="Int")]
		public System.Nullable<int> TxCount
		{
			get
			{
				return this._TxCount;
			}
			set
			{
				if ((this._TxCount != value))
				{
					this.SendPropertyChanging();
					this._TxCount = value;
					this.SendPropertyChanged("TxCount");
				}
			}
		}

		[Column(Storage="_CardCount", DbType="Int")]
		public System.Nullable<int> CardCount
		{
			get
			{
				return this._CardCount;
			}
			set
			{
				if ((this._CardCount != value))
				{
					this.SendPropertyChanging();
					this._CardCount = value;
					this.SendPropertyChanged("CardCount");
				}
			}
		}

		/// <summary>
		/// A DataContext that tracks this entity may attach its own handler here alongside any UI
		/// binding; every handler runs on each real change.
		/// </summary>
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

	/// <summary>
	/// A lookup row whose primary key spans four columns, SourceType_ID, Tran_Code,
	/// TransactionType_ID and TransactionCodeDescription_ID, so two rows may share any three of
	/// them as long as the fourth differs; only IsSoftwareCode lies outside the key.
	/// </summary>
	[Table(Name="dbo.TransactionCode")]
	public class TransactionCode : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _SourceType_ID;

		private short _Tran_Code;

		private short _TransactionType_ID;

		private short _TransactionCodeDescription_ID;

		private bool _IsSoftwareCode;

		public TransactionCode()
		{
		}

		[Column(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
				}
			}
		}

		[Column(Storage="_Tran_Code", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
				}
			}
		}

		/// <summary>
		/// Being part of the key, a change here, like a change to any of the other three key
		/// columns, makes the object stand for a different row to LINQ to SQL.
		/// </summary>
		[Column(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}

		[Column(Storage="_TransactionCodeDescription_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short TransactionCodeDescription_ID
		{
			get
			{
				return this._TransactionCodeDescription_ID;
			}
			set
			{
				if ((this._TransactionCodeDescription_ID != value))
				{
					this.SendPropertyChanging();
					this._TransactionCodeDescription_ID = value;
					this.SendPropertyChanged("TransactionCodeDescription_ID");
				}
			}
		}

		/// <summary>
		/// The only non-key column, and a Bit NOT NULL one, so it never loads as null.
		/// </summary>
		[Column(Storage="_IsSoftwareCode", DbType="Bit NOT NULL")]
		public bool IsSoftwareCode
		{
			get
			{
				return this._IsSoftwareCode;
			}
			set
			{
				if ((this._IsSoftwareCode != value))
				{
					this.SendPropertyChanging();
					this._IsSoftwareCode = value;
					this.SendPropertyChanged("IsSoftwareCode");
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

	/// <summary>
	/// Extra detail for a transaction, keyed by Transaction_ID, the same column name and type
	/// PointStatus uses as its key; no association between the two classes is declared here, so any
	/// join has to be written in a query.
	/// </summary>
	[Table(Name="dbo.TypeUserAction")]
	public class TypeUserAction : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _Transaction_ID;

		private System.Guid _User_ID;

		private string _Computer_Name;

		private string _Reason;

		private System.Nullable<short> _FloorNumber;

		public TypeUserAction()
		{
		}

		[Column(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}

		/// <summary>
		/// UniqueIdentifier NOT NULL maps to a non-nullable Guid, so unlike SessionID it has no
		/// null state and every assignment of a different Guid raises both events.
		/// </summary>
		[Column(Storage="_User_ID", DbType="UniqueIdentifier NOT NULL")]
		public System.Guid User_ID
		{
			get
			{
				return this._User_ID;
			}
			set
			{
				if ((this._User_ID != value))
				{
					this.SendPropertyChanging();
					this._User_ID = value;
					this.SendPropertyChanged("User_ID");
				}
			}
		}

		/// <summary>
		/// Computer_Name and Reason are nullable NVarChar(256) columns; the setters pass null and
		/// strings of any length straight through to the field.
		/// </summary>
		[Column(Storage="_Computer_Name", DbType="NVarChar(256)")]
		public string Computer_Name
		{
			get
			{
				return this._Computer_Name;
			}
			set
			{
				if ((this._Computer_Name != value))
				{
					this.SendPropertyChanging();
					this._Computer_Name = value;
					this.SendPropertyChanged("Computer_Name");
				}
			}
		}

		[Column(Storage="_Reason", DbType="NVarChar(256)")]
		public string Reason
		{
			get
			{
				return this._Reason;
			}
			set
			{
				if ((this._Reason != value))
				{
					this.SendPropertyChanging();
					this._Reason = value;
					this.SendPropertyChanged("Reason");
				}
			}
		}

		/// <summary>
		/// Nullable short: an absent floor loads as null, kept apart from a stored floor 0.
		/// </summary>
		[Column(Storage="_FloorNumber", DbType="SmallInt")]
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
					this.SendPropertyChanging();
					this._FloorNumber = value;
					this.SendPropertyChanged("FloorNumber");
				}
			}
		}

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Each of the six classes carries its own copy of these two helpers and its own shared
		/// changing argument, so any change to how events are raised has to be repeated in every
		/// class.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		/// <summary>
		/// Called only from the setters after the field is written, never when the value was
		/// unchanged, so a handler can rely on the named property now holding a new value.
		/// </summary>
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
