/*
 * Maps a row of the dbo.TypeCardFull table for LINQ to SQL. Beside the key, the row holds optional
 * format, facility, issue, floor and card numbers. The row is tied one-to-one to a
 * TransactionHeader through Transaction_ID. The header setter keeps both ends consistent: it
 * detaches the old header, attaches the new one and copies that header's ID into the key. A key
 * change is refused once any header has been loaded or assigned.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeCardFull")]
	public class TypeCardFull : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		/// <summary>
		/// Every column except the key is nullable. The setters compare with lifted !=, so null to
		/// null is no change, while null to 0 counts as a change and raises both events.
		/// </summary>
		private System.Nullable<short> _Format_Number;
		
		private System.Nullable<int> _Facility_Code;
		
		private System.Nullable<int> _Issue_Code;
		
		private System.Nullable<short> _Floor_Number;
		
		private System.Nullable<long> _Card_Number;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeCardFull()
		{
			// default leaves the reference with no loaded or assigned entity.
			// HasLoadedOrAssignedValue therefore stays false until a header is fetched or set,
			// which is what allows Transaction_ID to be written.
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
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
					// The key must follow the attached header, so changing it here would split the
					// pair; LINQ to SQL's exception stops the write before any event is raised.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Format_Number", DbType="SmallInt")]
		public System.Nullable<short> Format_Number
		{
			get
			{
				return this._Format_Number;
			}
			set
			{
				if ((this._Format_Number != value))
				{
					this.SendPropertyChanging();
					this._Format_Number = value;
					this.SendPropertyChanged("Format_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Facility_Code", DbType="Int")]
		public System.Nullable<int> Facility_Code
		{
			get
			{
				return this._Facility_Code;
			}
			set
			{
				if ((this._Facility_Code != value))
				{
					this.SendPropertyChanging();
					this._Facility_Code = value;
					this.SendPropertyChanged("Facility_Code");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Issue_Code", DbType="Int")]
		public System.Nullable<int> Issue_Code
		{
			get
			{
				return this._Issue_Code;
			}
			set
			{
				if ((this._Issue_Code != value))
				{
					this.SendPropertyChanging();
					this._Issue_Code = value;
					this.SendPropertyChanged("Issue_Code");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Floor_Number", DbType="SmallInt")]
		public System.Nullable<short> Floor_Number
		{
			get
			{
				return this._Floor_Number;
			}
			set
			{
				if ((this._Floor_Number != value))
				{
					this.SendPropertyChanging();
					this._Floor_Number = value;
					this.SendPropertyChanged("Floor_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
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
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardFull", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				// The body runs when the header actually changes, or when nothing has been loaded
				// or assigned yet. Reassigning the same already-attached header is a no-op.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// The local reference is cleared before the old header is told to let go.
						// If that header calls back into this setter with null, previousValue is
						// then null and the reference counts as assigned, so the guard stops the
						// repeat.
						this._TransactionHeader.Entity = null;
						previousValue.TypeCardFull = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeCardFull = this;
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
						// With no header attached, the key falls back to 0 rather than keeping the
						// old header's ID.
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

}
