#pragma warning disable 1591

namespace TelmeVan.Premisys {
	using System;
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;

	/// <summary>
	/// Row of dbo.AcrControlFlag, keyed by a smallint column; Name and Description are nullable
	/// strings, while IsVisible and DisplayOrder map to NOT NULL columns and so use non-nullable
	/// CLR types.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AcrControlFlag")]
	public class AcrControlFlag : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// One instance is shared by every changing notification of this class; its empty property
		/// name means the event names no particular property, and reusing it avoids an allocation
		/// on each setter call.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Backing field for the key column named AcrControlFlag. The property takes the suffix 1
		/// because C# forbids a member with the same name as its enclosing type, and the Column
		/// attribute's Name maps it back to the real column.
		/// </summary>
		private short _AcrControlFlag1;
		
		private string _Name;
		
		private string _Description;
		
		private bool _IsVisible;
		
		private int _DisplayOrder;
		
		public AcrControlFlag()
		{
		}

		/// <summary>
		/// Primary key without IsDbGenerated, so the caller supplies the value before inserting;
		/// LINQ to SQL uses it as the object's identity and rejects a change to it on an object
		/// already tracked by a DataContext.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="AcrControlFlag", Storage="_AcrControlFlag1", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short AcrControlFlag1
		{
			get
			{
				return this._AcrControlFlag1;
			}
			set
			{
				// Equal values return without notifying, so setting the current value neither
				// raises an event nor marks the object modified; for example, setting 5 when the
				// field already holds 5 does nothing.
				if ((this._AcrControlFlag1 != value))
				{
					// Raised before the assignment so that a listener can still read the old value
					// of the field.
					this.SendPropertyChanging();
					this._AcrControlFlag1 = value;
					// The name passed is the property name, AcrControlFlag1, not the column name.
					this.SendPropertyChanged("AcrControlFlag1");
				}
			}
		}
		
		/// <summary>
		/// No Name is given in the attribute, so the column name defaults to the member name;
		/// NVarChar(50) is the column's limit, and this setter does not check the length.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				// String inequality compares contents, so assigning an equal but distinct string
				// raises nothing, and null replaced by null also counts as equal.
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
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
		
		/// <summary>
		/// bit NOT NULL maps to a plain bool, so a new object starts as false until set.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsVisible", DbType="bit NOT NULL")]
		public bool IsVisible
		{
			get
			{
				return this._IsVisible;
			}
			set
			{
				if ((this._IsVisible != value))
				{
					this.SendPropertyChanging();
					this._IsVisible = value;
					this.SendPropertyChanged("IsVisible");
				}
			}
		}
		
		/// <summary>
		/// int NOT NULL, so a new object holds 0 until a value is assigned.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DisplayOrder", DbType="int NOT NULL")]
		public int DisplayOrder
		{
			get
			{
				return this._DisplayOrder;
			}
			set
			{
				if ((this._DisplayOrder != value))
				{
					this.SendPropertyChanging();
					this._DisplayOrder = value;
					this.SendPropertyChanged("DisplayOrder");
				}
			}
		}
		
		/// <summary>
		/// Events required by the two interfaces; every setter in the class raises them.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Called by each setter before a field changes; when nothing has subscribed, for example
		/// when the object is not attached to a DataContext, it does nothing.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Allocates fresh args on each call because each event carries the changed property's
		/// name, unlike the shared changing args.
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
	/// Row of dbo.AlarmAck with a database-generated bigint key. It links a Transaction_ID to
	/// trigger, priority and AckCleared_ID codes, and keeps local and GMT timestamps and a user
	/// Guid for both the acknowledgement and the clearing, all six of which are nullable.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAck")]
	public class AlarmAck : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Filled by the IDENTITY column; a new object holds 0 until the insert is submitted.
		/// </summary>
		private long _AlarmAck_ID;
		
		private long _Transaction_ID;
		
		private int _AlarmAckTrigger_ID;
		
		private int _Priority_ID;
		
		private System.Nullable<System.DateTime> _AckDateTime;
		
		private System.Nullable<System.DateTime> _AckGMTDateTime;
		
		private System.Nullable<System.Guid> _UserID;
		
		/// <summary>
		/// Shares a name and type with the key of AlarmAckCleared, but no association is mapped
		/// here, so LINQ to SQL neither loads nor checks the related row.
		/// </summary>
		private int _AckCleared_ID;
		
		private System.Nullable<System.DateTime> _ClearedDateTime;
		
		private System.Nullable<System.DateTime> _ClearedGMTDateTime;
		
		private System.Nullable<System.Guid> _ClearedUserID;
		
		public AlarmAck()
		{
		}
		
		/// <summary>
		/// IsDbGenerated with AutoSync.OnInsert means SQL Server creates the IDENTITY value, which
		/// is copied into this property after the insert, so the value on a new object is not sent.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAck_ID", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long AlarmAck_ID
		{
			get
			{
				return this._AlarmAck_ID;
			}
			set
			{
				if ((this._AlarmAck_ID != value))
				{
					this.SendPropertyChanging();
					this._AlarmAck_ID = value;
					this.SendPropertyChanged("AlarmAck_ID");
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
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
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
				if ((this._AlarmAckTrigger_ID != value))
				{
					this.SendPropertyChanging();
					this._AlarmAckTrigger_ID = value;
					this.SendPropertyChanged("AlarmAckTrigger_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Priority_ID", DbType="Int NOT NULL")]
		public int Priority_ID
		{
			get
			{
				return this._Priority_ID;
			}
			set
			{
				if ((this._Priority_ID != value))
				{
					this.SendPropertyChanging();
					this._Priority_ID = value;
					this.SendPropertyChanged("Priority_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckDateTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> AckDateTime
		{
			get
			{
				return this._AckDateTime;
			}
			set
			{
				// Lifted inequality on Nullable DateTime treats two nulls as equal and null as
				// different from any date, so setting null over null raises nothing, while setting
				// a date over null raises both events.
				if ((this._AckDateTime != value))
				{
					this.SendPropertyChanging();
					this._AckDateTime = value;
					this.SendPropertyChanged("AckDateTime");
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
				if ((this._AckGMTDateTime != value))
				{
					this.SendPropertyChanging();
					this._AckGMTDateTime = value;
					this.SendPropertyChanged("AckGMTDateTime");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="UniqueIdentifier")]
		public System.Nullable<System.Guid> UserID
		{
			get
			{
				return this._UserID;
			}
			set
			{
				// UserID and ClearedUserID are nullable Guids, so a row can exist before either
				// user is recorded.
				if ((this._UserID != value))
				{
					this.SendPropertyChanging();
					this._UserID = value;
					this.SendPropertyChanged("UserID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckCleared_ID", DbType="Int NOT NULL")]
		public int AckCleared_ID
		{
			get
			{
				return this._AckCleared_ID;
			}
			set
			{
				if ((this._AckCleared_ID != value))
				{
					this.SendPropertyChanging();
					this._AckCleared_ID = value;
					this.SendPropertyChanged("AckCleared_ID");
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
					this.SendPropertyChanging();
					this._ClearedDateTime = value;
					this.SendPropertyChanged("ClearedDateTime");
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
					this.SendPropertyChanging();
					this._ClearedGMTDateTime = value;
					this.SendPropertyChanged("ClearedGMTDateTime");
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
					this.SendPropertyChanging();
					this._ClearedUserID = value;
					this.SendPropertyChanged("ClearedUserID");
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
	/// Lookup row of dbo.AlarmAckCleared: a caller-assigned int key with an optional name of up to
	/// 50 characters and a description of up to 255.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckCleared")]
	public class AlarmAckCleared : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _AckCleared_ID;
		
		private string _Name;
		
		private string _Description;
		
		public AlarmAckCleared()
		{
		}
		
		/// <summary>
		/// Not generated by the database, so the caller must assign a value before inserting, and
		/// it must differ from the keys of other rows.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckCleared_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int AckCleared_ID
		{
			get
			{
				return this._AckCleared_ID;
			}
			set
			{
				if ((this._AckCleared_ID != value))
				{
					this.SendPropertyChanging();
					this._AckCleared_ID = value;
					this.SendPropertyChanged("AckCleared_ID");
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
	/// Row of dbo.AlarmAckInstruction: a caller-assigned int key, two required smallint codes, text
	/// of up to 4000 characters and a required user Guid.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckInstruction")]
	public class AlarmAckInstruction : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _AlarmAckInstruction_ID;
		
		/// <summary>
		/// short matches SmallInt NOT NULL; here both type codes are required, unlike in
		/// AlarmAckResponse.
		/// </summary>
		private short _SourceType_ID;
		
		private short _TransactionType_ID;
		
		private string _InstructionData;
		
		/// <summary>
		/// Non-nullable Guid because the UniqueIdentifier column is NOT NULL.
		/// </summary>
		private System.Guid _UserID;
		
		public AlarmAckInstruction()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckInstruction_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._AlarmAckInstruction_ID = value;
					this.SendPropertyChanged("AlarmAckInstruction_ID");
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
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}
		
		/// <summary>
		/// The only nullable column in this class; the setter does not check the 4000-character
		/// limit.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InstructionData", DbType="NVarChar(4000)")]
		public string InstructionData
		{
			get
			{
				return this._InstructionData;
			}
			set
			{
				if ((this._InstructionData != value))
				{
					this.SendPropertyChanging();
					this._InstructionData = value;
					this.SendPropertyChanged("InstructionData");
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
					this.SendPropertyChanging();
					this._UserID = value;
					this.SendPropertyChanged("UserID");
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
	/// Row of dbo.AlarmAckNote, identified by the pair AlarmAckNote_ID and AlarmAck_ID, both marked
	/// IsPrimaryKey and neither generated by the database.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckNote")]
	public class AlarmAckNote : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _AlarmAckNote_ID;
		
		private long _AlarmAck_ID;
		
		private System.Nullable<System.DateTime> _NoteDateTime;
		
		private System.Nullable<System.DateTime> _NoteGMTDateTime;
		
		/// <summary>
		/// Nullable bool over a Bit column, so it holds three states: true, false or no value.
		/// </summary>
		private System.Nullable<bool> _UsedSavedAlarmAckResponse;
		
		private System.Nullable<int> _AlarmAckResponse_ID;
		
		private System.Guid _UserID;
		
		private string _NoteData;
		
		public AlarmAckNote()
		{
		}
		
		/// <summary>
		/// First half of the composite key; two notes may share this value as long as their
		/// AlarmAck_ID values differ.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckNote_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long AlarmAckNote_ID
		{
			get
			{
				return this._AlarmAckNote_ID;
			}
			set
			{
				if ((this._AlarmAckNote_ID != value))
				{
					this.SendPropertyChanging();
					this._AlarmAckNote_ID = value;
					this.SendPropertyChanged("AlarmAckNote_ID");
				}
			}
		}
		
		/// <summary>
		/// Second half of the composite key. It has the same name and type as AlarmAck's identity
		/// key, but no association is mapped, so nothing here enforces that the referenced row
		/// exists.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAck_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long AlarmAck_ID
		{
			get
			{
				return this._AlarmAck_ID;
			}
			set
			{
				if ((this._AlarmAck_ID != value))
				{
					this.SendPropertyChanging();
					this._AlarmAck_ID = value;
					this.SendPropertyChanged("AlarmAck_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NoteDateTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> NoteDateTime
		{
			get
			{
				return this._NoteDateTime;
			}
			set
			{
				if ((this._NoteDateTime != value))
				{
					this.SendPropertyChanging();
					this._NoteDateTime = value;
					this.SendPropertyChanged("NoteDateTime");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NoteGMTDateTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> NoteGMTDateTime
		{
			get
			{
				return this._NoteGMTDateTime;
			}
			set
			{
				if ((this._NoteGMTDateTime != value))
				{
					this.SendPropertyChanging();
					this._NoteGMTDateTime = value;
					this.SendPropertyChanged("NoteGMTDateTime");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UsedSavedAlarmAckResponse", DbType="Bit")]
		public System.Nullable<bool> UsedSavedAlarmAckResponse
		{
			get
			{
				return this._UsedSavedAlarmAckResponse;
			}
			set
			{
				if ((this._UsedSavedAlarmAckResponse != value))
				{
					this.SendPropertyChanging();
					this._UsedSavedAlarmAckResponse = value;
					this.SendPropertyChanged("UsedSavedAlarmAckResponse");
				}
			}
		}
		
		/// <summary>
		/// Nullable int whose name matches AlarmAckResponse's key; null and 0 are distinct values
		/// here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckResponse_ID", DbType="Int")]
		public System.Nullable<int> AlarmAckResponse_ID
		{
			get
			{
				return this._AlarmAckResponse_ID;
			}
			set
			{
				if ((this._AlarmAckResponse_ID != value))
				{
					this.SendPropertyChanging();
					this._AlarmAckResponse_ID = value;
					this.SendPropertyChanged("AlarmAckResponse_ID");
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
					this.SendPropertyChanging();
					this._UserID = value;
					this.SendPropertyChanged("UserID");
				}
			}
		}
		
		/// <summary>
		/// Note text up to 3000 characters, shorter than the 4000 allowed for instruction and
		/// response data.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NoteData", DbType="NVarChar(3000)")]
		public string NoteData
		{
			get
			{
				return this._NoteData;
			}
			set
			{
				if ((this._NoteData != value))
				{
					this.SendPropertyChanging();
					this._NoteData = value;
					this.SendPropertyChanged("NoteData");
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
	/// Row of dbo.AlarmAckResponse, laid out like AlarmAckInstruction except that SourceType_ID and
	/// TransactionType_ID are nullable, so a response may carry neither code.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckResponse")]
	public class AlarmAckResponse : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _AlarmAckResponse_ID;
		
		private System.Nullable<short> _SourceType_ID;
		
		private System.Nullable<short> _TransactionType_ID;
		
		private string _ResponseData;
		
		private System.Guid _UserID;
		
		public AlarmAckResponse()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckResponse_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int AlarmAckResponse_ID
		{
			get
			{
				return this._AlarmAckResponse_ID;
			}
			set
			{
				if ((this._AlarmAckResponse_ID != value))
				{
					this.SendPropertyChanging();
					this._AlarmAckResponse_ID = value;
					this.SendPropertyChanged("AlarmAckResponse_ID");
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
				// Lifted comparison on Nullable short: setting 0 where the field is null counts as
				// a change and raises both events.
				if ((this._SourceType_ID != value))
				{
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}
		
		/// <summary>
		/// Nullable text of up to 4000 characters; the length is not checked here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ResponseData", DbType="NVarChar(4000)")]
		public string ResponseData
		{
			get
			{
				return this._ResponseData;
			}
			set
			{
				if ((this._ResponseData != value))
				{
					this.SendPropertyChanging();
					this._ResponseData = value;
					this.SendPropertyChanged("ResponseData");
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
					this.SendPropertyChanging();
					this._UserID = value;
					this.SendPropertyChanged("UserID");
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
	/// Row of dbo.AppState holding one required binary blob together with a user Guid and a
	/// database-generated int key.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AppState")]
	public class AppState : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _AppState_ID;
		
		private System.Guid _User_ID;
		
		/// <summary>
		/// Binary wraps the bytes read from the image column.
		/// </summary>
		private System.Data.Linq.Binary _AppStateData;
		
		public AppState()
		{
		}
		
		/// <summary>
		/// IDENTITY key, filled by SQL Server and copied back after insert as AutoSync.OnInsert
		/// directs.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AppState_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int AppState_ID
		{
			get
			{
				return this._AppState_ID;
			}
			set
			{
				if ((this._AppState_ID != value))
				{
					this.SendPropertyChanging();
					this._AppState_ID = value;
					this.SendPropertyChanged("AppState_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_User_ID", DbType="UniqueIdentifier NOT NULL")]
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
		/// UpdateCheck.Never leaves this image column out of the optimistic concurrency check that
		/// LINQ to SQL adds on update, since SQL Server cannot compare image values in a WHERE
		/// clause. CanBeNull=false declares that the column rejects NULL.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AppStateData", DbType="Image NOT NULL", CanBeNull=false, UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary AppStateData
		{
			get
			{
				return this._AppStateData;
			}
			set
			{
				if ((this._AppStateData != value))
				{
					this.SendPropertyChanging();
					this._AppStateData = value;
					this.SendPropertyChanged("AppStateData");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Same notification pattern as the other classes; each class holds its own static empty
		/// args.
		/// </summary>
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
	/// Row of dbo.BadgeLogic: a database-generated key, an optional name of up to 255 characters,
	/// an optional CardDesign_ID and an optional binary blob.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.BadgeLogic")]
	public class BadgeLogic : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _BadgeLogic_ID;
		
		private string _Name;
		
		private System.Nullable<int> _CardDesign_ID;
		
		private System.Data.Linq.Binary _SerializedData;
		
		public BadgeLogic()
		{
		}
		
		/// <summary>
		/// IDENTITY key read back after insert, as in AppState and AlarmAck.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogic_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int BadgeLogic_ID
		{
			get
			{
				return this._BadgeLogic_ID;
			}
			set
			{
				if ((this._BadgeLogic_ID != value))
				{
					this.SendPropertyChanging();
					this._BadgeLogic_ID = value;
					this.SendPropertyChanged("BadgeLogic_ID");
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
		
		/// <summary>
		/// Nullable, so a row may refer to no card design; no association is mapped to check the
		/// value.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDesign_ID", DbType="Int")]
		public System.Nullable<int> CardDesign_ID
		{
			get
			{
				return this._CardDesign_ID;
			}
			set
			{
				if ((this._CardDesign_ID != value))
				{
					this.SendPropertyChanging();
					this._CardDesign_ID = value;
					this.SendPropertyChanged("CardDesign_ID");
				}
			}
		}
		
		/// <summary>
		/// Unlike AppStateData, this image column allows NULL. UpdateCheck.Never still keeps it out
		/// of concurrency checks on update.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SerializedData", DbType="Image", UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary SerializedData
		{
			get
			{
				return this._SerializedData;
			}
			set
			{
				if ((this._SerializedData != value))
				{
					this.SendPropertyChanging();
					this._SerializedData = value;
					this.SendPropertyChanged("SerializedData");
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
		
		/// <summary>
		/// Raised after the field holds its new value, so handlers reading the property see the
		/// update.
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
