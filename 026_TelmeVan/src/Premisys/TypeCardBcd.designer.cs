namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeCardBcd")]
	public class TypeCardBcd : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _Digit_Count;
		
		private System.Data.Linq.Binary _Bcd_Array;

		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeCardBcd()
		{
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Digit_Count", DbType="SmallInt")]
		public System.Nullable<short> Digit_Count
		{
			get
			{
				return this._Digit_Count;
			}
			set
			{
				if ((this._Digit_Count != value))
				{
					this.SendPropertyChanging();
					this._Digit_Count = value;
					this.SendPropertyChanged("Digit_Count");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Bcd_Array", DbType="Binary(400)", UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary Bcd_Array
		{
			get
			{
				return this._Bcd_Array;
			}
			set
			{
				if ((this._Bcd_Array != value))
				{
					this.SendPropertyChanging();
					this._Bcd_Array = value;
					this.SendPropertyChanged("Bcd_Array");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardBcd", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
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
						previousValue.TypeCardBcd = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeCardBcd = this;
						this._Transaction_ID = value.Transaction_ID;
					}
					else
					{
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
#pragma warning restore 1591
