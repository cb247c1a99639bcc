#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Icon_State")]
	public class Icon_State : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _Icon_ID;
		
		private short _Display_State_ID;
		
		private short _SubType_ID;
		
		private short _NameSpace_ID;

		public Icon_State()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
		public short Icon_ID
		{
			get
			{
				return this._Icon_ID;
			}
			set
			{
				if ((this._Icon_ID != value))
				{
					this.SendPropertyChanging();
					this._Icon_ID = value;
					this.SendPropertyChanged("Icon_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
					this.SendPropertyChanging();
					this._Display_State_ID = value;
					this.SendPropertyChanged("Display_State_ID");
				}
			}
		}
		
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
					this.SendPropertyChanging();
					this._SubType_ID = value;
					this.SendPropertyChanged("SubType_ID");
				}
			}
		}
		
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
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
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
