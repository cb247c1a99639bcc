namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeArea")]
	public class TypeArea : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _AreaStatusFlag;
		
		private System.Nullable<int> _OccupancyCount;
		
		private System.Nullable<int> _OccupancyCountSpecial;
		
		private System.Nullable<short> _PriorStatusFlag;

		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeArea()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AreaStatusFlag", DbType="SmallInt")]
		public System.Nullable<short> AreaStatusFlag
		{
			get
			{
				return this._AreaStatusFlag;
			}
			set
			{
				if ((this._AreaStatusFlag != value))
				{
					this.SendPropertyChanging();
					this._AreaStatusFlag = value;
					this.SendPropertyChanged("AreaStatusFlag");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OccupancyCount", DbType="Int")]
		public System.Nullable<int> OccupancyCount
		{
			get
			{
				return this._OccupancyCount;
			}
			set
			{
				if ((this._OccupancyCount != value))
				{
					this.SendPropertyChanging();
					this._OccupancyCount = value;
					this.SendPropertyChanged("OccupancyCount");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OccupancyCountSpecial", DbType="Int")]
		public System.Nullable<int> OccupancyCountSpecial
		{
			get
			{
				return this._OccupancyCountSpecial;
			}
			set
			{
				if ((this._OccupancyCountSpecial != value))
				{
					this.SendPropertyChanging();
					this._OccupancyCountSpecial = value;
					this.SendPropertyChanged("OccupancyCountSpecial");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PriorStatusFlag", DbType="SmallInt")]
		public System.Nullable<short> PriorStatusFlag
		{
			get
			{
				return this._PriorStatusFlag;
			}
			set
			{
				if ((this._PriorStatusFlag != value))
				{
					this.SendPropertyChanging();
					this._PriorStatusFlag = value;
					this.SendPropertyChanged("PriorStatusFlag");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeArea", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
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
						previousValue.TypeArea = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeArea = this;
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
