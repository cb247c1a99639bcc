/*
 * Maps rows of the dbo.PhotoAdjustment table to objects for LINQ to SQL. A row holds a
 * database-generated key, a required name, integer settings such as contrast, brightness, colour
 * channels and rotation, on/off flags stored as bit columns, and crop-box and IntelliChrome
 * coordinates. Every setter follows one pattern: if the value differs from the backing field, it
 * raises PropertyChanging, writes the field, then raises PropertyChanged naming the property. No
 * setter checks ranges or relations between fields, so any int or bool is stored exactly as given.
 */
using System;
using System.Linq.Expressions;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.PhotoAdjustment")]
	public class PhotoAdjustment : INotifyPropertyChanging, INotifyPropertyChanged
	{
		/// <summary>
		/// The Column attributes name these fields as Storage, so LINQ to SQL fills them directly
		/// when loading a row. A load therefore raises no change events, while assignments made
		/// through the properties do.
		/// </summary>
		private int _Adjustment_ID;
		
		private string _Name;
		
		private int _Contrast;
		
		private int _Brightness;
		
		private int _Saturation;
		
		private int _Hue;
		
		private int _Sharpness;
		
		private int _Gamma;
		
		private int _Rotation;
		
		private int _RedChannel;
		
		private int _GreenChannel;
		
		private int _BlueChannel;
		
		private bool _HeadDetection;
		
		private bool _Intellichrome;
		
		private bool _HorizontalFlip;
		
		private bool _VerticalFlip;
		
		private int _CropBoxX;
		
		private int _CropBoxY;
		
		private int _CropBoxWidth;
		
		private int _CropBoxHeight;
		
		private int _IntelliChromeAdjust;
		
		private int _IntelliChromeX;
		
		private int _IntelliChromeY;
		
		private int _CropBoxImageHeight;
		
		private int _CropBoxImageWidth;

		/// <summary>
		/// The constructor sets nothing, so a new object starts with 0 in every int, false in every
		/// flag and a null Name. Name must be given a value before saving, because its column is
		/// NOT NULL.
		/// </summary>
		public PhotoAdjustment()
		{
		}

		#region PropertyChanging and PropertyChanged events
		/// <summary>
		/// One shared instance with an empty property name is passed to every PropertyChanging
		/// handler, so handlers cannot tell which property is about to change.
		/// </summary>
		private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);

		/// <summary>PropertyChanging event.</summary>
		public event System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

		/// <summary>PropertyChanged event.</summary>
		public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

		/// <summary>Sends the property changing event.</summary>
		protected virtual void SendPropertyChanging()
		{
			// This is called before the field is written, so a listener such as the LINQ to SQL
			// change tracker can still read and keep the original value.
			if ((PropertyChanging != null))
			{
				PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		/// <summary>Sends the property changed event.</summary>
		/// <param name="propertyName">Name of the property.</param>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			// New arguments are built on each call because they carry the property name, unlike
			// the shared changing arguments.
			if ((PropertyChanged != null))
			{
				PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
		#endregion
		
		/// <summary>
		/// The database assigns this identity key on insert, and AutoSync.OnInsert copies it back
		/// here afterwards. Before insert it stays 0 unless set.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Adjustment_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int Adjustment_ID
		{
			get
			{
				return this._Adjustment_ID;
			}
			set
			{
				if ((this._Adjustment_ID != value))
				{
					this.SendPropertyChanging();
					this._Adjustment_ID = value;
					this.SendPropertyChanged("Adjustment_ID");
				}
			}
		}
		
		/// <summary>
		/// The column is required and limited to 50 characters, but the setter accepts null and any
		/// length.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Contrast", DbType="Int NOT NULL")]
		public int Contrast
		{
			get
			{
				return this._Contrast;
			}
			set
			{
				// Example: with Contrast at 10, assigning 10 raises no events. Assigning 12 raises
				// PropertyChanging with an empty name, stores 12, then raises PropertyChanged with
				// "Contrast".
				if ((this._Contrast != value))
				{
					this.SendPropertyChanging();
					this._Contrast = value;
					this.SendPropertyChanged("Contrast");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Brightness", DbType="Int NOT NULL")]
		public int Brightness
		{
			get
			{
				return this._Brightness;
			}
			set
			{
				if ((this._Brightness != value))
				{
					this.SendPropertyChanging();
					this._Brightness = value;
					this.SendPropertyChanged("Brightness");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Saturation", DbType="Int NOT NULL")]
		public int Saturation
		{
			get
			{
				return this._Saturation;
			}
			set
			{
				if ((this._Saturation != value))
				{
					this.SendPropertyChanging();
					this._Saturation = value;
					this.SendPropertyChanged("Saturation");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Hue", DbType="Int NOT NULL")]
		public int Hue
		{
			get
			{
				return this._Hue;
			}
			set
			{
				if ((this._Hue != value))
				{
					this.SendPropertyChanging();
					this._Hue = value;
					this.SendPropertyChanged("Hue");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Sharpness", DbType="Int NOT NULL")]
		public int Sharpness
		{
			get
			{
				return this._Sharpness;
			}
			set
			{
				if ((this._Sharpness != value))
				{
					this.SendPropertyChanging();
					this._Sharpness = value;
					this.SendPropertyChanged("Sharpness");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Gamma", DbType="Int NOT NULL")]
		public int Gamma
		{
			get
			{
				return this._Gamma;
			}
			set
			{
				if ((this._Gamma != value))
				{
					this.SendPropertyChanging();
					this._Gamma = value;
					this.SendPropertyChanged("Gamma");
				}
			}
		}
		
		/// <summary>
		/// Any int is accepted and nothing normalises it, so 90 and 450 are stored as different
		/// values, and changing one to the other raises events.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rotation", DbType="Int NOT NULL")]
		public int Rotation
		{
			get
			{
				return this._Rotation;
			}
			set
			{
				if ((this._Rotation != value))
				{
					this.SendPropertyChanging();
					this._Rotation = value;
					this.SendPropertyChanged("Rotation");
				}
			}
		}
		
		/// <summary>
		/// Each colour channel is its own int column, and changing one raises events for that
		/// channel only.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RedChannel", DbType="Int NOT NULL")]
		public int RedChannel
		{
			get
			{
				return this._RedChannel;
			}
			set
			{
				if ((this._RedChannel != value))
				{
					this.SendPropertyChanging();
					this._RedChannel = value;
					this.SendPropertyChanged("RedChannel");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GreenChannel", DbType="Int NOT NULL")]
		public int GreenChannel
		{
			get
			{
				return this._GreenChannel;
			}
			set
			{
				if ((this._GreenChannel != value))
				{
					this.SendPropertyChanging();
					this._GreenChannel = value;
					this.SendPropertyChanged("GreenChannel");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BlueChannel", DbType="Int NOT NULL")]
		public int BlueChannel
		{
			get
			{
				return this._BlueChannel;
			}
			set
			{
				if ((this._BlueChannel != value))
				{
					this.SendPropertyChanging();
					this._BlueChannel = value;
					this.SendPropertyChanged("BlueChannel");
				}
			}
		}
		
		/// <summary>
		/// The flags map to bit NOT NULL columns; assigning the current value raises nothing.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_HeadDetection", DbType="bit NOT NULL")]
		public bool HeadDetection
		{
			get
			{
				return this._HeadDetection;
			}
			set
			{
				if ((this._HeadDetection != value))
				{
					this.SendPropertyChanging();
					this._HeadDetection = value;
					this.SendPropertyChanged("HeadDetection");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Intellichrome", DbType="bit NOT NULL")]
		public bool Intellichrome
		{
			get
			{
				return this._Intellichrome;
			}
			set
			{
				if ((this._Intellichrome != value))
				{
					this.SendPropertyChanging();
					this._Intellichrome = value;
					this.SendPropertyChanged("Intellichrome");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_HorizontalFlip", DbType="bit NOT NULL")]
		public bool HorizontalFlip
		{
			get
			{
				return this._HorizontalFlip;
			}
			set
			{
				if ((this._HorizontalFlip != value))
				{
					this.SendPropertyChanging();
					this._HorizontalFlip = value;
					this.SendPropertyChanged("HorizontalFlip");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_VerticalFlip", DbType="bit NOT NULL")]
		public bool VerticalFlip
		{
			get
			{
				return this._VerticalFlip;
			}
			set
			{
				if ((this._VerticalFlip != value))
				{
					this.SendPropertyChanging();
					this._VerticalFlip = value;
					this.SendPropertyChanged("VerticalFlip");
				}
			}
		}
		
		/// <summary>
		/// The four crop-box columns and CropBoxImageWidth/Height are not checked against one
		/// another. A box that runs past the stored image size, or has a negative width, is kept as
		/// given.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CropBoxX", DbType="int NOT NULL")]
		public int CropBoxX
		{
			get
			{
				return this._CropBoxX;
			}
			set
			{
				if ((this._CropBoxX != value))
				{
					this.SendPropertyChanging();
					this._CropBoxX = value;
					this.SendPropertyChanged("CropBoxX");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CropBoxY", DbType="int NOT NULL")]
		public int CropBoxY
		{
			get
			{
				return this._CropBoxY;
			}
			set
			{
				if ((this._CropBoxY != value))
				{
					this.SendPropertyChanging();
					this._CropBoxY = value;
					this.SendPropertyChanged("CropBoxY");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CropBoxWidth", DbType="int NOT NULL")]
		public int CropBoxWidth
		{
			get
			{
				return this._CropBoxWidth;
			}
			set
			{
				if ((this._CropBoxWidth != value))
				{
					this.SendPropertyChanging();
					this._CropBoxWidth = value;
					this.SendPropertyChanged("CropBoxWidth");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CropBoxHeight", DbType="int NOT NULL")]
		public int CropBoxHeight
		{
			get
			{
				return this._CropBoxHeight;
			}
			set
			{
				if ((this._CropBoxHeight != value))
				{
					this.SendPropertyChanging();
					this._CropBoxHeight = value;
					this.SendPropertyChanged("CropBoxHeight");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IntelliChromeAdjust", DbType="int NOT NULL")]
		public int IntelliChromeAdjust
		{
			get
			{
				return this._IntelliChromeAdjust;
			}
			set
			{
				if ((this._IntelliChromeAdjust != value))
				{
					this.SendPropertyChanging();
					this._IntelliChromeAdjust = value;
					this.SendPropertyChanged("IntelliChromeAdjust");
				}
			}
		}
		
		/// <summary>
		/// IntelliChromeX and IntelliChromeY are set separately. Changing both raises two separate
		/// pairs of events, and a handler of the first pair sees the new X alongside the old Y.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IntelliChromeX", DbType="int NOT NULL")]
		public int IntelliChromeX
		{
			get
			{
				return this._IntelliChromeX;
			}
			set
			{
				if ((this._IntelliChromeX != value))
				{
					this.SendPropertyChanging();
					this._IntelliChromeX = value;
					this.SendPropertyChanged("IntelliChromeX");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IntelliChromeY", DbType="int NOT NULL")]
		public int IntelliChromeY
		{
			get
			{
				return this._IntelliChromeY;
			}
			set
			{
				if ((this._IntelliChromeY != value))
				{
					this.SendPropertyChanging();
					this._IntelliChromeY = value;
					this.SendPropertyChanged("IntelliChromeY");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CropBoxImageHeight", DbType="int NOT NULL")]
		public int CropBoxImageHeight
		{
			get
			{
				return this._CropBoxImageHeight;
			}
			set
			{
				// Because of the equality check first, assigning the value already held raises no
				// PropertyChanging, so the change tracker has nothing to record for this property.
				if ((this._CropBoxImageHeight != value))
				{
					this.SendPropertyChanging();
					this._CropBoxImageHeight = value;
					this.SendPropertyChanged("CropBoxImageHeight");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CropBoxImageWidth", DbType="int NOT NULL")]
		public int CropBoxImageWidth
		{
			get
			{
				return this._CropBoxImageWidth;
			}
			set
			{
				// The write sits between the two events. If it moved before SendPropertyChanging,
				// a listener reading the property at that point would take the new value for the
				// original.
				if ((this._CropBoxImageWidth != value))
				{
					this.SendPropertyChanging();
					this._CropBoxImageWidth = value;
					this.SendPropertyChanged("CropBoxImageWidth");
				}
			}
		}
	}
}
