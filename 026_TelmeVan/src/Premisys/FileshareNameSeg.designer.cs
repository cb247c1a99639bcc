#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.FileshareNameSeg")]
	public class FileshareNameSeg : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _Name_Seq;
		
		private bool _IsSeparator;
		
		private int _Name_ID;
		
		private int _FileshareName_ID;

		public FileshareNameSeg()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name_Seq", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Name_Seq
		{
			get
			{
				return this._Name_Seq;
			}
			set
			{
				if ((this._Name_Seq != value))
				{
					this.SendPropertyChanging();
					this._Name_Seq = value;
					this.SendPropertyChanged("Name_Seq");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsSeparator", DbType="Bit NOT NULL")]
		public bool IsSeparator
		{
			get
			{
				return this._IsSeparator;
			}
			set
			{
				if ((this._IsSeparator != value))
				{
					this.SendPropertyChanging();
					this._IsSeparator = value;
					this.SendPropertyChanged("IsSeparator");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name_ID", DbType="Int NOT NULL")]
		public int Name_ID
		{
			get
			{
				return this._Name_ID;
			}
			set
			{
				if ((this._Name_ID != value))
				{
					this.SendPropertyChanging();
					this._Name_ID = value;
					this.SendPropertyChanged("Name_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileshareName_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int FileshareName_ID
		{
			get
			{
				return this._FileshareName_ID;
			}
			set
			{
				if ((this._FileshareName_ID != value))
				{
					this.SendPropertyChanging();
					this._FileshareName_ID = value;
					this.SendPropertyChanged("FileshareName_ID");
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
