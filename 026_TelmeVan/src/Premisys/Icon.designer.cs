#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Icon")]
	public class Icon : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _Icon_ID;
		
		private System.Data.Linq.Binary _IconImage;
		
		private string _FileName;
		
		private string _FullPath;
		
		private System.Data.Linq.Binary _Thumbnail;
		
		private System.Nullable<bool> _DBStore;

		public Icon()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IconImage", DbType="Image", UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary IconImage
		{
			get
			{
				return this._IconImage;
			}
			set
			{
				if ((this._IconImage != value))
				{
					this.SendPropertyChanging();
					this._IconImage = value;
					this.SendPropertyChanged("IconImage");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileName", DbType="NVarChar(255)")]
		public string FileName
		{
			get
			{
				return this._FileName;
			}
			set
			{
				if ((this._FileName != value))
				{
					this.SendPropertyChanging();
					this._FileName = value;
					this.SendPropertyChanged("FileName");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FullPath", DbType="NVarChar(255)")]
		public string FullPath
		{
			get
			{
				return this._FullPath;
			}
			set
			{
				if ((this._FullPath != value))
				{
					this.SendPropertyChanging();
					this._FullPath = value;
					this.SendPropertyChanged("FullPath");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Thumbnail", DbType="Image", UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary Thumbnail
		{
			get
			{
				return this._Thumbnail;
			}
			set
			{
				if ((this._Thumbnail != value))
				{
					this.SendPropertyChanging();
					this._Thumbnail = value;
					this.SendPropertyChanged("Thumbnail");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBStore", DbType="Bit")]
		public System.Nullable<bool> DBStore
		{
			get
			{
				return this._DBStore;
			}
			set
			{
				if ((this._DBStore != value))
				{
					this.SendPropertyChanging();
					this._DBStore = value;
					this.SendPropertyChanged("DBStore");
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
