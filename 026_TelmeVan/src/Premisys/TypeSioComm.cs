/*
 * Holds one row of dbo.TypeSioComm for LINQ to SQL: fifteen nullable numeric columns and
 * Transaction_ID, the primary key that doubles as the foreign key to TransactionHeader. Each
 * column property writes its backing field only on a real change, wrapped by SendPropertyChanging
 * and SendPropertyChanged so a DataContext can record the original value and then the new one.
 * Transaction_ID can be set directly only until the TransactionHeader reference has been loaded or
 * assigned. From then on the reference setter owns the key and keeps the header's TypeSioComm
 * pointing back here.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	using System.ComponentModel;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeSioComm")]
	public class TypeSioComm : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// One shared instance with an empty name serves every PropertyChanging call, so the event
		/// says that something is about to change but not which property.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// Nullable fields let a database NULL round-trip as null rather than as 0.
		/// </summary>
		private short? _Comm_Sts;

		private long _Transaction_ID;

		private short? _Revision;

		/// <summary>
		/// The only column typed int, matching its Int column; the others are short to match
		/// SmallInt.
		/// </summary>
		private int? _Ser_Num;

		private short? _Model;

		private short? _ExtendedInfoValid;

		private short? _HardwareID;

		private short? _HardwareRevision;

		private short? _ProductID;

		private short? _ProductVersion;

		private short? _FirmwareBoot;

		private short? _FirmwareLoader;

		private short? _FirmwareAppCode;

		private short? _OEMCode;
		
		private short? _EncConfig;
		
		private short? _EncKeyStatus;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeSioComm()
		{
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Comm_Sts", DbType="SmallInt")]
		public short? Comm_Sts
		{
			get
			{
				return this._Comm_Sts;
			}
			set
			{
				// Lifted != treats null and null as equal but null and 0 as different, so moving
				// from null to 0 raises both events while reassigning null raises none.
				if ((this._Comm_Sts != value))
				{
					this.SendPropertyChanging();
					this._Comm_Sts = value;
					this.SendPropertyChanged("Comm_Sts");
				}
			}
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
					// This check keeps the key and the loaded header from disagreeing; once that
					// reference is set, the key changes through the TransactionHeader setter.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Revision", DbType="SmallInt")]
		public short? Revision
		{
			get
			{
				return this._Revision;
			}
			set
			{
				if ((this._Revision != value))
				{
					this.SendPropertyChanging();
					this._Revision = value;
					this.SendPropertyChanged("Revision");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Ser_Num", DbType="Int")]
		public int? Ser_Num
		{
			get
			{
				return this._Ser_Num;
			}
			set
			{
				if ((this._Ser_Num != value))
				{
					this.SendPropertyChanging();
					this._Ser_Num = value;
					this.SendPropertyChanged("Ser_Num");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Model", DbType="SmallInt")]
		public short? Model
		{
			get
			{
				return this._Model;
			}
			set
			{
				if ((this._Model != value))
				{
					this.SendPropertyChanging();
					this._Model = value;
					this.SendPropertyChanged("Model");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtendedInfoValid", DbType="SmallInt")]
		public short? ExtendedInfoValid
		{
			get
			{
				return this._ExtendedInfoValid;
			}
			set
			{
				if ((this._ExtendedInfoValid != value))
				{
					this.SendPropertyChanging();
					this._ExtendedInfoValid = value;
					this.SendPropertyChanged("ExtendedInfoValid");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_HardwareID", DbType="SmallInt")]
		public short? HardwareID
		{
			get
			{
				return this._HardwareID;
			}
			set
			{
				if ((this._HardwareID != value))
				{
					this.SendPropertyChanging();
					this._HardwareID = value;
					this.SendPropertyChanged("HardwareID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_HardwareRevision", DbType="SmallInt")]
		public short? HardwareRevision
		{
			get
			{
				return this._HardwareRevision;
			}
			set
			{
				if ((this._HardwareRevision != value))
				{
					this.SendPropertyChanging();
					this._HardwareRevision = value;
					this.SendPropertyChanged("HardwareRevision");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ProductID", DbType="SmallInt")]
		public short? ProductID
		{
			get
			{
				return this._ProductID;
			}
			set
			{
				if ((this._ProductID != value))
				{
					this.SendPropertyChanging();
					this._ProductID = value;
					this.SendPropertyChanged("ProductID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ProductVersion", DbType="SmallInt")]
		public short? ProductVersion
		{
			get
			{
				return this._ProductVersion;
			}
			set
			{
				if ((this._ProductVersion != value))
				{
					this.SendPropertyChanging();
					this._ProductVersion = value;
					this.SendPropertyChanged("ProductVersion");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FirmwareBoot", DbType="SmallInt")]
		public short? FirmwareBoot
		{
			get
			{
				return this._FirmwareBoot;
			}
			set
			{
				if ((this._FirmwareBoot != value))
				{
					this.SendPropertyChanging();
					this._FirmwareBoot = value;
					this.SendPropertyChanged("FirmwareBoot");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FirmwareLoader", DbType="SmallInt")]
		public short? FirmwareLoader
		{
			get
			{
				return this._FirmwareLoader;
			}
			set
			{
				if ((this._FirmwareLoader != value))
				{
					this.SendPropertyChanging();
					this._FirmwareLoader = value;
					this.SendPropertyChanged("FirmwareLoader");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FirmwareAppCode", DbType="SmallInt")]
		public short? FirmwareAppCode
		{
			get
			{
				return this._FirmwareAppCode;
			}
			set
			{
				if ((this._FirmwareAppCode != value))
				{
					this.SendPropertyChanging();
					this._FirmwareAppCode = value;
					this.SendPropertyChanged("FirmwareAppCode");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OEMCode", DbType="SmallInt")]
		public short? OEMCode
		{
			get
			{
				return this._OEMCode;
			}
			set
			{
				if ((this._OEMCode != value))
				{
					this.SendPropertyChanging();
					this._OEMCode = value;
					this.SendPropertyChanged("OEMCode");
				}
			}
		}
		
		/// <summary>
		/// SQL type names ignore case, so smallint here is the same type as SmallInt above.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EncConfig", DbType="smallint")]
		public short? EncConfig
		{
			get
			{
				return this._EncConfig;
			}
			set
			{
				if ((this._EncConfig != value))
				{
					this.SendPropertyChanging();
					this._EncConfig = value;
					this.SendPropertyChanged("EncConfig");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EncKeyStatus", DbType="smallint")]
		public short? EncKeyStatus
		{
			get
			{
				return this._EncKeyStatus;
			}
			set
			{
				if ((this._EncKeyStatus != value))
				{
					this.SendPropertyChanging();
					this._EncKeyStatus = value;
					this.SendPropertyChanged("EncKeyStatus");
				}
			}
		}
		
		/// <summary>
		/// With DeleteOnNull, setting TransactionHeader to null marks this row for deletion when
		/// changes are submitted, rather than leaving it with no header.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSioComm", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				// The header is compared by reference; the HasLoadedOrAssignedValue test still
				// lets a first assignment of the same or a null value through, fixing the key.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// This side is cleared before the old header is told, so if that header's
						// setter calls back here it finds null replacing null on an assigned
						// reference and stops.
						this._TransactionHeader.Entity = null;
						previousValue.TypeSioComm = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeSioComm = this;
						// The key is written to the field, not through Transaction_ID, which would
						// throw now that the reference is assigned; no separate Transaction_ID
						// change event is raised.
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
						// Detaching resets the key to 0 along with the reference, so the two stay
						// consistent even with no header.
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
			// With no subscribers the event field is null, so the check avoids a
			// NullReferenceException.
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				// Unlike the changing event, each change builds fresh args carrying the property
				// name.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
