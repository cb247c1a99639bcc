/*
 * Maps six SQL Server tables to LINQ to SQL entity classes. Each instance holds one row and
 * reports its property changes through INotifyPropertyChanging and INotifyPropertyChanged.
 * TypeSysComm, TypeUseLimit, TypeUserCmnd and TypeUserCmndX are keyed by a Transaction_ID that is
 * also the foreign key to a TransactionHeader row, held in an EntityRef whose setter keeps both
 * sides of the link and the copied key in step. UserGroup and UserType stand alone with no
 * association. Each column setter, after any guard, skips unchanged values, calls the partial
 * Changing hook, raises PropertyChanging, stores the field, raises PropertyChanged with the
 * property name, then calls the partial Changed hook.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeSysComm")]
	public partial class TypeSysComm : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared by every change of every TypeSysComm instance: PropertyChanging is raised with an
		/// empty property name, so listeners learn that the row is about to change but not which
		/// property, and no args object is allocated per change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Primary key and, through the TransactionHeader association, also the foreign key to the
		/// header row; it is written either by the Transaction_ID setter or directly by the
		/// TransactionHeader setter.
		/// </summary>
		private long _Transaction_ID;
		
		/// <summary>
		/// Nullable SmallInt columns: null stands for a database NULL and is distinct from 0, so a
		/// move from null to 0 counts as a change in the setters below.
		/// </summary>
		private System.Nullable<short> _error_code;
		
		private System.Nullable<short> _current_primary_comm;
		
		private System.Nullable<short> _previous_primary_comm;
		
		private System.Nullable<short> _current_alternate_comm;
		
		private System.Nullable<short> _previous_alternate_comm;
		
		/// <summary>
		/// Holds the related TransactionHeader; its HasLoadedOrAssignedValue flag decides whether
		/// Transaction_ID may still be set directly.
		/// </summary>
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		#region Extensibility Method Definitions
		/// <summary>
		/// Partial hooks that no other part of this partial class implements are removed by the
		/// compiler along with their calls. Each Changing hook receives the new value before the
		/// field is written; each Changed hook runs after PropertyChanged.
		/// </summary>
		partial void OnCreated();
		partial void OnTransaction_IDChanging(long value);
		partial void OnTransaction_IDChanged();
		partial void Onerror_codeChanging(System.Nullable<short> value);
		partial void Onerror_codeChanged();
		partial void Oncurrent_primary_commChanging(System.Nullable<short> value);
		partial void Oncurrent_primary_commChanged();
		partial void Onprevious_primary_commChanging(System.Nullable<short> value);
		partial void Onprevious_primary_commChanged();
		partial void Oncurrent_alternate_commChanging(System.Nullable<short> value);
		partial void Oncurrent_alternate_commChanged();
		partial void Onprevious_alternate_commChanging(System.Nullable<short> value);
		partial void Onprevious_alternate_commChanged();
		#endregion

		public TypeSysComm()
		{
			// Starts with an empty association that has neither a loaded nor an assigned entity,
			// so Transaction_ID can be set directly until a header is attached or loaded.
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
			// Runs last, so any implementation of the hook sees the association already
			// initialised.
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long Transaction_ID
		{
			get
			{
				return this._Transaction_ID;
			}
			set
			{
				// Setting the same key again is a no-op: no guard check, no hooks, no events.
				if ((this._Transaction_ID != value))
				{
					// Once a header has been loaded or assigned, the key must follow that header,
					// so a direct change throws; to move the row, assign the TransactionHeader
					// property instead. Example: a row attached to header 42 throws on
					// Transaction_ID = 43 but not on Transaction_ID = 42, because the equality
					// test above already skipped it.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					// The Changing hook runs before PropertyChanging, so a hook that throws stops
					// the update before any listener has been told.
					this.OnTransaction_IDChanging(value);
					// PropertyChanging must come before the write so that LINQ to SQL change
					// tracking can capture the row's original values; raising it after the write
					// would lose the old value.
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
					this.OnTransaction_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_error_code", DbType="SmallInt")]
		public System.Nullable<short> error_code
		{
			get
			{
				return this._error_code;
			}
			set
			{
				// Nullable comparison: null against null is equal and skips the update; null
				// against 0, or 3 against 4, is a change and runs the full notify sequence.
				if ((this._error_code != value))
				{
					this.Onerror_codeChanging(value);
					this.SendPropertyChanging();
					this._error_code = value;
					this.SendPropertyChanged("error_code");
					this.Onerror_codeChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_current_primary_comm", DbType="SmallInt")]
		public System.Nullable<short> current_primary_comm
		{
			get
			{
				return this._current_primary_comm;
			}
			set
			{
				if ((this._current_primary_comm != value))
				{
					this.Oncurrent_primary_commChanging(value);
					this.SendPropertyChanging();
					this._current_primary_comm = value;
					// The name passed must match the property name exactly, or listeners that
					// filter on it miss the change.
					this.SendPropertyChanged("current_primary_comm");
					this.Oncurrent_primary_commChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_previous_primary_comm", DbType="SmallInt")]
		public System.Nullable<short> previous_primary_comm
		{
			get
			{
				return this._previous_primary_comm;
			}
			set
			{
				if ((this._previous_primary_comm != value))
				{
					this.Onprevious_primary_commChanging(value);
					this.SendPropertyChanging();
					this._previous_primary_comm = value;
					this.SendPropertyChanged("previous_primary_comm");
					this.Onprevious_primary_commChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_current_alternate_comm", DbType="SmallInt")]
		public System.Nullable<short> current_alternate_comm
		{
			get
			{
				return this._current_alternate_comm;
			}
			set
			{
				if ((this._current_alternate_comm != value))
				{
					this.Oncurrent_alternate_commChanging(value);
					this.SendPropertyChanging();
					this._current_alternate_comm = value;
					this.SendPropertyChanged("current_alternate_comm");
					this.Oncurrent_alternate_commChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_previous_alternate_comm", DbType="SmallInt")]
		public System.Nullable<short> previous_alternate_comm
		{
			get
			{
				return this._previous_alternate_comm;
			}
			set
			{
				if ((this._previous_alternate_comm != value))
				{
					this.Onprevious_alternate_commChanging(value);
					this.SendPropertyChanging();
					this._previous_alternate_comm = value;
					this.SendPropertyChanged("previous_alternate_comm");
					this.Onprevious_alternate_commChanged();
				}
			}
		}
		
		/// <summary>
		/// DeleteOnNull makes LINQ to SQL delete this row on submit when the reference is set to
		/// null; DeleteRule CASCADE records the database rule for the foreign key.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSysComm", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				// Captured before anything changes so the old header can be detached afterwards.
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				// Goes ahead when a different header is assigned, or when the reference has never
				// been loaded or assigned, so a first assignment of null still runs and resets the
				// key to 0.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					// Detaches from the old header: this row's reference is cleared first, then
					// the old header's TypeSysComm is set to null.
					if ((previousValue != null))
					{
						this._TransactionHeader.Entity = null;
						previousValue.TypeSysComm = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						// Points the new header's TypeSysComm back at this row, then copies its
						// Transaction_ID straight into the field; the Transaction_ID setter would
						// throw here because the reference now holds an assigned value. Example:
						// attaching header 42 leaves Transaction_ID at 42 without a Transaction_ID
						// change event.
						value.TypeSysComm = this;
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
						// With no header the key falls back to 0, the default for long.
						this._Transaction_ID = default(long);
					}
					// Only TransactionHeader is announced as changed, even though the key field
					// may have changed too.
					this.SendPropertyChanged("TransactionHeader");
				}
			}
		}
		
		/// <summary>
		/// Raised by SendPropertyChanging with the shared empty-name args; LINQ to SQL change
		/// tracking listens for it on tracked rows.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Virtual so a derived class can extend or replace the notification; with no subscribers
		/// it does nothing.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Unlike the changing notification, each call allocates new args carrying the property
		/// name, so listeners can tell which property changed.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeUseLimit")]
	public partial class TypeUseLimit : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Same shared empty-name args as in TypeSysComm; each class keeps its own static instance.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Primary key that also serves as the foreign key to TransactionHeader, guarded the same
		/// way as in TypeSysComm.
		/// </summary>
		private long _Transaction_ID;
		
		/// <summary>
		/// Use_Count is a nullable SmallInt, so a present value lies between -32768 and 32767; null
		/// is kept apart from 0.
		/// </summary>
		private System.Nullable<short> _Use_Count;
		
		/// <summary>
		/// Cardholder_ID is a nullable BigInt with no association declared in this class, so
		/// nothing here checks it against another table.
		/// </summary>
		private System.Nullable<long> _Cardholder_ID;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		#region Extensibility Method Definitions
		partial void OnCreated();
		partial void OnTransaction_IDChanging(long value);
		partial void OnTransaction_IDChanged();
		partial void OnUse_CountChanging(System.Nullable<short> value);
		partial void OnUse_CountChanged();
		partial void OnCardholder_IDChanging(System.Nullable<long> value);
		partial void OnCardholder_IDChanged();
		#endregion

		public TypeUseLimit()
		{
			// Empty association at creation, so Transaction_ID stays directly settable until a
			// header is loaded or assigned.
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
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
					// Blocks a key change that would disagree with the attached header; reassign
					// TransactionHeader to move the row.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnTransaction_IDChanging(value);
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
					this.OnTransaction_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Use_Count", DbType="SmallInt")]
		public System.Nullable<short> Use_Count
		{
			get
			{
				return this._Use_Count;
			}
			set
			{
				// Compares Nullable<short> values, so an update from 5 to null raises both events
				// while null to null raises none.
				if ((this._Use_Count != value))
				{
					this.OnUse_CountChanging(value);
					this.SendPropertyChanging();
					this._Use_Count = value;
					this.SendPropertyChanged("Use_Count");
					this.OnUse_CountChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_ID", DbType="BigInt")]
		public System.Nullable<long> Cardholder_ID
		{
			get
			{
				return this._Cardholder_ID;
			}
			set
			{
				// Compares Nullable<long> values; the setter fires when moving from a value back
				// to null.
				if ((this._Cardholder_ID != value))
				{
					this.OnCardholder_IDChanging(value);
					this.SendPropertyChanging();
					this._Cardholder_ID = value;
					this.SendPropertyChanged("Cardholder_ID");
					this.OnCardholder_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// Same foreign-key association as in TypeSysComm, under its own name; clearing it marks
		/// the row for deletion on submit.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeUseLimit", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					// Changing is raised once, before both the detach and the attach, so the
					// change tracker sees the row's state prior to either step.
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TransactionHeader.Entity = null;
						// Clears the old header's TypeUseLimit only after this row's own reference
						// is nulled.
						previousValue.TypeUseLimit = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeUseLimit = this;
						// Key copied straight to the field, bypassing the guarded setter that
						// would now throw.
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
						// Detaching leaves the key at 0.
						this._Transaction_ID = default(long);
					}
					this.SendPropertyChanged("TransactionHeader");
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
		/// Builds a new args object naming the changed property on every call that has a
		/// subscriber.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeUserCmnd")]
	public partial class TypeUserCmnd : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared empty-name args reused for every PropertyChanging raised by TypeUserCmnd.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		/// <summary>
		/// Nullable SmallInt; nothing in this class ties its value to the content of Keys.
		/// </summary>
		private System.Nullable<short> _NumOfKeys;
		
		/// <summary>
		/// Maps to NVarChar(16); as a reference type its unset value is null rather than a nullable
		/// wrapper.
		/// </summary>
		private string _Keys;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		#region Extensibility Method Definitions
		partial void OnCreated();
		partial void OnTransaction_IDChanging(long value);
		partial void OnTransaction_IDChanged();
		partial void OnNumOfKeysChanging(System.Nullable<short> value);
		partial void OnNumOfKeysChanged();
		partial void OnKeysChanging(string value);
		partial void OnKeysChanged();
		#endregion

		public TypeUserCmnd()
		{
			// Leaves the association unloaded and unassigned so the key can be set before a header
			// is attached.
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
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
					// A loaded or assigned header fixes the key; a different value here throws
					// ForeignKeyReferenceAlreadyHasValueException.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnTransaction_IDChanging(value);
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
					this.OnTransaction_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfKeys", DbType="SmallInt")]
		public System.Nullable<short> NumOfKeys
		{
			get
			{
				return this._NumOfKeys;
			}
			set
			{
				if ((this._NumOfKeys != value))
				{
					this.OnNumOfKeysChanging(value);
					this.SendPropertyChanging();
					this._NumOfKeys = value;
					this.SendPropertyChanged("NumOfKeys");
					this.OnNumOfKeysChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Keys", DbType="NVarChar(16)")]
		public string Keys
		{
			get
			{
				return this._Keys;
			}
			set
			{
				// String != compares content, not instance, so assigning an equal string built
				// elsewhere raises no events; null against any string counts as a change.
				if ((this._Keys != value))
				{
					this.OnKeysChanging(value);
					this.SendPropertyChanging();
					this._Keys = value;
					this.SendPropertyChanged("Keys");
					this.OnKeysChanged();
				}
			}
		}
		
		/// <summary>
		/// Foreign-key association to TransactionHeader; setting it to null detaches the row and,
		/// through DeleteOnNull, deletes it on submit.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeUserCmnd", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TransactionHeader.Entity = null;
						// The old header's TypeUserCmnd is cleared after this row's reference, so
						// neither side keeps the stale link.
						previousValue.TypeUserCmnd = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeUserCmnd = this;
						// Copies the header's key into the field so the foreign key matches the
						// attached entity.
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
						// No header means key 0.
						this._Transaction_ID = default(long);
					}
					this.SendPropertyChanged("TransactionHeader");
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeUserCmndX")]
	public partial class TypeUserCmndX : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared empty-name args for every PropertyChanging raised by TypeUserCmndX.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _UserCommandID;
		
		private System.Nullable<long> _UserID;
		
		private System.Nullable<short> _ArgCount;
		
		/// <summary>
		/// Arg1 to Arg4 are four independent nullable Int columns; no code here ties them to
		/// ArgCount.
		/// </summary>
		private System.Nullable<int> _Arg1;
		
		private System.Nullable<int> _Arg2;
		
		private System.Nullable<int> _Arg3;
		
		private System.Nullable<int> _Arg4;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		#region Extensibility Method Definitions
		partial void OnCreated();
		partial void OnTransaction_IDChanging(long value);
		partial void OnTransaction_IDChanged();
		partial void OnUserCommandIDChanging(System.Nullable<short> value);
		partial void OnUserCommandIDChanged();
		partial void OnUserIDChanging(System.Nullable<long> value);
		partial void OnUserIDChanged();
		partial void OnArgCountChanging(System.Nullable<short> value);
		partial void OnArgCountChanged();
		partial void OnArg1Changing(System.Nullable<int> value);
		partial void OnArg1Changed();
		partial void OnArg2Changing(System.Nullable<int> value);
		partial void OnArg2Changed();
		partial void OnArg3Changing(System.Nullable<int> value);
		partial void OnArg3Changed();
		partial void OnArg4Changing(System.Nullable<int> value);
		partial void OnArg4Changed();
		#endregion

		public TypeUserCmndX()
		{
			// Empty association at creation, as in the other header-keyed classes.
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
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
					// Same guard as the other header-keyed classes: once a header is present, only
					// the association may change the key.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnTransaction_IDChanging(value);
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
					this.OnTransaction_IDChanged();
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
					this.OnUserCommandIDChanging(value);
					this.SendPropertyChanging();
					this._UserCommandID = value;
					this.SendPropertyChanged("UserCommandID");
					this.OnUserCommandIDChanged();
				}
			}
		}
		
		/// <summary>
		/// Nullable BigInt with no association in this class.
		/// </summary>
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
					this.OnUserIDChanging(value);
					this.SendPropertyChanging();
					this._UserID = value;
					this.SendPropertyChanged("UserID");
					this.OnUserIDChanged();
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
				// Compares Nullable<short>; setting the current value again does nothing.
				if ((this._ArgCount != value))
				{
					this.OnArgCountChanging(value);
					this.SendPropertyChanging();
					this._ArgCount = value;
					this.SendPropertyChanged("ArgCount");
					this.OnArgCountChanged();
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
					this.OnArg1Changing(value);
					this.SendPropertyChanging();
					this._Arg1 = value;
					this.SendPropertyChanged("Arg1");
					this.OnArg1Changed();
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
					this.OnArg2Changing(value);
					this.SendPropertyChanging();
					this._Arg2 = value;
					this.SendPropertyChanged("Arg2");
					this.OnArg2Changed();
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
					this.OnArg3Changing(value);
					this.SendPropertyChanging();
					this._Arg3 = value;
					this.SendPropertyChanged("Arg3");
					this.OnArg3Changed();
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
					this.OnArg4Changing(value);
					this.SendPropertyChanging();
					this._Arg4 = value;
					this.SendPropertyChanged("Arg4");
					this.OnArg4Changed();
				}
			}
		}
		
		/// <summary>
		/// Association named TransactionHeader_TypeUserCmndX; ThisKey and OtherKey both name
		/// Transaction_ID, so the key is copied from the header on attach.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeUserCmndX", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					// Single PropertyChanging before the detach and attach steps below.
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TransactionHeader.Entity = null;
						// Clears the old header's TypeUserCmndX after nulling this row's
						// reference.
						previousValue.TypeUserCmndX = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeUserCmndX = this;
						// Writes the field directly because the guarded Transaction_ID setter
						// would throw once the reference is assigned.
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
						this._Transaction_ID = default(long);
					}
					// Announces only TransactionHeader; no separate notification is raised for the
					// copied key.
					this.SendPropertyChanged("TransactionHeader");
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.UserGroup")]
	public partial class UserGroup : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared empty-name args for UserGroup change notifications.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Group_ID and User_ID together form the composite primary key; neither is tied to an
		/// association here, so neither setter has a foreign-key guard.
		/// </summary>
		private int _Group_ID;
		
		private System.Guid _User_ID;
		
		#region Extensibility Method Definitions
		partial void OnCreated();
		partial void OnGroup_IDChanging(int value);
		partial void OnGroup_IDChanged();
		partial void OnUser_IDChanging(System.Guid value);
		partial void OnUser_IDChanged();
		#endregion

		public UserGroup()
		{
			// No association to initialise, so the constructor only runs the hook.
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Group_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int Group_ID
		{
			get
			{
				return this._Group_ID;
			}
			set
			{
				// Plain int comparison; setting the same id again raises nothing.
				if ((this._Group_ID != value))
				{
					this.OnGroup_IDChanging(value);
					this.SendPropertyChanging();
					this._Group_ID = value;
					this.SendPropertyChanged("Group_ID");
					this.OnGroup_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_User_ID", DbType="UniqueIdentifier NOT NULL", IsPrimaryKey=true)]
		public System.Guid User_ID
		{
			get
			{
				return this._User_ID;
			}
			set
			{
				// Guid compares by value, so assigning an equal Guid is a no-op.
				if ((this._User_ID != value))
				{
					this.OnUser_IDChanging(value);
					this.SendPropertyChanging();
					this._User_ID = value;
					this.SendPropertyChanged("User_ID");
					this.OnUser_IDChanged();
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
		/// Names the changed property, unlike the shared changing args.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.UserType")]
	public partial class UserType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// Shared empty-name args for UserType change notifications.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// SmallInt primary key, so ids lie between -32768 and 32767.
		/// </summary>
		private short _UserType_ID;
		
		private string _Name;
		
		private string _Description;
		
		#region Extensibility Method Definitions
		partial void OnCreated();
		partial void OnUserType_IDChanging(short value);
		partial void OnUserType_IDChanged();
		partial void OnNameChanging(string value);
		partial void OnNameChanged();
		partial void OnDescriptionChanging(string value);
		partial void OnDescriptionChanged();
		#endregion

		public UserType()
		{
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short UserType_ID
		{
			get
			{
				return this._UserType_ID;
			}
			set
			{
				if ((this._UserType_ID != value))
				{
					this.OnUserType_IDChanging(value);
					this.SendPropertyChanging();
					this._UserType_ID = value;
					this.SendPropertyChanged("UserType_ID");
					this.OnUserType_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// CanBeNull=false declares the column NOT NULL to LINQ to SQL; the field holds null until
		/// a name is assigned.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				// String comparison is by content, so reassigning the same text raises no events.
				if ((this._Name != value))
				{
					this.OnNameChanging(value);
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
					this.OnNameChanged();
				}
			}
		}
		
		/// <summary>
		/// Nullable NVarChar(255); null is a valid stored value here.
		/// </summary>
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
					this.OnDescriptionChanging(value);
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
					this.OnDescriptionChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Raises the change notification once per setter call, before the field is written.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Called after each write with the property name, so a listener can react to the specific
		/// property.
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
