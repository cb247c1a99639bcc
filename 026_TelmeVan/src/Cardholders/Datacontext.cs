/*
 * Maps five tables of a cardholder database onto LINQ to SQL entity classes: CardholderExt,
 * CardholderKey, Department, Property and Cardholder_Card. Every column setter raises
 * PropertyChanging before it writes the field and PropertyChanged after it, so a DataContext
 * listening to these events can track what changed. Foreign-key columns and association references
 * are kept in step from both sides. A scalar key can only be set while its reference is unloaded;
 * after that it follows whatever entity is assigned. Cardholder_Card also has static and instance
 * helpers that each open a context, load matching rows, change or delete them and call
 * SubmitChanges.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data;
using System.ComponentModel;

namespace TelmeVan.Cardholders
{
/// <summary>
/// Each row belongs to one cardholder through CardHolder_id. The primary key is an identity column
/// that the database fills in on insert and that is read back after SubmitChanges.
/// </summary>
[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardholderExt")]
public class CardholderExt : INotifyPropertyChanging, INotifyPropertyChanged
{
	/// <summary>
	/// Shared by every change notification of this class. Its property name is empty, so a
	/// PropertyChanging listener learns only that some column of this entity is about to change,
	/// not which one.
	/// </summary>
	private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
	
	private long _CardholderExt_ID;
	
	private long _CardHolder_id;
	
	/// <summary>
	/// Starts unassigned, so HasLoadedOrAssignedValue stays false until the cardholder is loaded or
	/// the Cardholder property is set. The id setter and the reference setter both depend on that
	/// flag.
	/// </summary>
	private EntityRef<Cardholder> _Cardholder;

	public CardholderExt()
	{
		this._Cardholder = default(EntityRef<Cardholder>);
	}

	/// <summary>
	/// For a new object the key reads 0 until SubmitChanges inserts the row; AutoSync.OnInsert then
	/// writes the database value back into this field.
	/// </summary>
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardholderExt_ID", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
	public long CardholderExt_ID
	{
		get
		{
			return this._CardholderExt_ID;
		}
		set
		{
			// Assigning the value the property already holds raises neither event, so the change
			// tracker records nothing for it.
			if ((this._CardholderExt_ID != value))
			{
				this.SendPropertyChanging();
				this._CardholderExt_ID = value;
				this.SendPropertyChanged("CardholderExt_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_id", DbType="BigInt NOT NULL")]
	public long CardHolder_id
	{
		get
		{
			return this._CardHolder_id;
		}
		set
		{
			if ((this._CardHolder_id != value))
			{
				// Once the Cardholder reference is loaded or assigned, the id can change only
				// through the Cardholder property. Setting it directly throws, so the id and the
				// reference cannot point at different cardholders.
				if (this._Cardholder.HasLoadedOrAssignedValue)
				{
					throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
				}
				this.SendPropertyChanging();
				this._CardHolder_id = value;
				this.SendPropertyChanged("CardHolder_id");
			}
		}
	}
	
	/// <summary>
	/// DeleteOnNull makes setting Cardholder to null mark this row for deletion on the next
	/// SubmitChanges, instead of saving it with no owner. DeleteRule only describes the database
	/// constraint.
	/// </summary>
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Cardholder_CardholderExt", Storage="_Cardholder", ThisKey="CardHolder_id", OtherKey="CardHolder_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
	public Cardholder Cardholder
	{
		get
		{
			return this._Cardholder.Entity;
		}
		set
		{
			Cardholder previousValue = this._Cardholder.Entity;
			// The second test lets an assignment run even when it equals the current value, as
			// long as the reference was never loaded or assigned. For example, setting null on a
			// fresh object still marks the reference as assigned and resets the id.
			if (((previousValue != value) 
						|| (this._Cardholder.HasLoadedOrAssignedValue == false)))
			{
				this.SendPropertyChanging();
				if ((previousValue != null))
				{
					// The reference is cleared before the owner's collection is told. If the
					// collection's remove callback sets this property to null again, the setter
					// sees null equal to null on an assigned reference and returns at once instead
					// of recursing.
					this._Cardholder.Entity = null;
					previousValue.CardholderExts.Remove(this);
				}
				this._Cardholder.Entity = value;
				if ((value != null))
				{
					value.CardholderExts.Add(this);
					// The column follows the new owner: assigning a cardholder whose CardHolder_ID
					// is 42 stores 42 here. Writing the field rather than the property matters,
					// because the property setter would throw now that the reference is assigned.
					this._CardHolder_id = value.CardHolder_ID;
				}
				else
				{
					// With no owner the id falls back to 0, and DeleteOnNull marks the row for
					// deletion.
					this._CardHolder_id = default(long);
				}
				this.SendPropertyChanged("Cardholder");
			}
		}
	}
	
	public event PropertyChangingEventHandler PropertyChanging;
	
	public event PropertyChangedEventHandler PropertyChanged;
	
	/// <summary>
	/// Runs before any field is written, so a listener can still read the original values.
	/// Subclasses may override it.
	/// </summary>
	protected virtual void SendPropertyChanging()
	{
		if ((this.PropertyChanging != null))
		{
			this.PropertyChanging(this, emptyChangingEventArgs);
		}
	}
	
	/// <summary>
	/// Unlike the changing event, each call builds new arguments that carry the name of the
	/// property that changed.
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
/// Links one cardholder to an optional department and an optional state. Each of the three
/// foreign-key columns is kept in step with its reference property by the same pattern as
/// CardholderExt.
/// </summary>
[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardholderKeys")]
public class CardholderKey : INotifyPropertyChanging, INotifyPropertyChanged
{
	
	private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
	
	private long _CardholderKeys_ID;
	
	private long _Cardholder_ID;
	
	/// <summary>
	/// Null means the key has no department; the Department reference then resolves to null.
	/// </summary>
	private System.Nullable<int> _Dept_ID;
	
	private System.Nullable<int> _State_ID;
	
	private EntityRef<State> _State;
	
	private EntityRef<Department> _Department;
	
	private EntityRef<Cardholder> _Cardholder;

	public CardholderKey()
	{
		this._State = default(EntityRef<State>);
		this._Department = default(EntityRef<Department>);
		this._Cardholder = default(EntityRef<Cardholder>);
	}

	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardholderKeys_ID", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
	public long CardholderKeys_ID
	{
		get
		{
			return this._CardholderKeys_ID;
		}
		set
		{
			if ((this._CardholderKeys_ID != value))
			{
				this.SendPropertyChanging();
				this._CardholderKeys_ID = value;
				this.SendPropertyChanged("CardholderKeys_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_ID", DbType="BigInt NOT NULL")]
	public long Cardholder_ID
	{
		get
		{
			return this._Cardholder_ID;
		}
		set
		{
			if ((this._Cardholder_ID != value))
			{
				// This is the same guard as on every foreign-key column here. Once Cardholder is
				// loaded or set, only that property may move the key to another holder.
				if (this._Cardholder.HasLoadedOrAssignedValue)
				{
					throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
				}
				this.SendPropertyChanging();
				this._Cardholder_ID = value;
				this.SendPropertyChanged("Cardholder_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Dept_ID", DbType="Int")]
	public System.Nullable<int> Dept_ID
	{
		get
		{
			return this._Dept_ID;
		}
		set
		{
			// The comparison is lifted over nullable ints: null against 5 counts as a change, and
			// null against null does not. Only a real change raises the events.
			if ((this._Dept_ID != value))
			{
				if (this._Department.HasLoadedOrAssignedValue)
				{
					throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
				}
				this.SendPropertyChanging();
				this._Dept_ID = value;
				this.SendPropertyChanged("Dept_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_State_ID", DbType="Int")]
	public System.Nullable<int> State_ID
	{
		get
		{
			return this._State_ID;
		}
		set
		{
			if ((this._State_ID != value))
			{
				if (this._State.HasLoadedOrAssignedValue)
				{
					throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
				}
				this.SendPropertyChanging();
				this._State_ID = value;
				this.SendPropertyChanged("State_ID");
			}
		}
	}
	
	/// <summary>
	/// There is no DeleteOnNull on this association. Clearing State sets State_ID to null and keeps
	/// the row.
	/// </summary>
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="State_CardholderKey", Storage="_State", ThisKey="State_ID", OtherKey="State_ID", IsForeignKey=true)]
	public State State
	{
		get
		{
			return this._State.Entity;
		}
		set
		{
			State previousValue = this._State.Entity;
			if (((previousValue != value) 
						|| (this._State.HasLoadedOrAssignedValue == false)))
			{
				this.SendPropertyChanging();
				if ((previousValue != null))
				{
					this._State.Entity = null;
					previousValue.CardholderKeys.Remove(this);
				}
				this._State.Entity = value;
				if ((value != null))
				{
					value.CardholderKeys.Add(this);
					// This copies the assigned state's key into the column, so State_ID always
					// matches the State reference after this setter runs.
					this._State_ID = value.State_ID;
				}
				else
				{
					// For nullable keys the reset is null, not 0, so the row stores NULL.
					this._State_ID = default(Nullable<int>);
				}
				this.SendPropertyChanged("State");
			}
		}
	}
	
	/// <summary>
	/// Department objects wire their CardholderKeys set back to this property, so this setter can
	/// be reached from either side.
	/// </summary>
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Department_CardholderKey", Storage="_Department", ThisKey="Dept_ID", OtherKey="Dept_ID", IsForeignKey=true)]
	public Department Department
	{
		get
		{
			return this._Department.Entity;
		}
		set
		{
			Department previousValue = this._Department.Entity;
			if (((previousValue != value) 
						|| (this._Department.HasLoadedOrAssignedValue == false)))
			{
				this.SendPropertyChanging();
				if ((previousValue != null))
				{
					this._Department.Entity = null;
					previousValue.CardholderKeys.Remove(this);
				}
				this._Department.Entity = value;
				if ((value != null))
				{
					// Adding to Department.CardholderKeys runs Department.attach_CardholderKeys,
					// which sets this property to the same department again. The reference already
					// holds that value and is assigned, so the inner call does nothing.
					value.CardholderKeys.Add(this);
					this._Dept_ID = value.Dept_ID;
				}
				else
				{
					this._Dept_ID = default(Nullable<int>);
				}
				this.SendPropertyChanged("Department");
			}
		}
	}
	
	/// <summary>
	/// Unlike State and Department, clearing Cardholder marks the key row for deletion on the next
	/// SubmitChanges, because of DeleteOnNull.
	/// </summary>
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Cardholder_CardholderKey", Storage="_Cardholder", ThisKey="Cardholder_ID", OtherKey="CardHolder_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
	public Cardholder Cardholder
	{
		get
		{
			return this._Cardholder.Entity;
		}
		set
		{
			Cardholder previousValue = this._Cardholder.Entity;
			if (((previousValue != value) 
						|| (this._Cardholder.HasLoadedOrAssignedValue == false)))
			{
				this.SendPropertyChanging();
				if ((previousValue != null))
				{
					this._Cardholder.Entity = null;
					previousValue.CardholderKeys.Remove(this);
				}
				this._Cardholder.Entity = value;
				if ((value != null))
				{
					value.CardholderKeys.Add(this);
					this._Cardholder_ID = value.CardHolder_ID;
				}
				else
				{
					// A key that has lost its cardholder keeps 0 in Cardholder_ID until the
					// pending delete is submitted.
					this._Cardholder_ID = default(long);
				}
				this.SendPropertyChanged("Cardholder");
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
/// Parent of CardholderKey rows through Dept_ID, an identity column read back after insert.
/// </summary>
[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Departments")]
public class Department : INotifyPropertyChanging, INotifyPropertyChanged
{
	
	private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
	
	private int _Dept_ID;
	
	private string _Dept_Name;
	
	private string _Dept_Desc;
	
	/// <summary>
	/// Holds the keys that point at this department. It is created once in the constructor, and the
	/// property setter refills it rather than replacing it.
	/// </summary>
	private EntitySet<CardholderKey> _CardholderKeys;

	public Department()
	{
		// The two callbacks run when a key is added to or removed from the set. They point the
		// key's Department reference, and so its Dept_ID, at this department or away from it.
		this._CardholderKeys = new EntitySet<CardholderKey>(new Action<CardholderKey>(this.attach_CardholderKeys), new Action<CardholderKey>(this.detach_CardholderKeys));
	}

	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Dept_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
	public int Dept_ID
	{
		get
		{
			return this._Dept_ID;
		}
		set
		{
			if ((this._Dept_ID != value))
			{
				this.SendPropertyChanging();
				this._Dept_ID = value;
				this.SendPropertyChanged("Dept_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Dept_Name", DbType="NVarChar(50)")]
	public string Dept_Name
	{
		get
		{
			return this._Dept_Name;
		}
		set
		{
			if ((this._Dept_Name != value))
			{
				this.SendPropertyChanging();
				this._Dept_Name = value;
				this.SendPropertyChanged("Dept_Name");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Dept_Desc", DbType="NVarChar(100)")]
	public string Dept_Desc
	{
		get
		{
			return this._Dept_Desc;
		}
		set
		{
			if ((this._Dept_Desc != value))
			{
				this.SendPropertyChanging();
				this._Dept_Desc = value;
				this.SendPropertyChanged("Dept_Desc");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Department_CardholderKey", Storage="_CardholderKeys", ThisKey="Dept_ID", OtherKey="Dept_ID")]
	public EntitySet<CardholderKey> CardholderKeys
	{
		get
		{
			return this._CardholderKeys;
		}
		set
		{
			// The field keeps the same EntitySet instance, with the callbacks set up in the
			// constructor; only its contents are taken from value.
			this._CardholderKeys.Assign(value);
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
	/// Raises PropertyChanging on the department, then points the key at it. Through
	/// CardholderKey.Department this also copies this Dept_ID into the key.
	/// </summary>
	private void attach_CardholderKeys(CardholderKey entity)
	{
		this.SendPropertyChanging();
		entity.Department = this;
	}
	
	/// <summary>
	/// The key's Dept_ID becomes null, but the key row itself stays, since the Department
	/// association has no DeleteOnNull.
	/// </summary>
	private void detach_CardholderKeys(CardholderKey entity)
	{
		this.SendPropertyChanging();
		entity.Department = null;
	}
}

/// <summary>
/// Describes a table by name and type, with optional view, delete and edit flags. It has no
/// associations, so its setters only compare, notify and store.
/// </summary>
[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Properties")]
public class Property : INotifyPropertyChanging, INotifyPropertyChanged
{
	
	private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
	
	private int _Table_ID;
	
	private string _TableName;
	
	private string _Type;
	
	private System.Nullable<bool> _Viewable;
	
	private System.Nullable<bool> _Deletable;
	
	private System.Nullable<bool> _Editable;

	public Property()
	{
	}

	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Table_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
	public int Table_ID
	{
		get
		{
			return this._Table_ID;
		}
		set
		{
			if ((this._Table_ID != value))
			{
				this.SendPropertyChanging();
				this._Table_ID = value;
				this.SendPropertyChanged("Table_ID");
			}
		}
	}
	
	/// <summary>
	/// CanBeNull=false maps this as a required column, matching the NOT NULL in the database type.
	/// </summary>
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TableName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
	public string TableName
	{
		get
		{
			return this._TableName;
		}
		set
		{
			if ((this._TableName != value))
			{
				this.SendPropertyChanging();
				this._TableName = value;
				this.SendPropertyChanged("TableName");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type", DbType="NVarChar(25) NOT NULL", CanBeNull=false)]
	public string Type
	{
		get
		{
			return this._Type;
		}
		set
		{
			if ((this._Type != value))
			{
				this.SendPropertyChanging();
				this._Type = value;
				this.SendPropertyChanged("Type");
			}
		}
	}
	
	/// <summary>
	/// A null flag is a third state, separate from false. Moving from null to false counts as a
	/// change and raises both events.
	/// </summary>
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Viewable", DbType="Bit")]
	public System.Nullable<bool> Viewable
	{
		get
		{
			return this._Viewable;
		}
		set
		{
			if ((this._Viewable != value))
			{
				this.SendPropertyChanging();
				this._Viewable = value;
				this.SendPropertyChanged("Viewable");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Deletable", DbType="Bit")]
	public System.Nullable<bool> Deletable
	{
		get
		{
			return this._Deletable;
		}
		set
		{
			if ((this._Deletable != value))
			{
				this.SendPropertyChanging();
				this._Deletable = value;
				this.SendPropertyChanged("Deletable");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Editable", DbType="Bit")]
	public System.Nullable<bool> Editable
	{
		get
		{
			return this._Editable;
		}
		set
		{
			if ((this._Editable != value))
			{
				this.SendPropertyChanging();
				this._Editable = value;
				this.SendPropertyChanged("Editable");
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
/// The primary key is the pair Card_Number and CardHolder_ID, so one card number can appear under
/// several holders. Each row also points to an optional badge type. The helpers below open their
/// own context for each call and commit before returning.
/// </summary>
[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Cardholder_Card")]
public class Cardholder_Card : INotifyPropertyChanging, INotifyPropertyChanged
{
	
	private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
	
	private long _Card_Number;
	
	private long _CardHolder_ID;
	
	private System.Nullable<short> _BadgeType_ID;
	
	private string _ExtraField1;
	
	private string _ExtraField2;
	
	private string _ExtraField3;
	
	private System.Nullable<System.DateTime> _DeactivationDate;
	
	private System.Nullable<System.DateTime> _IssueDate;
	
	private System.Nullable<bool> _IsPrimary;
	
	private EntityRef<BadgeType> _BadgeType;
	
	private EntityRef<Cardholder> _Cardholder;

	public Cardholder_Card()
	{
		this._BadgeType = default(EntityRef<BadgeType>);
		this._Cardholder = default(EntityRef<Cardholder>);
	}

	/// <summary>
	/// The card number is set by the caller and is not generated. It is one half of the key.
	/// </summary>
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
	public long Card_Number
	{
		get
		{
			return this._Card_Number;
		}
		set
		{
			if ((this._Card_Number != value))
			{
				this.SendPropertyChanging();
				this._Card_Number = value;
				this.SendPropertyChanged("Card_Number");
			}
		}
	}
	
	/// <summary>
	/// This is the other half of the key and also the foreign key to the holder. Once Cardholder is
	/// loaded or set, it can change only through that property.
	/// </summary>
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
	public long CardHolder_ID
	{
		get
		{
			return this._CardHolder_ID;
		}
		set
		{
			if ((this._CardHolder_ID != value))
			{
				if (this._Cardholder.HasLoadedOrAssignedValue)
				{
					throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
				}
				this.SendPropertyChanging();
				this._CardHolder_ID = value;
				this.SendPropertyChanged("CardHolder_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeType_ID", DbType="SmallInt")]
	public System.Nullable<short> BadgeType_ID
	{
		get
		{
			return this._BadgeType_ID;
		}
		set
		{
			if ((this._BadgeType_ID != value))
			{
				// This is the same rule as the other foreign keys: once BadgeType is loaded or
				// assigned, BadgeType_ID may change only through BadgeType.
				if (this._BadgeType.HasLoadedOrAssignedValue)
				{
					throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
				}
				this.SendPropertyChanging();
				this._BadgeType_ID = value;
				this.SendPropertyChanged("BadgeType_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtraField1", DbType="NVarChar(255)")]
	public string ExtraField1
	{
		get
		{
			return this._ExtraField1;
		}
		set
		{
			if ((this._ExtraField1 != value))
			{
				this.SendPropertyChanging();
				this._ExtraField1 = value;
				this.SendPropertyChanged("ExtraField1");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtraField2", DbType="NVarChar(255)")]
	public string ExtraField2
	{
		get
		{
			return this._ExtraField2;
		}
		set
		{
			if ((this._ExtraField2 != value))
			{
				this.SendPropertyChanging();
				this._ExtraField2 = value;
				this.SendPropertyChanged("ExtraField2");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtraField3", DbType="NVarChar(255)")]
	public string ExtraField3
	{
		get
		{
			return this._ExtraField3;
		}
		set
		{
			if ((this._ExtraField3 != value))
			{
				this.SendPropertyChanging();
				this._ExtraField3 = value;
				this.SendPropertyChanged("ExtraField3");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DeactivationDate", DbType="DateTime")]
	public System.Nullable<System.DateTime> DeactivationDate
	{
		get
		{
			return this._DeactivationDate;
		}
		set
		{
			if ((this._DeactivationDate != value))
			{
				this.SendPropertyChanging();
				this._DeactivationDate = value;
				this.SendPropertyChanged("DeactivationDate");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IssueDate", DbType="DateTime")]
	public System.Nullable<System.DateTime> IssueDate
	{
		get
		{
			return this._IssueDate;
		}
		set
		{
			if ((this._IssueDate != value))
			{
				this.SendPropertyChanging();
				this._IssueDate = value;
				this.SendPropertyChanged("IssueDate");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsPrimary", DbType="Bit")]
	public System.Nullable<bool> IsPrimary
	{
		get
		{
			return this._IsPrimary;
		}
		set
		{
			if ((this._IsPrimary != value))
			{
				this.SendPropertyChanging();
				this._IsPrimary = value;
				this.SendPropertyChanged("IsPrimary");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="BadgeType_Cardholder_Card", Storage="_BadgeType", ThisKey="BadgeType_ID", OtherKey="BadgeType_ID", IsForeignKey=true)]
	public BadgeType BadgeType
	{
		get
		{
			return this._BadgeType.Entity;
		}
		set
		{
			BadgeType previousValue = this._BadgeType.Entity;
			if (((previousValue != value) 
						|| (this._BadgeType.HasLoadedOrAssignedValue == false)))
			{
				this.SendPropertyChanging();
				if ((previousValue != null))
				{
					this._BadgeType.Entity = null;
					previousValue.Cardholder_Cards.Remove(this);
				}
				this._BadgeType.Entity = value;
				if ((value != null))
				{
					value.Cardholder_Cards.Add(this);
					this._BadgeType_ID = value.BadgeType_ID;
				}
				else
				{
					// A card with no badge type stores NULL in BadgeType_ID.
					this._BadgeType_ID = default(Nullable<short>);
				}
				this.SendPropertyChanged("BadgeType");
			}
		}
	}
	
	/// <summary>
	/// There is no DeleteOnNull here. Clearing Cardholder only sets CardHolder_ID to 0 and does not
	/// mark the card for deletion.
	/// </summary>
	[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Cardholder_Cardholder_Card", Storage="_Cardholder", ThisKey="CardHolder_ID", OtherKey="CardHolder_ID", IsForeignKey=true)]
	public Cardholder Cardholder
	{
		get
		{
			return this._Cardholder.Entity;
		}
		set
		{
			Cardholder previousValue = this._Cardholder.Entity;
			if (((previousValue != value) 
						|| (this._Cardholder.HasLoadedOrAssignedValue == false)))
			{
				this.SendPropertyChanging();
				if ((previousValue != null))
				{
					this._Cardholder.Entity = null;
					previousValue.Cardholder_Cards.Remove(this);
				}
				this._Cardholder.Entity = value;
				if ((value != null))
				{
					value.Cardholder_Cards.Add(this);
					this._CardHolder_ID = value.CardHolder_ID;
				}
				else
				{
					this._CardHolder_ID = default(long);
				}
				this.SendPropertyChanged("Cardholder");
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

	/// <summary>
	/// Removes at most one row with this number, whichever holder it belongs to, and submits
	/// nothing when there is no match. The query has no ordering, so when several holders share the
	/// number the row removed is the first one the database returns.
	/// </summary>
	public static void Delete(long cardNumber)
	{
		using (var db = CardholdersDataContextWrapper.DataContext)
		{
			var card = db.Cardholder_Cards.FirstOrDefault(c => c.Card_Number == cardNumber);
			if (card != null)
			{
				db.Cardholder_Cards.DeleteOnSubmit(card);
				db.SubmitChanges();
			}
		}
	}
	
	/// <summary>
	/// Matches on both Card_Number and CardHolder_ID, so only this holder's card is removed.
	/// </summary>
	public void Delete()
	{
		// The key values go into locals, so the query compares against plain numbers. The row
		// deleted is the copy that db loads, and this instance is left unchanged.
		long cardNumber = Card_Number;
		long cardholderId = CardHolder_ID;
		using (var db = CardholdersDataContextWrapper.DataContext)
		{
			var card = db.Cardholder_Cards.FirstOrDefault(c => c.Card_Number == cardNumber && c.CardHolder_ID == cardholderId);
			if (card != null)
			{
				db.Cardholder_Cards.DeleteOnSubmit(card);
				db.SubmitChanges();
			}
		}
	}

	/// <summary>
	/// Returns the first card with this number across all holders, or null if there is none. The
	/// context that loaded it is disposed before the method returns.
	/// </summary>
	public static Cardholder_Card Read(long cardNumber)
	{
		Cardholder_Card cardholderCard = null;
		using (var db = CardholdersDataContextWrapper.DataContext)
		{
			cardholderCard = db.Cardholder_Cards.Where(card => card.Card_Number == cardNumber).FirstOrDefault();
		}
		return cardholderCard;
	}

    /// <summary>
    /// Unlike Delete, this removes every row with the number, for all holders, in a single
    /// SubmitChanges. It uses a context built from the configured connection string.
    /// </summary>
    public static void DeleteCard(long cardNumber)
    {
        using (var db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
        {
            var cards = db.Cardholder_Cards.Where(card => card.Card_Number == cardNumber);
            // Any() runs its own existence query. DeleteAllOnSubmit then runs the filter again to
            // load the rows. With no matches nothing is submitted.
            if (cards.Any())
            {
                db.Cardholder_Cards.DeleteAllOnSubmit(cards);
                db.SubmitChanges();
            }
        }
    }

	public void SetPrimary()
	{
		// Passes this card's key to the static overload, which works on rows loaded by its own
		// context. This object's IsPrimary is not updated in memory.
		SetPrimary(Card_Number, CardHolder_ID);
	}

	/// <summary>
	/// Does nothing when the holder has no card with this number. Otherwise it clears the flag on the holder's
	/// other cards and sets it on the found card. Everything is saved in one SubmitChanges, which
	/// runs in one transaction, so the holder is never left with two primaries from this call.
	/// Example: holder 7 has cards 100, 200 and 300, with 200 primary. SetPrimary(300, 7) leaves
	/// 100 false, 200 false and 300 true.
	/// </summary>
	public static void SetPrimary(long cardNumber, long cardholderId)
	{
		using (var db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
		{
			var card = db.Cardholder_Cards.FirstOrDefault(c => c.Card_Number == cardNumber && c.CardHolder_ID == cardholderId);
			if (card != null)
			{
				// This query is deferred and runs when the foreach enumerates it. The rows come
				// back tracked by db, so the flag changes below are saved by SubmitChanges.
				var otherCards = db.Cardholder_Cards.Where(c => c.CardHolder_ID == cardholderId).Where(c => c.Card_Number != cardNumber);
				foreach (var otherCard in otherCards)
				{
					// The setter skips values that are already equal, so cards that are already
					// false produce no update. A card whose flag is null is written as false.
					otherCard.IsPrimary = false;
				}

				// The found card is left out of otherCards by its number, so this is the only
				// write to its flag.
				card.IsPrimary = true;
				db.SubmitChanges();
			}
		}
	}
}

}
