#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.FileshareName")]
	public class FileshareName : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _FileshareName_ID;
		
		private int _Extension_ID;

		public FileshareName()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileshareName_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Extension_ID", DbType="Int NOT NULL")]
		public int Extension_ID
		{
			get
			{
				return this._Extension_ID;
			}
			set
			{
				if ((this._Extension_ID != value))
				{
					this.SendPropertyChanging();
					this._Extension_ID = value;
					this.SendPropertyChanged("Extension_ID");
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
