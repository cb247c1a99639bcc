#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	/// <summary>
	/// Maps one row of dbo.ChangeOfStateStatus; the key is not database-generated, so a caller must
	/// set ChangeOfState_ID before inserting, otherwise the short default of 0 is sent.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ChangeOfStateStatus")]
	public class ChangeOfStateStatus : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// One instance shared by every object of this class; the empty property name tells
		/// listeners that the object as a whole is about to change, and no new argument object is
		/// allocated per setter call.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _ChangeOfState_ID;
		
		private string _Description;
		
		public ChangeOfStateStatus()
		{
		}
		
		/// <summary>
		/// Storage points LINQ to SQL at the field, so rows loaded from the database fill
		/// _ChangeOfState_ID directly and raise no change events; only code that assigns the
		/// property goes through the setter.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfState_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ChangeOfState_ID
		{
			get
			{
				return this._ChangeOfState_ID;
			}
			set
			{
				// Equal values are skipped, so assigning 3 over 3 raises neither event and marks
				// nothing as changed.
				if ((this._ChangeOfState_ID != value))
				{
					// Changing must fire before the field is written so a listener can still read
					// the old value; swapping these two lines would hand it the new one.
					this.SendPropertyChanging();
					this._ChangeOfState_ID = value;
					this.SendPropertyChanged("ChangeOfState_ID");
				}
			}
		}
		
		/// <summary>
		/// NVarChar(150) bounds the column, not the property: the setter accepts a string of any
		/// length and the limit is met only when the row is saved.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				// String inequality compares contents, so assigning an equal string held in a
				// different instance raises no events.
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		/// <summary>
		/// Raised before a property is written, always with the empty name from
		/// emptyChangingEventArgs rather than the property's own name.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;
		
		/// <summary>
		/// Raised after a property is written, carrying the name of the property that changed.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Protected and virtual so a subclass can replace or extend the notification; with no
		/// subscribers it does nothing.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Allocates a new argument on each call because, unlike the changing event, the name
		/// differs from one property to the next.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}

	/// <summary>
	/// Same pattern as ChangeOfStateStatus, keyed by a caller-assigned Comm_Sts value with a
	/// description limited to 50 characters by the column.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CommunicationStatus")]
	public class CommunicationStatus : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _Comm_Sts;
		
		private string _Description;
		
		public CommunicationStatus()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Comm_Sts", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Comm_Sts
		{
			get
			{
				return this._Comm_Sts;
			}
			set
			{
				// Comm_Sts is the row's identity; LINQ to SQL refuses to save a changed identity
				// member on a row it already tracks, so assign this only on new objects.
				if ((this._Comm_Sts != value))
				{
					this.SendPropertyChanging();
					this._Comm_Sts = value;
					this.SendPropertyChanged("Comm_Sts");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Each class keeps its own copy of these helpers and its own static argument, so changing
		/// one class's notification leaves the others as they are.
		/// </summary>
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

	/// <summary>
	/// The parent side of a one-to-many link: each LabelFormatItem whose label_id matches this
	/// row's label_id belongs in LabelFormatItems.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CompoundLabels")]
	public class CompoundLabel : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _label_id;
		
		private string _label_name;

		/// <summary>
		/// Created once in the constructor and never replaced, so the attach and detach callbacks
		/// stay wired for the object's lifetime.
		/// </summary>
		private EntitySet<LabelFormatItem> _LabelFormatItems;

		public CompoundLabel()
		{
			// The EntitySet invokes these two delegates as items are added to or removed from it,
			// keeping each child's back-reference in step with edits made from this side.
			this._LabelFormatItems = new EntitySet<LabelFormatItem>(new Action<LabelFormatItem>(this.attach_LabelFormatItems), new Action<LabelFormatItem>(this.detach_LabelFormatItems));
		}
		
		/// <summary>
		/// IDENTITY with IsDbGenerated means the database picks the value: a new label reads 0
		/// until it is inserted, and AutoSync.OnInsert then copies the generated number, say 17,
		/// back into _label_id.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_label_id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int label_id
		{
			get
			{
				return this._label_id;
			}
			set
			{
				if ((this._label_id != value))
				{
					this.SendPropertyChanging();
					this._label_id = value;
					this.SendPropertyChanged("label_id");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_label_name", DbType="NVarChar(100)")]
		public string label_name
		{
			get
			{
				return this._label_name;
			}
			set
			{
				if ((this._label_name != value))
				{
					this.SendPropertyChanging();
					this._label_name = value;
					this.SendPropertyChanged("label_name");
				}
			}
		}
		
		/// <summary>
		/// ThisKey and OtherKey join this row's label_id to LabelFormatItem.label_id; the set's
		/// contents come from rows matching that join, not from any field stored in this class.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="CompoundLabel_LabelFormatItem", Storage="_LabelFormatItems", ThisKey="label_id", OtherKey="label_id")]
		public EntitySet<LabelFormatItem> LabelFormatItems
		{
			get
			{
				return this._LabelFormatItems;
			}
			set
			{
				// The field is not replaced; Assign loads the given items into the existing set,
				// so the constructor's callbacks stay attached to whatever the set holds
				// afterwards.
				this._LabelFormatItems.Assign(value);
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

		/// <summary>
		/// Raises PropertyChanging on the label first, marking it as changing, and then points the
		/// added item back at this label.
		/// </summary>
		private void attach_LabelFormatItems(LabelFormatItem entity)
		{
			this.SendPropertyChanging();
			entity.CompoundLabel = this;
		}
		
		/// <summary>
		/// Mirror of attach: after notifying, sets the removed item's CompoundLabel to null so it
		/// no longer refers to this label.
		/// </summary>
		private void detach_LabelFormatItems(LabelFormatItem entity)
		{
			this.SendPropertyChanging();
			entity.CompoundLabel = null;
		}
	}

	/// <summary>
	/// Maps dbo.ConfigurationSections; section_id is an identity column, while name and type are
	/// nullable text columns of 50 and 20 characters.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ConfigurationSections")]
	public class ConfigurationSection : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _section_id;
		
		private string _name;
		
		private string _type;
		
		public ConfigurationSection()
		{
		}
		
		/// <summary>
		/// A new section keeps section_id 0 until inserted; the identity assigned by the database
		/// is then read back into the field.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_section_id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int section_id
		{
			get
			{
				return this._section_id;
			}
			set
			{
				if ((this._section_id != value))
				{
					this.SendPropertyChanging();
					this._section_id = value;
					this.SendPropertyChanged("section_id");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_name", DbType="NVarChar(50)")]
		public string name
		{
			get
			{
				return this._name;
			}
			set
			{
				if ((this._name != value))
				{
					this.SendPropertyChanging();
					this._name = value;
					this.SendPropertyChanged("name");
				}
			}
		}
		
		/// <summary>
		/// Lowercase type is an ordinary identifier in C#, not a keyword, and maps to the column of
		/// the same name.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_type", DbType="NVarChar(20)")]
		public string type
		{
			get
			{
				return this._type;
			}
			set
			{
				if ((this._type != value))
				{
					this.SendPropertyChanging();
					this._type = value;
					this.SendPropertyChanged("type");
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

	/// <summary>
	/// Maps dbo.DataType; apart from the identity key and the required SQLName, every column is
	/// nullable, so unset values stay null rather than falling back to false or 0.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.DataType")]
	public class DataType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _DataType_ID;
		
		private string _SQLName;
		
		private string _Description;
		
		private string _WizardText;
		
		/// <summary>
		/// Nullable bool keeps three states for the Bit column: true, false, and null when no value
		/// is stored.
		/// </summary>
		private System.Nullable<bool> _ShowScale;
		
		private System.Nullable<bool> _ShowPrecision;
		
		private System.Nullable<bool> _ShowLength;
		
		private System.Nullable<bool> _ShowAllowNulls;
		
		private System.Nullable<bool> _ShowDefault;
		
		private System.Nullable<bool> _SQL2000;
		
		private System.Nullable<bool> _SQL2005;
		
		private System.Nullable<short> _ReqdDbVersion;
		
		private string _DotNetType;
		
		private object _MinimumValue;
		
		private object _MaximumValue;
		
		private System.Nullable<int> _FixedLength;
		
		private System.Nullable<long> _MaximumLength;
		
		private System.Nullable<int> _DefaultLength;
		
		private System.Nullable<int> _DefaultScale;
		
		private System.Nullable<int> _DefaultPrecision;
		
		private System.Nullable<char> _TextQualifier;
		
		private System.Nullable<bool> _Alterable;
		
		public DataType()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DataType_ID", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long DataType_ID
		{
			get
			{
				return this._DataType_ID;
			}
			set
			{
				if ((this._DataType_ID != value))
				{
					this.SendPropertyChanging();
					this._DataType_ID = value;
					this.SendPropertyChanged("DataType_ID");
				}
			}
		}
		
		/// <summary>
		/// CanBeNull=false marks the column as required to LINQ to SQL, but the setter itself does
		/// not reject null; a null here meets the NOT NULL column only when saved.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQLName", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string SQLName
		{
			get
			{
				return this._SQLName;
			}
			set
			{
				if ((this._SQLName != value))
				{
					this.SendPropertyChanging();
					this._SQLName = value;
					this.SendPropertyChanged("SQLName");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_WizardText", DbType="NVarChar(255)")]
		public string WizardText
		{
			get
			{
				return this._WizardText;
			}
			set
			{
				if ((this._WizardText != value))
				{
					this.SendPropertyChanging();
					this._WizardText = value;
					this.SendPropertyChanged("WizardText");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowScale", DbType="Bit")]
		public System.Nullable<bool> ShowScale
		{
			get
			{
				return this._ShowScale;
			}
			set
			{
				// The comparison is lifted over nullables: null to null counts as equal and raises
				// nothing, while null to false counts as a change and raises both events.
				if ((this._ShowScale != value))
				{
					this.SendPropertyChanging();
					this._ShowScale = value;
					this.SendPropertyChanged("ShowScale");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowPrecision", DbType="Bit")]
		public System.Nullable<bool> ShowPrecision
		{
			get
			{
				return this._ShowPrecision;
			}
			set
			{
				if ((this._ShowPrecision != value))
				{
					this.SendPropertyChanging();
					this._ShowPrecision = value;
					this.SendPropertyChanged("ShowPrecision");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowLength", DbType="Bit")]
		public System.Nullable<bool> ShowLength
		{
			get
			{
				return this._ShowLength;
			}
			set
			{
				if ((this._ShowLength != value))
				{
					this.SendPropertyChanging();
					this._ShowLength = value;
					this.SendPropertyChanged("ShowLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowAllowNulls", DbType="Bit")]
		public System.Nullable<bool> ShowAllowNulls
		{
			get
			{
				return this._ShowAllowNulls;
			}
			set
			{
				if ((this._ShowAllowNulls != value))
				{
					this.SendPropertyChanging();
					this._ShowAllowNulls = value;
					this.SendPropertyChanged("ShowAllowNulls");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ShowDefault", DbType="Bit")]
		public System.Nullable<bool> ShowDefault
		{
			get
			{
				return this._ShowDefault;
			}
			set
			{
				if ((this._ShowDefault != value))
				{
					this.SendPropertyChanging();
					this._ShowDefault = value;
					this.SendPropertyChanged("ShowDefault");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL2000", DbType="Bit")]
		public System.Nullable<bool> SQL2000
		{
			get
			{
				return this._SQL2000;
			}
			set
			{
				if ((this._SQL2000 != value))
				{
					this.SendPropertyChanging();
					this._SQL2000 = value;
					this.SendPropertyChanged("SQL2000");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SQL2005", DbType="Bit")]
		public System.Nullable<bool> SQL2005
		{
			get
			{
				return this._SQL2005;
			}
			set
			{
				if ((this._SQL2005 != value))
				{
					this.SendPropertyChanging();
					this._SQL2005 = value;
					this.SendPropertyChanged("SQL2005");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReqdDbVersion", DbType="SmallInt")]
		public System.Nullable<short> ReqdDbVersion
		{
			get
			{
				return this._ReqdDbVersion;
			}
			set
			{
				if ((this._ReqdDbVersion != value))
				{
					this.SendPropertyChanging();
					this._ReqdDbVersion = value;
					this.SendPropertyChanged("ReqdDbVersion");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DotNetType", DbType="VarChar(50)")]
		public string DotNetType
		{
			get
			{
				return this._DotNetType;
			}
			set
			{
				if ((this._DotNetType != value))
				{
					this.SendPropertyChanging();
					this._DotNetType = value;
					this.SendPropertyChanged("DotNetType");
				}
			}
		}
		
		/// <summary>
		/// A Variant column can return values of differing runtime types, so the property is typed
		/// object; UpdateCheck.Never leaves this column out of the optimistic concurrency
		/// comparison made when a row is updated.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MinimumValue", DbType="Variant", UpdateCheck=UpdateCheck.Never)]
		public object MinimumValue
		{
			get
			{
				return this._MinimumValue;
			}
			set
			{
				// On object, != compares references, so assigning a freshly boxed 5 over an
				// existing boxed 5 still counts as a change and raises both events.
				if ((this._MinimumValue != value))
				{
					this.SendPropertyChanging();
					this._MinimumValue = value;
					this.SendPropertyChanged("MinimumValue");
				}
			}
		}
		
		/// <summary>
		/// Same handling as MinimumValue: held as object and not compared for concurrency on
		/// update.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaximumValue", DbType="Variant", UpdateCheck=UpdateCheck.Never)]
		public object MaximumValue
		{
			get
			{
				return this._MaximumValue;
			}
			set
			{
				if ((this._MaximumValue != value))
				{
					this.SendPropertyChanging();
					this._MaximumValue = value;
					this.SendPropertyChanged("MaximumValue");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FixedLength", DbType="Int")]
		public System.Nullable<int> FixedLength
		{
			get
			{
				return this._FixedLength;
			}
			set
			{
				if ((this._FixedLength != value))
				{
					this.SendPropertyChanging();
					this._FixedLength = value;
					this.SendPropertyChanged("FixedLength");
				}
			}
		}
		
		/// <summary>
		/// Held as long to match BigInt, unlike the other length and size fields here, which are
		/// int.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaximumLength", DbType="BigInt")]
		public System.Nullable<long> MaximumLength
		{
			get
			{
				return this._MaximumLength;
			}
			set
			{
				if ((this._MaximumLength != value))
				{
					this.SendPropertyChanging();
					this._MaximumLength = value;
					this.SendPropertyChanged("MaximumLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultLength", DbType="Int")]
		public System.Nullable<int> DefaultLength
		{
			get
			{
				return this._DefaultLength;
			}
			set
			{
				if ((this._DefaultLength != value))
				{
					this.SendPropertyChanging();
					this._DefaultLength = value;
					this.SendPropertyChanged("DefaultLength");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultScale", DbType="Int")]
		public System.Nullable<int> DefaultScale
		{
			get
			{
				return this._DefaultScale;
			}
			set
			{
				if ((this._DefaultScale != value))
				{
					this.SendPropertyChanging();
					this._DefaultScale = value;
					this.SendPropertyChanged("DefaultScale");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultPrecision", DbType="Int")]
		public System.Nullable<int> DefaultPrecision
		{
			get
			{
				return this._DefaultPrecision;
			}
			set
			{
				if ((this._DefaultPrecision != value))
				{
					this.SendPropertyChanging();
					this._DefaultPrecision = value;
					this.SendPropertyChanged("DefaultPrecision");
				}
			}
		}
		
		/// <summary>
		/// NChar(1) holds a single character, mapped to a nullable char so an empty column reads as
		/// null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TextQualifier", DbType="NChar(1)")]
		public System.Nullable<char> TextQualifier
		{
			get
			{
				return this._TextQualifier;
			}
			set
			{
				if ((this._TextQualifier != value))
				{
					this.SendPropertyChanging();
					this._TextQualifier = value;
					this.SendPropertyChanged("TextQualifier");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alterable", DbType="Bit")]
		public System.Nullable<bool> Alterable
		{
			get
			{
				return this._Alterable;
			}
			set
			{
				if ((this._Alterable != value))
				{
					this.SendPropertyChanging();
					this._Alterable = value;
					this.SendPropertyChanged("Alterable");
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

	/// <summary>
	/// Maps dbo.DayFlag, keyed by a caller-assigned short with nullable text and a nullable short
	/// for the remaining columns.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.DayFlag")]
	public class DayFlag : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _DayFlag1;
		
		private string _Name;
		
		private string _Description;
		
		private string _Abrev;
		
		private System.Nullable<short> _UsrDefined;
		
		public DayFlag()
		{
		}
		
		/// <summary>
		/// Name="DayFlag" ties the column to DayFlag1 because a C# member cannot share its
		/// enclosing class's name; queries and the PropertyChanged name use DayFlag1 while SQL uses
		/// DayFlag.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="DayFlag", Storage="_DayFlag1", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short DayFlag1
		{
			get
			{
				return this._DayFlag1;
			}
			set
			{
				if ((this._DayFlag1 != value))
				{
					this.SendPropertyChanging();
					this._DayFlag1 = value;
					this.SendPropertyChanged("DayFlag1");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Abrev", DbType="NVarChar(50)")]
		public string Abrev
		{
			get
			{
				return this._Abrev;
			}
			set
			{
				if ((this._Abrev != value))
				{
					this.SendPropertyChanging();
					this._Abrev = value;
					this.SendPropertyChanged("Abrev");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UsrDefined", DbType="SmallInt")]
		public System.Nullable<short> UsrDefined
		{
			get
			{
				return this._UsrDefined;
			}
			set
			{
				if ((this._UsrDefined != value))
				{
					this.SendPropertyChanging();
					this._UsrDefined = value;
					this.SendPropertyChanged("UsrDefined");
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

	/// <summary>
	/// Maps dbo.Default_Icon_State with a three-part primary key: SubType_ID, Display_State_ID and
	/// NameSpace_ID together identify a row, and Icon_ID is the one non-key column.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Default_Icon_State")]
	public class Default_Icon_State : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _SubType_ID;
		
		private short _Display_State_ID;
		
		private short _Icon_ID;
		
		private short _NameSpace_ID;
		
		public Default_Icon_State()
		{
		}
		
		/// <summary>
		/// One of three key columns; none is database-generated, so all three must be set before
		/// insert, and two rows cannot share the same combination.
		/// </summary>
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
		
		/// <summary>
		/// Without IsPrimaryKey, Icon_ID is the only column whose value can be changed and saved on
		/// a row the data context already tracks.
		/// </summary>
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
		
		/// <summary>
		/// The third key member, declared after Icon_ID; the order of members in the class has no
		/// bearing on which columns form the key.
		/// </summary>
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

	/// <summary>
	/// Maps dbo.DefaultFileshare; all four columns are NOT NULL, with an identity key and three
	/// required strings.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.DefaultFileshare")]
	public class DefaultFileshare : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _Fileshare_ID;
		
		private string _Name;
		
		private string _Description;
		
		private string _Directory;
		
		public DefaultFileshare()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Fileshare_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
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
		
		/// <summary>
		/// Name, Description and Directory are all CanBeNull=false, yet a new object leaves them
		/// null, so each must be assigned before the row is submitted.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		
		/// <summary>
		/// Directory allows up to 255 characters at the column; the property applies no length or
		/// path check of its own.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Directory", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string Directory
		{
			get
			{
				return this._Directory;
			}
			set
			{
				if ((this._Directory != value))
				{
					this.SendPropertyChanging();
					this._Directory = value;
					this.SendPropertyChanged("Directory");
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
		
		/// <summary>
		/// As in the other entities, PropertyChanged is raised only when at least one handler is
		/// subscribed.
		/// </summary>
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
