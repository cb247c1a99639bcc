/*
 * Holds one row of dbo.TypeREX for LINQ to SQL: a nullable Rex_Number plus Transaction_ID, which
 * is both this row's primary key and its foreign key to TransactionHeader, so a header can own at
 * most one such row. The key may be set directly only while the TransactionHeader reference is
 * still unloaded and unassigned. After that, only the reference setter moves the key, and it keeps
 * both ends of the link in step. Setters raise PropertyChanging before and PropertyChanged after a
 * real change, which lets a DataContext track edits.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	using System.ComponentModel;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeREX")]
	public class TypeREX : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private short? _Rex_Number;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeREX()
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
					// With the header known, a bare key change would leave the reference pointing
					// at a different row, so it throws; reassign TransactionHeader instead.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rex_Number", DbType="SmallInt")]
		public short? Rex_Number
		{
			get
			{
				return this._Rex_Number;
			}
			set
			{
				if ((this._Rex_Number != value))
				{
					this.SendPropertyChanging();
					this._Rex_Number = value;
					this.SendPropertyChanged("Rex_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeREX", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				// The second test lets the first assignment through even when old and new are both
				// null, so the reference becomes assigned and the key is reset to match.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TransactionHeader.Entity = null;
						previousValue.TypeREX = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						value.TypeREX = this;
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
