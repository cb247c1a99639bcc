#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ICVT_Range")]
	public class ICVT_Range : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _ICVT_ID;
		
		private short _Range_ID;
		
		private System.Nullable<short> _Priority;
		
		private short _StatusCode_ID;
		
		private System.Nullable<short> _Resistance_Code_1;
		
		private System.Nullable<short> _Resistance_Code_2;

		public ICVT_Range()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ICVT_ID", DbType="SmallInt NOT NULL")]
		public short ICVT_ID
		{
			get
			{
				return this._ICVT_ID;
			}
			set
			{
				if ((this._ICVT_ID != value))
				{
					this.SendPropertyChanging();
					this._ICVT_ID = value;
					this.SendPropertyChanged("ICVT_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Range_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Range_ID
		{
			get
			{
				return this._Range_ID;
			}
			set
			{
				if ((this._Range_ID != value))
				{
					this.SendPropertyChanging();
					this._Range_ID = value;
					this.SendPropertyChanged("Range_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Priority", DbType="SmallInt")]
		public System.Nullable<short> Priority
		{
			get
			{
				return this._Priority;
			}
			set
			{
				if ((this._Priority != value))
				{
					this.SendPropertyChanging();
					this._Priority = value;
					this.SendPropertyChanged("Priority");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StatusCode_ID", DbType="SmallInt NOT NULL")]
		public short StatusCode_ID
		{
			get
			{
				return this._StatusCode_ID;
			}
			set
			{
				if ((this._StatusCode_ID != value))
				{
					this.SendPropertyChanging();
					this._StatusCode_ID = value;
					this.SendPropertyChanged("StatusCode_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Resistance_Code_1", DbType="SmallInt")]
		public System.Nullable<short> Resistance_Code_1
		{
			get
			{
				return this._Resistance_Code_1;
			}
			set
			{
				if ((this._Resistance_Code_1 != value))
				{
					this.SendPropertyChanging();
					this._Resistance_Code_1 = value;
					this.SendPropertyChanged("Resistance_Code_1");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Resistance_Code_2", DbType="SmallInt")]
		public System.Nullable<short> Resistance_Code_2
		{
			get
			{
				return this._Resistance_Code_2;
			}
			set
			{
				if ((this._Resistance_Code_2 != value))
				{
					this.SendPropertyChanging();
					this._Resistance_Code_2 = value;
					this.SendPropertyChanged("Resistance_Code_2");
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
