/*
 * Maps several database tables to LINQ to SQL entity classes and adds static helpers that read and
 * write some of them. Every entity setter raises PropertyChanging before storing a new value and
 * PropertyChanged after it, and raises neither when the value is unchanged, which is how a
 * DataContext learns what to update. The three photo-recall classes each hold a parent key plus an
 * EntityRef to a PhotoRecallConfig, and their setters keep that key, that reference and the
 * parent's child collection in step. Each static helper opens its own PremisysDataContext from the
 * application's system connection string and disposes it before returning. SetColor and the
 * SetUserDescription overloads look up and submit within that same context, so the row they change
 * is tracked and written.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Collections.ObjectModel;
	using System.Drawing;
	using System.Linq;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	using TelmeVan.Extensions;

	/// <summary>
	/// Entity for dbo.UserLevel that is also an AccessUIBase, reporting NamespaceId and Id from its
	/// own data; its CardUserLevels set is kept in step with each child's UserLevel back reference.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.UserLevel")]
	public class UserLevel : TelmeVan.Premisys.AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// One shared instance with an empty property name is reused for every PropertyChanging
		/// event, because listeners only need to know that a change is about to happen, not which
		/// property is changing.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _UserLevel_ID;
		
		private EntitySet<CardUserLevel> _CardUserLevels;

		/// <summary>
		/// Holds the same number that NamespaceId returns.
		/// </summary>
		private const short _namespaceId = 68;

		public UserLevel()
		{
			// EntitySet calls attach_CardUserLevels on each Add and detach_CardUserLevels on each
			// Remove, so adding a CardUserLevel here also points its UserLevel at this instance,
			// and removing it clears that reference.
			this._CardUserLevels = new EntitySet<CardUserLevel>(new Action<CardUserLevel>(this.attach_CardUserLevels), new Action<CardUserLevel>(this.detach_CardUserLevels));
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserLevel_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short UserLevel_ID
		{
			get
			{
				return this._UserLevel_ID;
			}
			set
			{
				// Assigning the value already held raises no events, so the entity is not reported
				// as changed.
				if ((this._UserLevel_ID != value))
				{
					// Changing is raised before the field is written so a listener can capture the
					// old state; Changed follows with the property name.
					this.SendPropertyChanging();
					this._UserLevel_ID = value;
					this.SendPropertyChanged("UserLevel_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="UserLevel_CardUserLevel", Storage="_CardUserLevels", ThisKey="UserLevel_ID", OtherKey="UserLevel_ID")]
		public EntitySet<CardUserLevel> CardUserLevels
		{
			get
			{
				return this._CardUserLevels;
			}
			set
			{
				// Assign replaces the contents of the existing EntitySet rather than swapping in a
				// new object, so the attach and detach callbacks stay wired.
				this._CardUserLevels.Assign(value);
			}
		}

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Raises PropertyChanging on this parent before the child's reference is set, so the
		/// parent is reported as changing too.
		/// </summary>
		private void attach_CardUserLevels(CardUserLevel entity)
		{
			this.SendPropertyChanging();
			entity.UserLevel = this;
		}
		
		private void detach_CardUserLevels(CardUserLevel entity)
		{
			this.SendPropertyChanging();
			entity.UserLevel = null;
		}
		
		protected virtual void SendPropertyChanging()
		{
			// With no subscribers the event is skipped; the null check avoids invoking an empty
			// delegate.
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

		/// <summary>
		/// Returns the same number as _namespaceId; the two have to be changed together.
		/// </summary>
		public override short NamespaceId
		{
			get
			{
				return 68;
			}
		}

		/// <summary>
		/// Id exposes the table key, so code working through AccessUIBase identifies a UserLevel by
		/// UserLevel_ID.
		/// </summary>
		public override short Id
		{
			get
			{
				return UserLevel_ID;
			}
		}

		/// <summary>
		/// Loads every UserLevel row into memory first, then keeps only those whose Node is not
		/// null; the filter runs on the loaded list, not in SQL. An empty table yields an empty
		/// collection rather than null.
		/// </summary>
		public static Collection<UserLevel> Enumerate()
		{
			Collection<UserLevel> collection = null;
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				List<UserLevel> queryResults = db.UserLevels.ToList();
				collection = new Collection<UserLevel>(queryResults.Where(ul => ul.Node != null).ToList());
			}
			return collection;
		}

		/// <summary>
		/// Looks up by primary key; when nothing matches, EmptyUserLevel runs a second query in its
		/// own context. The result is null only when neither the requested id nor id 0 exists.
		/// </summary>
		public static UserLevel Read(short userLevelId)
		{
			UserLevel readResult = null;
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				var query = db.UserLevels.FirstOrDefault(ul => ul.UserLevel_ID == userLevelId);

				//
				// If the request for a UserLevel with the supplied id fails, then return 
				// a default user level(userLevelID = 0)
				//
				readResult = query ?? EmptyUserLevel;
			}

			return readResult;
		}

		/// <summary>
		/// Each access opens a new context and queries again for the row with key 0; nothing is
		/// cached, and the property yields null when that row does not exist.
		/// </summary>
		public static UserLevel EmptyUserLevel
		{
			get
			{
				UserLevel readResult = null;
				using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
				{
					var query = db.UserLevels.FirstOrDefault(ul => ul.UserLevel_ID == 0);
					readResult = query;
				}
				return readResult;
			}
		}

	}

	/// <summary>
	/// Entity for dbo.PhotoRecallAdditionalInfo, keyed by the config id plus a table name and a
	/// column name, and linked to its parent PhotoRecallConfig through PhotoRecallConfig_ID.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.PhotoRecallAdditionalInfo")]
	public class PhotoRecallAdditionalInfo : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _PhotoRecallConfig_ID;
		
		private string _TableName;
		
		private string _ColumnName;
		
		/// <summary>
		/// default(EntityRef) starts with no loaded or assigned value, which is what lets
		/// PhotoRecallConfig_ID be set directly on a new object.
		/// </summary>
		private EntityRef<PhotoRecallConfig> _PhotoRecallConfig;

		public PhotoRecallAdditionalInfo()
		{
			this._PhotoRecallConfig = default(EntityRef<PhotoRecallConfig>);
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhotoRecallConfig_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short PhotoRecallConfig_ID
		{
			get
			{
				return this._PhotoRecallConfig_ID;
			}
			set
			{
				if ((this._PhotoRecallConfig_ID != value))
				{
					// Once the parent reference is loaded or assigned, the raw key can no longer
					// be changed on its own, because it would then disagree with the referenced
					// config; setting the PhotoRecallConfig property changes both together.
					if (this._PhotoRecallConfig.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._PhotoRecallConfig_ID = value;
					this.SendPropertyChanged("PhotoRecallConfig_ID");
				}
			}
		}

		/// <summary>
		/// TableName and ColumnName are two of the three primary-key columns; CanBeNull=false marks
		/// them as required.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TableName", DbType="NVarChar(128) NOT NULL", CanBeNull=false, IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._TableName = value;
					this.SendPropertyChanged("TableName");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ColumnName", DbType="NVarChar(128) NOT NULL", CanBeNull=false, IsPrimaryKey=true)]
		public string ColumnName
		{
			get
			{
				return this._ColumnName;
			}
			set
			{
				if ((this._ColumnName != value))
				{
					this.SendPropertyChanging();
					this._ColumnName = value;
					this.SendPropertyChanged("ColumnName");
				}
			}
		}

		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="PhotoRecallConfig_PhotoRecallAdditionalInfo", Storage="_PhotoRecallConfig", ThisKey="PhotoRecallConfig_ID", OtherKey="PhotoRecallConfig_ID", IsForeignKey=true)]
		public PhotoRecallConfig PhotoRecallConfig
		{
			get
			{
				return this._PhotoRecallConfig.Entity;
			}
			set
			{
				PhotoRecallConfig previousValue = this._PhotoRecallConfig.Entity;
				// The second test lets the first assignment through even when old and new are both
				// null, so the reference is recorded as assigned.
				if (((previousValue != value) 
							|| (this._PhotoRecallConfig.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// The reference is cleared before Remove, so if removal from the parent's
						// collection calls back into this setter with null, previousValue is
						// already null and the reference is marked assigned; the test above then
						// fails and the setter does nothing more, instead of removing twice.
						this._PhotoRecallConfig.Entity = null;
						previousValue.PhotoRecallAdditionalInfos.Remove(this);
					}
					this._PhotoRecallConfig.Entity = value;
					if ((value != null))
					{
						// Adding this object to the new parent's collection and copying that
						// parent's key keeps both sides in step. For example, assigning a config
						// whose PhotoRecallConfig_ID is 3 puts this object in that config's
						// PhotoRecallAdditionalInfos and sets this key to 3. The field is written
						// directly because the key setter would now throw.
						value.PhotoRecallAdditionalInfos.Add(this);
						this._PhotoRecallConfig_ID = value.PhotoRecallConfig_ID;
					}
					else
					{
						// Assigning null resets the key to 0.
						this._PhotoRecallConfig_ID = default(short);
					}
					this.SendPropertyChanged("PhotoRecallConfig");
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
	/// Same parent linking as PhotoRecallAdditionalInfo, but the second key column is ACR_ID and
	/// the parent's collection is PhotoRecallHardwareFilters.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.PhotoRecallHardwareFilter")]
	public class PhotoRecallHardwareFilter : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _PhotoRecallConfig_ID;
		
		private short _ACR_ID;
		
		private EntityRef<PhotoRecallConfig> _PhotoRecallConfig;

		public PhotoRecallHardwareFilter()
		{
			this._PhotoRecallConfig = default(EntityRef<PhotoRecallConfig>);
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhotoRecallConfig_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short PhotoRecallConfig_ID
		{
			get
			{
				return this._PhotoRecallConfig_ID;
			}
			set
			{
				if ((this._PhotoRecallConfig_ID != value))
				{
					// The key is fixed once the parent reference is loaded or assigned; changing
					// the parent goes through PhotoRecallConfig.
					if (this._PhotoRecallConfig.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._PhotoRecallConfig_ID = value;
					this.SendPropertyChanged("PhotoRecallConfig_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ACR_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ACR_ID
		{
			get
			{
				return this._ACR_ID;
			}
			set
			{
				if ((this._ACR_ID != value))
				{
					this.SendPropertyChanging();
					this._ACR_ID = value;
					this.SendPropertyChanged("ACR_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="PhotoRecallConfig_PhotoRecallHardwareFilter", Storage="_PhotoRecallConfig", ThisKey="PhotoRecallConfig_ID", OtherKey="PhotoRecallConfig_ID", IsForeignKey=true)]
		public PhotoRecallConfig PhotoRecallConfig
		{
			get
			{
				return this._PhotoRecallConfig.Entity;
			}
			set
			{
				PhotoRecallConfig previousValue = this._PhotoRecallConfig.Entity;
				// The second test records even a first assignment of null as an assigned
				// reference.
				if (((previousValue != value) 
							|| (this._PhotoRecallConfig.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// Cleared before Remove so that a callback into this setter with null
						// finds nothing left to undo.
						this._PhotoRecallConfig.Entity = null;
						previousValue.PhotoRecallHardwareFilters.Remove(this);
					}
					this._PhotoRecallConfig.Entity = value;
					if ((value != null))
					{
						value.PhotoRecallHardwareFilters.Add(this);
						// Written to the field because the key setter would throw now that a
						// reference is assigned; a null parent resets the key to 0 below.
						this._PhotoRecallConfig_ID = value.PhotoRecallConfig_ID;
					}
					else
					{
						this._PhotoRecallConfig_ID = default(short);
					}
					this.SendPropertyChanged("PhotoRecallConfig");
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
	/// Same parent linking again, with TransactionType_ID as the second key column and
	/// PhotoRecallTransTypes as the parent's collection.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.PhotoRecallTransTypes")]
	public class PhotoRecallTransType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _PhotoRecallConfig_ID;
		
		private short _TransactionType_ID;
		
		private EntityRef<PhotoRecallConfig> _PhotoRecallConfig;

		public PhotoRecallTransType()
		{
			this._PhotoRecallConfig = default(EntityRef<PhotoRecallConfig>);
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhotoRecallConfig_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short PhotoRecallConfig_ID
		{
			get
			{
				return this._PhotoRecallConfig_ID;
			}
			set
			{
				if ((this._PhotoRecallConfig_ID != value))
				{
					// Raw key changes are refused once the parent reference is loaded or assigned.
					if (this._PhotoRecallConfig.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._PhotoRecallConfig_ID = value;
					this.SendPropertyChanged("PhotoRecallConfig_ID");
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="PhotoRecallConfig_PhotoRecallTransType", Storage="_PhotoRecallConfig", ThisKey="PhotoRecallConfig_ID", OtherKey="PhotoRecallConfig_ID", IsForeignKey=true)]
		public PhotoRecallConfig PhotoRecallConfig
		{
			get
			{
				return this._PhotoRecallConfig.Entity;
			}
			set
			{
				PhotoRecallConfig previousValue = this._PhotoRecallConfig.Entity;
				if (((previousValue != value) 
							|| (this._PhotoRecallConfig.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// Cleared before Remove so that a reentrant call with null does nothing.
						this._PhotoRecallConfig.Entity = null;
						previousValue.PhotoRecallTransTypes.Remove(this);
					}
					this._PhotoRecallConfig.Entity = value;
					if ((value != null))
					{
						value.PhotoRecallTransTypes.Add(this);
						// Field write bypasses the throwing key setter; a null parent sets the key
						// to 0 instead.
						this._PhotoRecallConfig_ID = value.PhotoRecallConfig_ID;
					}
					else
					{
						this._PhotoRecallConfig_ID = default(short);
					}
					this.SendPropertyChanged("PhotoRecallConfig");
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
	/// Plain entity for dbo.AlarmAckPriorityLevel with a single int key and no associations;
	/// PriorityLevel_ID, AlarmAckPriorityFlags and SoundFile map nullable columns.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckPriorityLevel")]
	public class AlarmAckPriorityLevel : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _AlarmAckPriorityLevel_ID;
		
		private System.Nullable<int> _PriorityLevel_ID;
		
		private System.Nullable<int> _AlarmAckPriorityFlags;
		
		private System.Guid _UserID;
		
		private string _SoundFile;

		public AlarmAckPriorityLevel()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckPriorityLevel_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._AlarmAckPriorityLevel_ID = value;
					this.SendPropertyChanged("AlarmAckPriorityLevel_ID");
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
				// The lifted != on Nullable<int> treats null against null as equal and null
				// against any number as different, so clearing a set value still raises both
				// events.
				if ((this._PriorityLevel_ID != value))
				{
					this.SendPropertyChanging();
					this._PriorityLevel_ID = value;
					this.SendPropertyChanged("PriorityLevel_ID");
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
					this.SendPropertyChanging();
					this._AlarmAckPriorityFlags = value;
					this.SendPropertyChanged("AlarmAckPriorityFlags");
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
					this.SendPropertyChanging();
					this._SoundFile = value;
					this.SendPropertyChanged("SoundFile");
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
	/// Entity for dbo.TransactionColors, keyed by source type, transaction code and transaction
	/// type together, holding the fore and back colors as ARGB integers, with static helpers that
	/// read, upsert and convert them.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionColors")]
	public class TransactionColor : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _SourceType_ID;
		
		private short _Tran_Code;
		
		private short _TransactionType_ID;
		
		private int _TransForeColor;
		
		private int _TransBackColor;

		public TransactionColor()
		{
		}
		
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
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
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
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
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
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}

		/// <summary>
		/// Holds the signed int from Color.ToArgb; for example, opaque white is stored as -1 and
		/// opaque black as -16777216.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransForeColor", DbType="Int NOT NULL")]
		public int TransForeColor
		{
			get
			{
				return this._TransForeColor;
			}
			set
			{
				if ((this._TransForeColor != value))
				{
					this.SendPropertyChanging();
					this._TransForeColor = value;
					this.SendPropertyChanged("TransForeColor");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransBackColor", DbType="Int NOT NULL")]
		public int TransBackColor
		{
			get
			{
				return this._TransBackColor;
			}
			set
			{
				if ((this._TransBackColor != value))
				{
					this.SendPropertyChanging();
					this._TransBackColor = value;
					this.SendPropertyChanged("TransBackColor");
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

		/// <summary>
		/// Converts both colors with ToArgb and passes them to the int overload; the back color
		/// comes before the fore color in both signatures.
		/// </summary>
		public static void SetColor(TelmeVan.Cache.TransactionCode transactionCode, Color backColor, Color foreColor)
		{
			SetColor(transactionCode, backColor.ToArgb(), foreColor.ToArgb());
		}

		/// <summary>
		/// Returned by GetForeColor and GetBackColor when no stored row is passed in.
		/// </summary>
		private static Color DefaultBackColor = Color.White;
		private static Color DefaultForeColor = Color.Black;

		/// <summary>
		/// Updates the existing row for the code or inserts a new one, then submits. The lookup
		/// uses the overload that takes this context, so the found row is tracked by the same
		/// context whose SubmitChanges writes the new colors.
		/// </summary>
		public static void SetColor(TelmeVan.Cache.TransactionCode transactionCode, int backColor, int foreColor)
		{
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				TransactionColor item = Load(transactionCode, db);
				if (item != null)
				{
					item.TransBackColor = backColor;
					item.TransForeColor = foreColor;
				}
				else
				{
					// A new row copies all three key parts from the transaction code, so a later
					// Load with the same code finds it.
					item = new TransactionColor
					{
						SourceType_ID = transactionCode.SourceType_ID,
						Tran_Code = transactionCode.Tran_Code,
						TransactionType_ID = transactionCode.TransactionType_ID,
						TransForeColor = foreColor,
						TransBackColor = backColor
					};

					db.TransactionColors.InsertOnSubmit(item);
				}
				db.SubmitChanges();
			}
		}

		/// <summary>
		/// Runs a full Load in its own context and reports only whether a row came back.
		/// </summary>
		public static bool Exists(TelmeVan.Cache.TransactionCode transactionCode)
		{
			TransactionColor item = Load(transactionCode);
			return (item != null);
		}

		/// <summary>
		/// Matches on all three key parts and returns null when no row fits; the context is
		/// disposed before the row is returned.
		/// </summary>
		public static TransactionColor Load(TelmeVan.Cache.TransactionCode transactionCode)
		{
			TransactionColor result = null;
			using (var db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				var items = from c in db.TransactionColors
							where (c.SourceType_ID == transactionCode.SourceType_ID) &&
									(c.TransactionType_ID == transactionCode.TransactionType_ID) &&
										(c.Tran_Code == transactionCode.Tran_Code)
							select c;

				result = items.FirstOrDefault();
			}

			return result;
		}

		/// <summary>
		/// Same query run against the caller's context, which the caller owns and disposes; a row
		/// found here stays tracked by that context.
		/// </summary>
		public static TransactionColor Load(TelmeVan.Cache.TransactionCode transactionCode, PremisysDataContext db)
		{
			TransactionColor result = null;
			var items = from c in db.TransactionColors
						where (c.SourceType_ID == transactionCode.SourceType_ID) &&
								(c.TransactionType_ID == transactionCode.TransactionType_ID) &&
									(c.Tran_Code == transactionCode.Tran_Code)
						select c;

			result = items.FirstOrDefault();

			return result;
		}

		/// <summary>
		/// A null item yields the default black; otherwise FromArgb rebuilds the color including
		/// alpha, so a stored -1 becomes opaque white.
		/// </summary>
		public static Color GetForeColor(TelmeVan.Premisys.TransactionColor colorItem)
		{
			Color result = DefaultForeColor;
			if (colorItem != null)
			{
				result = Color.FromArgb(colorItem.TransForeColor);
			}
			return result;
		}

		/// <summary>
		/// A null item yields the default white, so Load's result can be passed in without a check.
		/// </summary>
		public static Color GetBackColor(TelmeVan.Premisys.TransactionColor colorItem)
		{
			Color result = DefaultBackColor;
			if (colorItem != null)
			{
				result = Color.FromArgb(colorItem.TransBackColor);
			}
			return result;
		}
	}

	
	/// <summary>
	/// Entity for dbo.TransactionCodeDescription, keyed by description id plus culture, holding a
	/// built-in Description and an editable UserDescription for each culture.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionCodeDescription")]
	public class TransactionCodeDescription : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _TransactionCodeDescription_ID;
		
		private string _Description;
		
		private string _UserDescription;

		/// <summary>
		/// Every lookup below compares this column with the current UI culture's AdjustedLCID.
		/// </summary>
		private short _Culture;

		public TransactionCodeDescription()
		{
		}
		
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
					this.SendPropertyChanging();
					this._TransactionCodeDescription_ID = value;
					this.SendPropertyChanged("TransactionCodeDescription_ID");
				}
			}
		}

		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(250)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserDescription", DbType="NVarChar(250)")]
		public string UserDescription
		{
			get
			{
				return this._UserDescription;
			}
			set
			{
				if ((this._UserDescription != value))
				{
					this.SendPropertyChanging();
					this._UserDescription = value;
					this.SendPropertyChanged("UserDescription");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Culture", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Culture
		{
			get
			{
				return this._Culture;
			}
			set
			{
				if ((this._Culture != value))
				{
					this.SendPropertyChanging();
					this._Culture = value;
					this.SendPropertyChanged("Culture");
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

		/// <summary>
		/// Re-reads the row in a new context using only the given entity's id and the current UI
		/// culture, so edits made on the passed object itself are not saved. A null or empty
		/// description resets UserDescription to the row's Description; when no row matches,
		/// SubmitChanges runs with nothing to write.
		/// </summary>
		public static void SetUserDescription(TransactionCodeDescription transactionCodeDescription, string description)
		{
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				TransactionCodeDescription item = db.TransactionCodeDescriptions.
					FirstOrDefault(d => (d.TransactionCodeDescription_ID == transactionCodeDescription.TransactionCodeDescription_ID) &&
										(d.Culture == System.Threading.Thread.CurrentThread.CurrentUICulture.AdjustedLCID()));
				if (item != null)
				{
					item.UserDescription = (String.IsNullOrEmpty(description) ? item.Description : description);
				}
				db.SubmitChanges();
			}
		}

	   /// <summary>
	   /// Same update, keyed by the transaction code's TransactionCodeDescription_ID, with lookup
	   /// and write sharing one context so the change is tracked and submitted.
	   /// </summary>
	   public static void SetUserDescription(TelmeVan.Cache.TransactionCode transactionCode, string description)
		{
			using (PremisysDataContext db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				TransactionCodeDescription item = db.TransactionCodeDescriptions.
					Where(d => transactionCode.TransactionCodeDescription_ID == d.TransactionCodeDescription_ID &&
										d.Culture == System.Threading.Thread.CurrentThread.CurrentUICulture.AdjustedLCID()).FirstOrDefault();
				if (item != null)
				{
					item.UserDescription = (String.IsNullOrEmpty(description) ? item.Description : description);
				}
				db.SubmitChanges();
			}
		}

		/// <summary>
		/// Returns the row for the code in the current UI culture, or null when that culture has
		/// none; no other culture is tried.
		/// </summary>
		public static TransactionCodeDescription Load(TelmeVan.Cache.TransactionCode transactionCode)
		{
			TransactionCodeDescription result = null;
			using (var db = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
			{
				result = db.TransactionCodeDescriptions.
						FirstOrDefault(d => (d.TransactionCodeDescription_ID == transactionCode.TransactionCodeDescription_ID) &&
							(d.Culture == System.Threading.Thread.CurrentThread.CurrentUICulture.AdjustedLCID()));
			}

			return result;
		}
	}
}
