#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.FileshareNameMap")]
	public class FileshareNameMap : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _FileshareNameMap_ID;
		
		private int _Fileshare_ID;
		
		private int _FileshareName_ID;

		public FileshareNameMap()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileshareNameMap_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int FileshareNameMap_ID
		{
			get
			{
				return this._FileshareNameMap_ID;
			}
			set
			{
				if ((this._FileshareNameMap_ID != value))
				{
					this.SendPropertyChanging();
					this._FileshareNameMap_ID = value;
					this.SendPropertyChanged("FileshareNameMap_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Fileshare_ID", DbType="Int NOT NULL")]
		public int Fileshare_ID
		{
			get
			{
				return this._Fileshare_ID;
			}
			set
			{
				if ((this._Fileshare_ID != value))
				{
					this.SendPropertyChanging();
					this._Fileshare_ID = value;
					this.SendPropertyChanged("Fileshare_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileshareName_ID", DbType="Int NOT NULL")]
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
