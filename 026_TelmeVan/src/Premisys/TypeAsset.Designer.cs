namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeAsset")]
	public class TypeAsset : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private long _Transaction_ID;

		private string _Asset_ID;

		private System.Nullable<short> _Cardholder_tran_type;

		private System.Nullable<short> _Cardholder_tran_code;

		private System.Nullable<long> _CardHolder_ID;

		private EntityRef<TransactionHeader> _TransactionHeader;

		public TypeAsset()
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Asset_ID", DbType = "NChar(16)")]
		public string Asset_ID
		{
			get
			{
				return this._Asset_ID;
			}
			set
			{
				if ((this._Asset_ID != value))
				{
					this.SendPropertyChanging();
					this._Asset_ID = value;
					this.SendPropertyChanged("Asset_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Cardholder_tran_type", DbType = "SmallInt")]
		public System.Nullable<short> Cardholder_tran_type
		{
			get
			{
				return this._Cardholder_tran_type;
			}
			set
			{
				if ((this._Cardholder_tran_type != value))
				{
					this.SendPropertyChanging();
					this._Cardholder_tran_type = value;
					this.SendPropertyChanged("Cardholder_tran_type");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Cardholder_tran_code", DbType = "SmallInt")]
		public System.Nullable<short> Cardholder_tran_code
		{
			get
			{
				return this._Cardholder_tran_code;
			}
			set
			{
				if ((this._Cardholder_tran_code != value))
				{
					this.SendPropertyChanging();
					this._Cardholder_tran_code = value;
					this.SendPropertyChanged("Cardholder_tran_code");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt")]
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

		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeAsset", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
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
						previousValue.TypeAsset = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeAsset = this;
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
