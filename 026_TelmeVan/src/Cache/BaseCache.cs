#pragma warning disable 1591

namespace TelmeVan.Cache
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.SIOType")]
	public partial class SIOType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// Every instance shares this one object, and it is passed on every PropertyChanging. Its
		/// empty property name tells listeners only that something is about to change, not which
		/// column, and reusing it saves one allocation per edit.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Primary key backing field. SmallInt in the database, so valid values lie in the short
		/// range -32768 to 32767.
		/// </summary>
		private short _SIOType_ID;
		
		private string _Name;
		
		private string _Description;
		
		/// <summary>
		/// Nullable because the count columns allow NULL. Null here means the row holds no count,
		/// which is distinct from a count of zero.
		/// </summary>
		private System.Nullable<short> _ReaderCnt;
		
		private System.Nullable<short> _InputCnt;
		
		private System.Nullable<short> _OutputCnt;

		/// <summary>
		/// Leaves every field at its default (0, null or false). LINQ to SQL fills loaded rows
		/// through the Storage fields named in the attributes, so loading does not run the setters
		/// or raise events.
		/// </summary>
		public SIOType() { }

		/// <summary>
		/// IsPrimaryKey makes this column the identity LINQ to SQL uses to match the object to its
		/// row. Any change to it changes which row the object stands for.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIOType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SIOType_ID
		{
			get
			{
				return this._SIOType_ID;
			}
			set
			{
				// Assigning the value already held raises no events and calls no hooks. For
				// example, setting 4 when the field already holds 4 does nothing.
				if ((this._SIOType_ID != value))
				{
					// The Changing hook runs before the field is written, so an implementation can
					// still read the old value through the property and compare it with value.
					this.OnSIOType_IDChanging(value);
					// Raised before the assignment so that a listener can capture the original
					// state. If it were moved after the store, the listener would only ever see
					// the new value.
					this.SendPropertyChanging();
					this._SIOType_ID = value;
					// The literal must match the property name exactly, because binding code
					// matches PropertyChanged by name. A rename that misses this string leaves
					// listeners watching a name that never fires.
					this.SendPropertyChanged("SIOType_ID");
					// Runs last, after listeners have been told, so hook code sees the new value
					// already stored.
					this.OnSIOType_IDChanged();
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
				// String != compares by value, so a different string object with the same
				// characters counts as no change. Null and the empty string count as different
				// values.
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
		/// The NVarChar(50) width is documented here only. The setter neither trims nor checks the
		/// length of what it stores.
		/// </summary>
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
					this.OnDescriptionChanging(value);
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
					this.OnDescriptionChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReaderCnt", DbType="SmallInt")]
		public System.Nullable<short> ReaderCnt
		{
			get
			{
				return this._ReaderCnt;
			}
			set
			{
				// The nullable comparison is lifted: null equals null, and null differs from any
				// number. For example, setting 0 over null raises both events, while setting null
				// over null raises nothing.
				if ((this._ReaderCnt != value))
				{
					this.OnReaderCntChanging(value);
					this.SendPropertyChanging();
					this._ReaderCnt = value;
					this.SendPropertyChanged("ReaderCnt");
					this.OnReaderCntChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InputCnt", DbType="SmallInt")]
		public System.Nullable<short> InputCnt
		{
			get
			{
				return this._InputCnt;
			}
			set
			{
				if ((this._InputCnt != value))
				{
					this.OnInputCntChanging(value);
					this.SendPropertyChanging();
					this._InputCnt = value;
					this.SendPropertyChanged("InputCnt");
					this.OnInputCntChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OutputCnt", DbType="SmallInt")]
		public System.Nullable<short> OutputCnt
		{
			get
			{
				return this._OutputCnt;
			}
			set
			{
				if ((this._OutputCnt != value))
				{
					this.OnOutputCntChanging(value);
					this.SendPropertyChanging();
					this._OutputCnt = value;
					this.SendPropertyChanged("OutputCnt");
					this.OnOutputCntChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		/// <summary>
		/// These hooks are declared without a body. If no other part of the partial class
		/// implements one, the language removes the call and the evaluation of its argument, so the
		/// setters pay nothing for them.
		/// </summary>
		partial void OnSIOType_IDChanging(short value);
		partial void OnSIOType_IDChanged();
		partial void OnNameChanging(string value);
		partial void OnNameChanged();
		partial void OnDescriptionChanging(string value);
		partial void OnDescriptionChanged();
		partial void OnReaderCntChanging(System.Nullable<short> value);
		partial void OnReaderCntChanged();
		partial void OnInputCntChanging(System.Nullable<short> value);
		partial void OnInputCntChanged();
		partial void OnOutputCntChanging(System.Nullable<short> value);
		partial void OnOutputCntChanged();

		/// <summary>
		/// Raised with the shared empty-name argument just before a mapped field changes.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		/// <summary>
		/// Virtual so a derived class can intercept notification. Does nothing when no handler is
		/// attached.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				// A new argument object is built per call because it carries the specific property
				// name, unlike the shared changing argument.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Status_Mask")]
	public partial class Status_Mask : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Backs Status_Mask1. The attribute below maps it to the database column Status_Mask.
		/// </summary>
		private short _Status_Mask1;
		
		/// <summary>
		/// Nullable, so a mask row may have no display state. In StatusReportDisplayState the same
		/// column is required.
		/// </summary>
		private System.Nullable<short> _Display_State_ID;

		public Status_Mask() { }

		/// <summary>
		/// The column Name is given explicitly because the property is called Status_Mask1 instead.
		/// A C# member cannot share the name of its enclosing class Status_Mask.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="Status_Mask", Storage="_Status_Mask1", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Status_Mask1
		{
			get
			{
				return this._Status_Mask1;
			}
			set
			{
				if ((this._Status_Mask1 != value))
				{
					// The hooks keep the column's name (OnStatus_MaskChanging), but the event
					// below reports Status_Mask1. Listeners must match on the property name, not
					// the column name.
					this.OnStatus_MaskChanging(value);
					this.SendPropertyChanging();
					this._Status_Mask1 = value;
					this.SendPropertyChanged("Status_Mask1");
					this.OnStatus_MaskChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt")]
		public System.Nullable<short> Display_State_ID
		{
			get
			{
				return this._Display_State_ID;
			}
			set
			{
				if ((this._Display_State_ID != value))
				{
					// Runs only when the lifted comparison above found a difference, including
					// null to a number or a number to null.
					this.OnDisplay_State_IDChanging(value);
					this.SendPropertyChanging();
					this._Display_State_ID = value;
					this.SendPropertyChanged("Display_State_ID");
					this.OnDisplay_State_IDChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnStatus_MaskChanging(short value);
		partial void OnStatus_MaskChanged();
		partial void OnDisplay_State_IDChanging(System.Nullable<short> value);
		partial void OnDisplay_State_IDChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.StatusReportDisplayState")]
	public partial class StatusReportDisplayState : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// First half of a two-column primary key with CodeDeterminedStatus. Several rows may share
		/// a StatusReportType_ID as long as their CodeDeterminedStatus values differ.
		/// </summary>
		private short _StatusReportType_ID;
		
		private short _CodeDeterminedStatus;
		
		private short _Display_State_ID;

		public StatusReportDisplayState() { }

		/// <summary>
		/// Both this column and CodeDeterminedStatus carry IsPrimaryKey, so LINQ to SQL identifies
		/// the row by the pair, never by either value alone.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StatusReportType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short StatusReportType_ID
		{
			get
			{
				return this._StatusReportType_ID;
			}
			set
			{
				if ((this._StatusReportType_ID != value))
				{
					this.OnStatusReportType_IDChanging(value);
					this.SendPropertyChanging();
					this._StatusReportType_ID = value;
					this.SendPropertyChanged("StatusReportType_ID");
					this.OnStatusReportType_IDChanged();
				}
			}
		}

		/// <summary>
		/// Second key column. Changing either key column changes which row this object corresponds
		/// to.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CodeDeterminedStatus", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short CodeDeterminedStatus
		{
			get
			{
				return this._CodeDeterminedStatus;
			}
			set
			{
				if ((this._CodeDeterminedStatus != value))
				{
					this.OnCodeDeterminedStatusChanging(value);
					this.SendPropertyChanging();
					this._CodeDeterminedStatus = value;
					this.SendPropertyChanged("CodeDeterminedStatus");
					this.OnCodeDeterminedStatusChanged();
				}
			}
		}

		/// <summary>
		/// Required here (short, NOT NULL), so a freshly constructed object reads 0 rather than
		/// null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt NOT NULL")]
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
					// The hook name repeats the column name also used in Status_Mask and
					// Transaction_DisplayState, but its parameter is a plain short here, not a
					// nullable one.
					this.OnDisplay_State_IDChanging(value);
					this.SendPropertyChanging();
					this._Display_State_ID = value;
					this.SendPropertyChanged("Display_State_ID");
					this.OnDisplay_State_IDChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnStatusReportType_IDChanging(short value);
		partial void OnStatusReportType_IDChanged();
		partial void OnCodeDeterminedStatusChanging(short value);
		partial void OnCodeDeterminedStatusChanged();
		partial void OnDisplay_State_IDChanging(short value);
		partial void OnDisplay_State_IDChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.StatusReportType")]
	public partial class StatusReportType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _StatusReportType_ID;
		
		private string _Name;
		
		private string _Description;
		
		/// <summary>
		/// Plain required column here. SubType uses the same column name as part of its key.
		/// </summary>
		private short _NameSpace_ID;

		public StatusReportType() { }

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StatusReportType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short StatusReportType_ID
		{
			get
			{
				return this._StatusReportType_ID;
			}
			set
			{
				if ((this._StatusReportType_ID != value))
				{
					this.OnStatusReportType_IDChanging(value);
					this.SendPropertyChanging();
					this._StatusReportType_ID = value;
					this.SendPropertyChanged("StatusReportType_ID");
					this.OnStatusReportType_IDChanged();
				}
			}
		}

		/// <summary>
		/// CanBeNull=false records that the column rejects NULL. The setter itself still stores
		/// null without complaint.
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
		/// At 255 characters this is wider than the 50- and 150-character description columns
		/// elsewhere, and it is declared non-null like Name.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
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
					this.OnNameSpace_IDChanging(value);
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
					this.OnNameSpace_IDChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnStatusReportType_IDChanging(short value);
		partial void OnStatusReportType_IDChanged();
		partial void OnNameChanging(string value);
		partial void OnNameChanged();
		partial void OnDescriptionChanging(string value);
		partial void OnDescriptionChanged();
		partial void OnNameSpace_IDChanging(short value);
		partial void OnNameSpace_IDChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.SubType")]
	public partial class SubType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Forms a two-column key with NameSpace_ID, so the same SubType_ID may appear once for
		/// each NameSpace_ID value.
		/// </summary>
		private short _SubType_ID;
		
		private string _SubTypeName;
		
		private short _NameSpace_ID;

		public SubType() { }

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
					this.OnSubType_IDChanging(value);
					this.SendPropertyChanging();
					this._SubType_ID = value;
					this.SendPropertyChanged("SubType_ID");
					this.OnSubType_IDChanged();
				}
			}
		}

		/// <summary>
		/// Nullable text, because its DbType lacks NOT NULL and no CanBeNull=false is given.
		/// </summary>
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
					this.OnSubTypeNameChanging(value);
					this.SendPropertyChanging();
					this._SubTypeName = value;
					this.SendPropertyChanged("SubTypeName");
					this.OnSubTypeNameChanged();
				}
			}
		}

		/// <summary>
		/// Second key column. Together with SubType_ID it identifies the row, so editing it on a
		/// loaded object changes which row the object corresponds to.
		/// </summary>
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
					this.OnNameSpace_IDChanging(value);
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
					this.OnNameSpace_IDChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnSubType_IDChanging(short value);
		partial void OnSubType_IDChanged();
		partial void OnSubTypeNameChanging(string value);
		partial void OnSubTypeNameChanged();
		partial void OnNameSpace_IDChanging(short value);
		partial void OnNameSpace_IDChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.SystemLevelSpecification")]
	public partial class SystemLevelSpecification : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Key together with Name, so a row's identity depends on both a number and a string.
		/// </summary>
		private short _SLS_ID;
		
		private string _Name;
		
		private System.Nullable<short> _Value;
		
		private string _Description;

		public SystemLevelSpecification() { }

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SLS_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SLS_ID
		{
			get
			{
				return this._SLS_ID;
			}
			set
			{
				if ((this._SLS_ID != value))
				{
					this.OnSLS_IDChanging(value);
					this.SendPropertyChanging();
					this._SLS_ID = value;
					this.SendPropertyChanged("SLS_ID");
					this.OnSLS_IDChanged();
				}
			}
		}

		/// <summary>
		/// Because Name is part of the key, the by-value string comparison in the setter decides
		/// what counts as a change. A change of letter case alone counts as a change and raises
		/// both events.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false, IsPrimaryKey=true)]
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
					this.OnNameChanging(value);
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
					this.OnNameChanged();
				}
			}
		}

		/// <summary>
		/// The specification's numeric setting. Null means no value is stored, so readers must
		/// check HasValue before using it.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="SmallInt")]
		public System.Nullable<short> Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this.OnValueChanging(value);
					this.SendPropertyChanging();
					this._Value = value;
					this.SendPropertyChanged("Value");
					this.OnValueChanged();
				}
			}
		}

		/// <summary>
		/// Mapped at 150 characters and nullable, unlike the key column Name.
		/// </summary>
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
					this.OnDescriptionChanging(value);
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
					this.OnDescriptionChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnSLS_IDChanging(short value);
		partial void OnSLS_IDChanged();
		partial void OnNameChanging(string value);
		partial void OnNameChanged();
		partial void OnValueChanging(System.Nullable<short> value);
		partial void OnValueChanged();
		partial void OnDescriptionChanging(string value);
		partial void OnDescriptionChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Transaction_DisplayState")]
	public partial class Transaction_DisplayState : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// One of a three-column key with TransactionType_ID and Tran_Code. Each such triple maps
		/// to at most one display state.
		/// </summary>
		private short _SourceType_ID;
		
		private System.Nullable<short> _Display_State_ID;
		
		private short _TransactionType_ID;
		
		private short _Tran_Code;

		public Transaction_DisplayState() { }

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnSourceType_IDChanging(value);
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
					this.OnSourceType_IDChanged();
				}
			}
		}

		/// <summary>
		/// The only non-key column, and nullable, so a key triple can exist with no display state
		/// assigned.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt")]
		public System.Nullable<short> Display_State_ID
		{
			get
			{
				return this._Display_State_ID;
			}
			set
			{
				if ((this._Display_State_ID != value))
				{
					this.OnDisplay_State_IDChanging(value);
					this.SendPropertyChanging();
					this._Display_State_ID = value;
					this.SendPropertyChanged("Display_State_ID");
					this.OnDisplay_State_IDChanged();
				}
			}
		}

		/// <summary>
		/// Middle key column. All three key columns must match for LINQ to SQL to treat two objects
		/// as the same row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnTransactionType_IDChanging(value);
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
					this.OnTransactionType_IDChanged();
				}
			}
		}

		/// <summary>
		/// Last key column. Its name and type match TransactionCode.Tran_Code, which is also part
		/// of that class's key.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnTran_CodeChanging(value);
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
					this.OnTran_CodeChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnSourceType_IDChanging(short value);
		partial void OnSourceType_IDChanged();
		partial void OnDisplay_State_IDChanging(System.Nullable<short> value);
		partial void OnDisplay_State_IDChanged();
		partial void OnTransactionType_IDChanging(short value);
		partial void OnTransactionType_IDChanged();
		partial void OnTran_CodeChanging(short value);
		partial void OnTran_CodeChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionCode")]
	public partial class TransactionCode : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// First of a four-column key: SourceType_ID, Tran_Code, TransactionType_ID and
		/// TransactionCodeDescription_ID.
		/// </summary>
		private short _SourceType_ID;
		
		private short _Tran_Code;
		
		private short _TransactionType_ID;
		
		private short _TransactionCodeDescription_ID;
		
		/// <summary>
		/// Bit column mapped to a non-nullable bool, so it reads false until loaded or set.
		/// </summary>
		private bool _IsSoftwareCode;

        /// <summary>
        /// Holds the lazily fetched description text. It has no Column attribute, so LINQ to SQL
        /// neither loads nor saves it, and it starts out null.
        /// </summary>
        private string _description;

		public TransactionCode() { }

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnSourceType_IDChanging(value);
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
					this.OnSourceType_IDChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnTran_CodeChanging(value);
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
					this.OnTran_CodeChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnTransactionType_IDChanging(value);
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
					this.OnTransactionType_IDChanged();
				}
			}
		}

		/// <summary>
		/// Besides being a key column, this value drives the description lookup in Description
		/// below, which filters TransactionCodeDescriptions by it.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionCodeDescription_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnTransactionCodeDescription_IDChanging(value);
					this.SendPropertyChanging();
					this._TransactionCodeDescription_ID = value;
					this.SendPropertyChanged("TransactionCodeDescription_ID");
					this.OnTransactionCodeDescription_IDChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsSoftwareCode", DbType="Bit NOT NULL")]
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
					this.OnIsSoftwareCodeChanging(value);
					this.SendPropertyChanging();
					this._IsSoftwareCode = value;
					this.SendPropertyChanged("IsSoftwareCode");
					this.OnIsSoftwareCodeChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnSourceType_IDChanging(short value);
		partial void OnSourceType_IDChanged();
		partial void OnTran_CodeChanging(short value);
		partial void OnTran_CodeChanged();
		partial void OnTransactionType_IDChanging(short value);
		partial void OnTransactionType_IDChanged();
		partial void OnTransactionCodeDescription_IDChanging(short value);
		partial void OnTransactionCodeDescription_IDChanged();
		partial void OnIsSoftwareCodeChanging(bool value);
		partial void OnIsSoftwareCodeChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}

        /// <summary>
        /// Read-only and unmapped. It raises no change events, so bound views are not told when the
        /// text first becomes available.
        /// </summary>
        public string Description
        {
            get
            {
                // Queries only while the cache is null or empty. Once a non-empty description is
                // stored, later reads return it without touching the database, and the cache is
                // kept even if TransactionCodeDescription_ID changes afterwards.
                if (string.IsNullOrEmpty(_description) == true)
                {
                    // Opens a fresh data context for each lookup, using the system database
                    // connection string from the application settings. The using block disposes it
                    // once the query has run.
                    using (Premisys.PremisysDataContext pdData =
                        new Premisys.PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                    {
                        // FirstOrDefault runs the query inside the using block and returns null
                        // when no row has this ID. For example, ID 12 whose row holds the
                        // Description "Alarm" yields "Alarm".
                        string desc = pdData.TransactionCodeDescriptions.Where(d =>
                            d.TransactionCodeDescription_ID == this.TransactionCodeDescription_ID)
                            .Select(d => d.Description).FirstOrDefault();

                        // Null becomes empty, so the property never returns null. An empty cache
                        // still satisfies the check above, so a code with no description queries
                        // the database again on every read.
                        _description = (!string.IsNullOrEmpty(desc)) ? desc : string.Empty;
                    }
                }

                // Returns the cached text: either the looked-up description or the empty string.
                return _description;
            }
        }

        /// <summary>
        /// Delegates to Description, so showing the object in a list, or using it in string
        /// formatting, can trigger the database lookup.
        /// </summary>
        public override string ToString()
        {
            return Description;
        }
    }

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionSourceType")]
	public partial class TransactionSourceType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _SourceType_ID;

		private string _Name;

		private string _Description;

		/// <summary>
		/// Non-nullable bool here, whereas TransactionType.MonitorDefault is nullable. Code that
		/// reads both must handle the difference.
		/// </summary>
		private bool _MonitorDefault;

		/// <summary>
		/// A 255-character text column kept as a plain string. The setter stores whatever it is
		/// given.
		/// </summary>
		private string _UI_ID;

		public TransactionSourceType() { }

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnSourceType_IDChanging(value);
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
					this.OnSourceType_IDChanged();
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
					this.OnNameChanging(value);
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
					this.OnNameChanged();
				}
			}
		}

		/// <summary>
		/// Unlike TransactionCode.Description, this is an ordinary mapped column with change
		/// notification and no lookup.
		/// </summary>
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
					this.OnDescriptionChanging(value);
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
					this.OnDescriptionChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorDefault", DbType="Bit NOT NULL")]
		public bool MonitorDefault
		{
			get
			{
				return this._MonitorDefault;
			}
			set
			{
				// A bool comparison: only a true/false flip raises the events, and a newly
				// constructed object starts at false.
				if ((this._MonitorDefault != value))
				{
					this.OnMonitorDefaultChanging(value);
					this.SendPropertyChanging();
					this._MonitorDefault = value;
					this.SendPropertyChanged("MonitorDefault");
					this.OnMonitorDefaultChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255)")]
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
					this.OnUI_IDChanging(value);
					this.SendPropertyChanging();
					this._UI_ID = value;
					this.SendPropertyChanged("UI_ID");
					this.OnUI_IDChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnSourceType_IDChanging(short value);
		partial void OnSourceType_IDChanged();
		partial void OnNameChanging(string value);
		partial void OnNameChanged();
		partial void OnDescriptionChanging(string value);
		partial void OnDescriptionChanged();
		partial void OnMonitorDefaultChanging(bool value);
		partial void OnMonitorDefaultChanged();
		partial void OnUI_IDChanging(string value);
		partial void OnUI_IDChanged();

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionType")]
	public partial class TransactionType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _TransactionType_ID;
		
		private string _Name;
		
		private string _Description;
		
		/// <summary>
		/// Nullable bool for a Bit column that allows NULL. Null is neither true nor false, so a
		/// test such as MonitorDefault == true evaluates to false for it.
		/// </summary>
		private System.Nullable<bool> _MonitorDefault;

		public TransactionType() { }

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.OnTransactionType_IDChanging(value);
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
					this.OnTransactionType_IDChanged();
				}
			}
		}

		/// <summary>
		/// Wider than the 50-character names in the other classes, at 75 characters. The setter
		/// does not check the length.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(75)")]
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
					this.OnNameChanging(value);
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
					this.OnNameChanged();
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
					this.OnDescriptionChanging(value);
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
					this.OnDescriptionChanged();
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorDefault", DbType="Bit")]
		public System.Nullable<bool> MonitorDefault
		{
			get
			{
				return this._MonitorDefault;
			}
			set
			{
				// Lifted comparison: changing null to false counts as a change and raises both
				// events, just as false to true does.
				if ((this._MonitorDefault != value))
				{
					this.OnMonitorDefaultChanging(value);
					this.SendPropertyChanging();
					this._MonitorDefault = value;
					this.SendPropertyChanged("MonitorDefault");
					this.OnMonitorDefaultChanged();
				}
			}
		}

		[global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "partial methods")]
		partial void OnCreated();
		partial void OnTransactionType_IDChanging(short value);
		partial void OnTransactionType_IDChanged();
		partial void OnNameChanging(string value);
		partial void OnNameChanged();
		partial void OnDescriptionChanging(string value);
		partial void OnDescriptionChanged();
		partial void OnMonitorDefaultChanging(System.Nullable<bool> value);
		partial void OnMonitorDefaultChanged();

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
		/// Reports the property name, which in this class always matches the column name.
		/// </summary>
		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
