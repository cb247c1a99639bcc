#pragma warning disable 1591

namespace TelmeVan.Cardholders
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Automobiles")]
	public class Automobile : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _Auto_ID;
		
		private long _CardHolder_ID;
		
		private string _Auto_Name;
		
		private EntityRef<Cardholder> _Cardholder;
		
		public Automobile()
		{
			this._Cardholder = default(EntityRef<Cardholder>);
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Auto_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int Auto_ID
		{
			get
			{
				return this._Auto_ID;
			}
			set
			{
				if ((this._Auto_ID != value))
				{
					this.SendPropertyChanging();
					this._Auto_ID = value;
					this.SendPropertyChanged("Auto_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt NOT NULL")]
		public long CardHolder_ID
		{
			get
			{
				return this._CardHolder_ID;
			}
			set
			{
				if ((this._CardHolder_ID != value))
				{
					if (this._Cardholder.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._CardHolder_ID = value;
					this.SendPropertyChanged("CardHolder_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Auto_Name", DbType="NVarChar(255)")]
		public string Auto_Name
		{
			get
			{
				return this._Auto_Name;
			}
			set
			{
				if ((this._Auto_Name != value))
				{
					this.SendPropertyChanging();
					this._Auto_Name = value;
					this.SendPropertyChanged("Auto_Name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Cardholder_Automobile", Storage="_Cardholder", ThisKey="CardHolder_ID", OtherKey="CardHolder_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public Cardholder Cardholder
		{
			get
			{
				return this._Cardholder.Entity;
			}
			set
			{
				Cardholder previousValue = this._Cardholder.Entity;
				if (((previousValue != value) 
							|| (this._Cardholder.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._Cardholder.Entity = null;
						previousValue.Automobiles.Remove(this);
					}
					this._Cardholder.Entity = value;
					if ((value != null))
					{
						value.Automobiles.Add(this);
						this._CardHolder_ID = value.CardHolder_ID;
					}
					else
					{
						this._CardHolder_ID = default(long);
					}
					this.SendPropertyChanged("Cardholder");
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
namespace TelmeVan.Cardholders
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.States")]
	public class State : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _State_ID;
		
		private string _State_Name;
		
		private string _State_Desc;
		
		private EntitySet<CardholderKey> _CardholderKeys;
		
		public State()
		{
			this._CardholderKeys = new EntitySet<CardholderKey>(new Action<CardholderKey>(this.attach_CardholderKeys), new Action<CardholderKey>(this.detach_CardholderKeys));
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_State_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int State_ID
		{
			get
			{
				return this._State_ID;
			}
			set
			{
				if ((this._State_ID != value))
				{
					this.SendPropertyChanging();
					this._State_ID = value;
					this.SendPropertyChanged("State_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_State_Name", DbType="NVarChar(50)")]
		public string State_Name
		{
			get
			{
				return this._State_Name;
			}
			set
			{
				if ((this._State_Name != value))
				{
					this.SendPropertyChanging();
					this._State_Name = value;
					this.SendPropertyChanged("State_Name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_State_Desc", DbType="NVarChar(100)")]
		public string State_Desc
		{
			get
			{
				return this._State_Desc;
			}
			set
			{
				if ((this._State_Desc != value))
				{
					this.SendPropertyChanging();
					this._State_Desc = value;
					this.SendPropertyChanged("State_Desc");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="State_CardholderKey", Storage="_CardholderKeys", ThisKey="State_ID", OtherKey="State_ID")]
		public EntitySet<CardholderKey> CardholderKeys
		{
			get
			{
				return this._CardholderKeys;
			}
			set
			{
				this._CardholderKeys.Assign(value);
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
		
		private void attach_CardholderKeys(CardholderKey entity)
		{
			this.SendPropertyChanging();
			entity.State = this;
		}
		
		private void detach_CardholderKeys(CardholderKey entity)
		{
			this.SendPropertyChanging();
			entity.State = null;
		}
	}
}
#pragma warning restore 1591
