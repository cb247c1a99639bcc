/*
 * Holds one row of dbo.TypeSioDiag for LINQ to SQL: a nullable LengthofMessage, a CharBuffer
 * string, and Transaction_ID, which is both primary key and foreign key to TransactionHeader. The
 * key can be set directly only until the header reference is loaded or assigned. After that, the
 * TransactionHeader setter moves the key and points the header's TypeSioDiag back at this object,
 * and all setters report real changes through PropertyChanging and PropertyChanged.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	using System.ComponentModel;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeSioDiag")]
	public class TypeSioDiag : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private short? _LengthofMessage;
		
		private string _CharBuffer;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeSioDiag()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LengthofMessage", DbType="SmallInt")]
		public short? LengthofMessage
		{
			get
			{
				return this._LengthofMessage;
			}
			set
			{
				if ((this._LengthofMessage != value))
				{
					this.SendPropertyChanging();
					this._LengthofMessage = value;
					this.SendPropertyChanged("LengthofMessage");
				}
			}
		}
		
		/// <summary>
		/// String != compares contents, so assigning an equal string raises no events; nothing here
		/// relates LengthofMessage to this string's length or to the 100-character column width.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CharBuffer", DbType="NVarChar(100)")]
		public string CharBuffer
		{
			get
			{
				return this._CharBuffer;
			}
			set
			{
				if ((this._CharBuffer != value))
				{
					this.SendPropertyChanging();
					this._CharBuffer = value;
					this.SendPropertyChanged("CharBuffer");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSioDiag", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader
		{
			get
			{
				return this._TransactionHeader.Entity;
			}
			set
			{
				// Reading Entity goes through EntityRef, which can fetch the header from the
				// database on first access when deferred loading is set up.
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TransactionHeader.Entity = null;
						previousValue.TypeSioDiag = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null))
					{
						// Example: assigning a header whose key is 42 makes that header's
						// TypeSioDiag this object and sets this row's key to 42; assigning null
						// afterwards sets the key to 0.
						value.TypeSioDiag = this;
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
