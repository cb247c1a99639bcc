namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardFormat")]
	public partial class CardFormat : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private System.Nullable<int> _FacilityCode;
		
		private System.Nullable<short> _Value8;
		
		private System.Nullable<int> _CardholderIDOffset;
		
		private System.Nullable<short> _Value9;
		
		private System.Nullable<short> _Value10;
		
		private System.Nullable<short> _Value11;
		
		private System.Nullable<short> _Value12;
		
		private System.Nullable<short> _Value13;
		
		private System.Nullable<short> _Value14;
		
		private System.Nullable<short> _Value15;
		
		private System.Nullable<short> _Value16;
		
		private System.Nullable<short> _Value17;
		
		private System.Nullable<short> _Value18;
		
		private System.Nullable<short> _Value19;
		
		private System.Nullable<short> _Function_ID;
		
		private short _CardFormat_ID;
		
		private bool _Active;

    #region Extensibility Method Definitions
    partial void OnCreated();
    partial void OnFacilityCodeChanging(System.Nullable<int> value);
    partial void OnFacilityCodeChanged();
    partial void OnValue8Changing(System.Nullable<short> value);
    partial void OnValue8Changed();
    partial void OnCardholderIDOffsetChanging(System.Nullable<int> value);
    partial void OnCardholderIDOffsetChanged();
    partial void OnValue9Changing(System.Nullable<short> value);
    partial void OnValue9Changed();
    partial void OnValue10Changing(System.Nullable<short> value);
    partial void OnValue10Changed();
    partial void OnValue11Changing(System.Nullable<short> value);
    partial void OnValue11Changed();
    partial void OnValue12Changing(System.Nullable<short> value);
    partial void OnValue12Changed();
    partial void OnValue13Changing(System.Nullable<short> value);
    partial void OnValue13Changed();
    partial void OnValue14Changing(System.Nullable<short> value);
    partial void OnValue14Changed();
    partial void OnValue15Changing(System.Nullable<short> value);
    partial void OnValue15Changed();
    partial void OnValue16Changing(System.Nullable<short> value);
    partial void OnValue16Changed();
    partial void OnValue17Changing(System.Nullable<short> value);
    partial void OnValue17Changed();
    partial void OnValue18Changing(System.Nullable<short> value);
    partial void OnValue18Changed();
    partial void OnValue19Changing(System.Nullable<short> value);
    partial void OnValue19Changed();
    partial void OnFunction_IDChanging(System.Nullable<short> value);
    partial void OnFunction_IDChanged();
    partial void OnCardFormat_IDChanging(short value);
    partial void OnCardFormat_IDChanged();
    partial void OnActiveChanging(bool value);
    partial void OnActiveChanged();
    #endregion

		public CardFormat()
		{
			OnCreated();
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FacilityCode", DbType="Int")]
		public System.Nullable<int> FacilityCode
		{
			get
			{
				return this._FacilityCode;
			}
			set
			{
				if ((this._FacilityCode != value))
				{
					this.OnFacilityCodeChanging(value);
					this.SendPropertyChanging();
					this._FacilityCode = value;
					this.SendPropertyChanged("FacilityCode");
					this.OnFacilityCodeChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value8", DbType="SmallInt")]
		public System.Nullable<short> Value8
		{
			get
			{
				return this._Value8;
			}
			set
			{
				if ((this._Value8 != value))
				{
					this.OnValue8Changing(value);
					this.SendPropertyChanging();
					this._Value8 = value;
					this.SendPropertyChanged("Value8");
					this.OnValue8Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardholderIDOffset", DbType="Int")]
		public System.Nullable<int> CardholderIDOffset
		{
			get
			{
				return this._CardholderIDOffset;
			}
			set
			{
				if ((this._CardholderIDOffset != value))
				{
					this.OnCardholderIDOffsetChanging(value);
					this.SendPropertyChanging();
					this._CardholderIDOffset = value;
					this.SendPropertyChanged("CardholderIDOffset");
					this.OnCardholderIDOffsetChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value9", DbType="SmallInt")]
		public System.Nullable<short> Value9
		{
			get
			{
				return this._Value9;
			}
			set
			{
				if ((this._Value9 != value))
				{
					this.OnValue9Changing(value);
					this.SendPropertyChanging();
					this._Value9 = value;
					this.SendPropertyChanged("Value9");
					this.OnValue9Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value10", DbType="SmallInt")]
		public System.Nullable<short> Value10
		{
			get
			{
				return this._Value10;
			}
			set
			{
				if ((this._Value10 != value))
				{
					this.OnValue10Changing(value);
					this.SendPropertyChanging();
					this._Value10 = value;
					this.SendPropertyChanged("Value10");
					this.OnValue10Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value11", DbType="SmallInt")]
		public System.Nullable<short> Value11
		{
			get
			{
				return this._Value11;
			}
			set
			{
				if ((this._Value11 != value))
				{
					this.OnValue11Changing(value);
					this.SendPropertyChanging();
					this._Value11 = value;
					this.SendPropertyChanged("Value11");
					this.OnValue11Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value12", DbType="SmallInt")]
		public System.Nullable<short> Value12
		{
			get
			{
				return this._Value12;
			}
			set
			{
				if ((this._Value12 != value))
				{
					this.OnValue12Changing(value);
					this.SendPropertyChanging();
					this._Value12 = value;
					this.SendPropertyChanged("Value12");
					this.OnValue12Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value13", DbType="SmallInt")]
		public System.Nullable<short> Value13
		{
			get
			{
				return this._Value13;
			}
			set
			{
				if ((this._Value13 != value))
				{
					this.OnValue13Changing(value);
					this.SendPropertyChanging();
					this._Value13 = value;
					this.SendPropertyChanged("Value13");
					this.OnValue13Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value14", DbType="SmallInt")]
		public System.Nullable<short> Value14
		{
			get
			{
				return this._Value14;
			}
			set
			{
				if ((this._Value14 != value))
				{
					this.OnValue14Changing(value);
					this.SendPropertyChanging();
					this._Value14 = value;
					this.SendPropertyChanged("Value14");
					this.OnValue14Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value15", DbType="SmallInt")]
		public System.Nullable<short> Value15
		{
			get
			{
				return this._Value15;
			}
			set
			{
				if ((this._Value15 != value))
				{
					this.OnValue15Changing(value);
					this.SendPropertyChanging();
					this._Value15 = value;
					this.SendPropertyChanged("Value15");
					this.OnValue15Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value16", DbType="SmallInt")]
		public System.Nullable<short> Value16
		{
			get
			{
				return this._Value16;
			}
			set
			{
				if ((this._Value16 != value))
				{
					this.OnValue16Changing(value);
					this.SendPropertyChanging();
					this._Value16 = value;
					this.SendPropertyChanged("Value16");
					this.OnValue16Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value17", DbType="SmallInt")]
		public System.Nullable<short> Value17
		{
			get
			{
				return this._Value17;
			}
			set
			{
				if ((this._Value17 != value))
				{
					this.OnValue17Changing(value);
					this.SendPropertyChanging();
					this._Value17 = value;
					this.SendPropertyChanged("Value17");
					this.OnValue17Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value18", DbType="SmallInt")]
		public System.Nullable<short> Value18
		{
			get
			{
				return this._Value18;
			}
			set
			{
				if ((this._Value18 != value))
				{
					this.OnValue18Changing(value);
					this.SendPropertyChanging();
					this._Value18 = value;
					this.SendPropertyChanged("Value18");
					this.OnValue18Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value19", DbType="SmallInt")]
		public System.Nullable<short> Value19
		{
			get
			{
				return this._Value19;
			}
			set
			{
				if ((this._Value19 != value))
				{
					this.OnValue19Changing(value);
					this.SendPropertyChanging();
					this._Value19 = value;
					this.SendPropertyChanged("Value19");
					this.OnValue19Changed();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Function_ID", DbType="SmallInt")]
		public System.Nullable<short> Function_ID
		{
			get
			{
				return this._Function_ID;
			}
			set
			{
				if ((this._Function_ID != value))
				{
					this.OnFunction_IDChanging(value);
					this.SendPropertyChanging();
					this._Function_ID = value;
					this.SendPropertyChanged("Function_ID");
					this.OnFunction_IDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardFormat_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short CardFormat_ID
		{
			get
			{
				return this._CardFormat_ID;
			}
			set
			{
				if ((this._CardFormat_ID != value))
				{
					this.OnCardFormat_IDChanging(value);
					this.SendPropertyChanging();
					this._CardFormat_ID = value;
					this.SendPropertyChanged("CardFormat_ID");
					this.OnCardFormat_IDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Active", DbType="Bit NOT NULL")]
		public bool Active
		{
			get
			{
				return this._Active;
			}
			set
			{
				if ((this._Active != value))
				{
					this.OnActiveChanging(value);
					this.SendPropertyChanging();
					this._Active = value;
					this.SendPropertyChanged("Active");
					this.OnActiveChanged();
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardholderGroupings")]
	public partial class CardholderGrouping : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _setting_id;
		
		private int _group_level;
		
		private string _tablename;
		
		private string _fieldname;
		
		private string _grouptype;
		
		private string _displayname;
		
		private string _FieldType;

    #region Extensibility Method Definitions
    partial void OnCreated();
    partial void Onsetting_idChanging(int value);
    partial void Onsetting_idChanged();
    partial void Ongroup_levelChanging(int value);
    partial void Ongroup_levelChanged();
    partial void OntablenameChanging(string value);
    partial void OntablenameChanged();
    partial void OnfieldnameChanging(string value);
    partial void OnfieldnameChanged();
    partial void OngrouptypeChanging(string value);
    partial void OngrouptypeChanged();
    partial void OndisplaynameChanging(string value);
    partial void OndisplaynameChanged();
    partial void OnFieldTypeChanging(string value);
    partial void OnFieldTypeChanged();
    #endregion

		public CardholderGrouping()
		{
			OnCreated();
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_setting_id", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int setting_id
		{
			get
			{
				return this._setting_id;
			}
			set
			{
				if ((this._setting_id != value))
				{
					this.Onsetting_idChanging(value);
					this.SendPropertyChanging();
					this._setting_id = value;
					this.SendPropertyChanged("setting_id");
					this.Onsetting_idChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_group_level", DbType="Int NOT NULL")]
		public int group_level
		{
			get
			{
				return this._group_level;
			}
			set
			{
				if ((this._group_level != value))
				{
					this.Ongroup_levelChanging(value);
					this.SendPropertyChanging();
					this._group_level = value;
					this.SendPropertyChanged("group_level");
					this.Ongroup_levelChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_tablename", DbType="NVarChar(100)")]
		public string tablename
		{
			get
			{
				return this._tablename;
			}
			set
			{
				if ((this._tablename != value))
				{
					this.OntablenameChanging(value);
					this.SendPropertyChanging();
					this._tablename = value;
					this.SendPropertyChanged("tablename");
					this.OntablenameChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_fieldname", DbType="NVarChar(100)")]
		public string fieldname
		{
			get
			{
				return this._fieldname;
			}
			set
			{
				if ((this._fieldname != value))
				{
					this.OnfieldnameChanging(value);
					this.SendPropertyChanging();
					this._fieldname = value;
					this.SendPropertyChanged("fieldname");
					this.OnfieldnameChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_grouptype", DbType="NVarChar(20)")]
		public string grouptype
		{
			get
			{
				return this._grouptype;
			}
			set
			{
				if ((this._grouptype != value))
				{
					this.OngrouptypeChanging(value);
					this.SendPropertyChanging();
					this._grouptype = value;
					this.SendPropertyChanged("grouptype");
					this.OngrouptypeChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_displayname", DbType="NVarChar(50)")]
		public string displayname
		{
			get
			{
				return this._displayname;
			}
			set
			{
				if ((this._displayname != value))
				{
					this.OndisplaynameChanging(value);
					this.SendPropertyChanging();
					this._displayname = value;
					this.SendPropertyChanged("displayname");
					this.OndisplaynameChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FieldType", DbType="NVarChar(50)")]
		public string FieldType
		{
			get
			{
				return this._FieldType;
			}
			set
			{
				if ((this._FieldType != value))
				{
					this.OnFieldTypeChanging(value);
					this.SendPropertyChanging();
					this._FieldType = value;
					this.SendPropertyChanged("FieldType");
					this.OnFieldTypeChanged();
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardPercisionAccessLevel")]
	public partial class CardPercisionAccessLevel : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _PercisionAccessLevel_ID;
		
		private long _Card_Number;

    #region Extensibility Method Definitions
    partial void OnCreated();
    partial void OnPercisionAccessLevel_IDChanging(short value);
    partial void OnPercisionAccessLevel_IDChanged();
    partial void OnCard_NumberChanging(long value);
    partial void OnCard_NumberChanged();
    #endregion

		public CardPercisionAccessLevel()
		{
			OnCreated();
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PercisionAccessLevel_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short PercisionAccessLevel_ID
		{
			get
			{
				return this._PercisionAccessLevel_ID;
			}
			set
			{
				if ((this._PercisionAccessLevel_ID != value))
				{
					this.OnPercisionAccessLevel_IDChanging(value);
					this.SendPropertyChanging();
					this._PercisionAccessLevel_ID = value;
					this.SendPropertyChanged("PercisionAccessLevel_ID");
					this.OnPercisionAccessLevel_IDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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
					this.OnCard_NumberChanging(value);
					this.SendPropertyChanging();
					this._Card_Number = value;
					this.SendPropertyChanged("Card_Number");
					this.OnCard_NumberChanged();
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CardUserLevel")]
	public partial class CardUserLevel : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _UserLevel_ID;
		
		private long _Card_Number;
		
		private short _SlotNumber;
		
		private EntityRef<Card> _Card;
		
		private EntityRef<UserLevel> _UserLevel;

    #region Extensibility Method Definitions
    partial void OnCreated();
    partial void OnUserLevel_IDChanging(short value);
    partial void OnUserLevel_IDChanged();
    partial void OnCard_NumberChanging(long value);
    partial void OnCard_NumberChanged();
    partial void OnSlotNumberChanging(short value);
    partial void OnSlotNumberChanged();
    #endregion

		public CardUserLevel()
		{
			this._Card = default(EntityRef<Card>);
			this._UserLevel = default(EntityRef<UserLevel>);
			OnCreated();
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserLevel_ID", DbType="SmallInt NOT NULL")]
		public short UserLevel_ID
		{
			get
			{
				return this._UserLevel_ID;
			}
			set
			{
				if ((this._UserLevel_ID != value))
				{
					if (this._UserLevel.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnUserLevel_IDChanging(value);
					this.SendPropertyChanging();
					this._UserLevel_ID = value;
					this.SendPropertyChanged("UserLevel_ID");
					this.OnUserLevel_IDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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
					if (this._Card.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.OnCard_NumberChanging(value);
					this.SendPropertyChanging();
					this._Card_Number = value;
					this.SendPropertyChanged("Card_Number");
					this.OnCard_NumberChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SlotNumber", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SlotNumber
		{
			get
			{
				return this._SlotNumber;
			}
			set
			{
				if ((this._SlotNumber != value))
				{
					this.OnSlotNumberChanging(value);
					this.SendPropertyChanging();
					this._SlotNumber = value;
					this.SendPropertyChanged("SlotNumber");
					this.OnSlotNumberChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Card_CardUserLevel", Storage="_Card", ThisKey="Card_Number", OtherKey="Card_Number", IsForeignKey=true)]
		public Card Card
		{
			get
			{
				return this._Card.Entity;
			}
			set
			{
				Card previousValue = this._Card.Entity;
				if (((previousValue != value) 
							|| (this._Card.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._Card.Entity = null;
						previousValue.CardUserLevels.Remove(this);
					}
					this._Card.Entity = value;
					if ((value != null))
					{
						value.CardUserLevels.Add(this);
						this._Card_Number = value.Card_Number;
					}
					else
					{
						this._Card_Number = default(long);
					}
					this.SendPropertyChanged("Card");
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="UserLevel_CardUserLevel", Storage="_UserLevel", ThisKey="UserLevel_ID", OtherKey="UserLevel_ID", IsForeignKey=true)]
		public UserLevel UserLevel
		{
			get
			{
				return this._UserLevel.Entity;
			}
			set
			{
				UserLevel previousValue = this._UserLevel.Entity;
				if (((previousValue != value) 
							|| (this._UserLevel.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._UserLevel.Entity = null;
						previousValue.CardUserLevels.Remove(this);
					}
					this._UserLevel.Entity = value;
					if ((value != null))
					{
						value.CardUserLevels.Add(this);
						this._UserLevel_ID = value.UserLevel_ID;
					}
					else
					{
						this._UserLevel_ID = default(short);
					}
					this.SendPropertyChanged("UserLevel");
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ChangeOfStateDoor")]
	public partial class ChangeOfStateDoor : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _ChangeOfStateDoor_ID;
		
		private short _ValueID;
		
		private short _TransactionCode;
		
		private string _CoSDoorDescription;

    #region Extensibility Method Definitions
    partial void OnCreated();
    partial void OnChangeOfStateDoor_IDChanging(short value);
    partial void OnChangeOfStateDoor_IDChanged();
    partial void OnValueIDChanging(short value);
    partial void OnValueIDChanged();
    partial void OnTransactionCodeChanging(short value);
    partial void OnTransactionCodeChanged();
    partial void OnCoSDoorDescriptionChanging(string value);
    partial void OnCoSDoorDescriptionChanged();
    #endregion

		public ChangeOfStateDoor()
		{
			OnCreated();
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfStateDoor_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ChangeOfStateDoor_ID
		{
			get
			{
				return this._ChangeOfStateDoor_ID;
			}
			set
			{
				if ((this._ChangeOfStateDoor_ID != value))
				{
					this.OnChangeOfStateDoor_IDChanging(value);
					this.SendPropertyChanging();
					this._ChangeOfStateDoor_ID = value;
					this.SendPropertyChanged("ChangeOfStateDoor_ID");
					this.OnChangeOfStateDoor_IDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ValueID", DbType="SmallInt NOT NULL")]
		public short ValueID
		{
			get
			{
				return this._ValueID;
			}
			set
			{
				if ((this._ValueID != value))
				{
					this.OnValueIDChanging(value);
					this.SendPropertyChanging();
					this._ValueID = value;
					this.SendPropertyChanged("ValueID");
					this.OnValueIDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionCode", DbType="SmallInt NOT NULL")]
		public short TransactionCode
		{
			get
			{
				return this._TransactionCode;
			}
			set
			{
				if ((this._TransactionCode != value))
				{
					this.OnTransactionCodeChanging(value);
					this.SendPropertyChanging();
					this._TransactionCode = value;
					this.SendPropertyChanged("TransactionCode");
					this.OnTransactionCodeChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CoSDoorDescription", DbType="NVarChar(100)")]
		public string CoSDoorDescription
		{
			get
			{
				return this._CoSDoorDescription;
			}
			set
			{
				if ((this._CoSDoorDescription != value))
				{
					this.OnCoSDoorDescriptionChanging(value);
					this.SendPropertyChanging();
					this._CoSDoorDescription = value;
					this.SendPropertyChanged("CoSDoorDescription");
					this.OnCoSDoorDescriptionChanged();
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

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ChangeOfStateFilter")]
	public partial class ChangeOfStateFilter : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _ChangeOfStateFilter_ID;
		
		private string _FilterDescription;

    #region Extensibility Method Definitions
    partial void OnCreated();
    partial void OnChangeOfStateFilter_IDChanging(short value);
    partial void OnChangeOfStateFilter_IDChanged();
    partial void OnFilterDescriptionChanging(string value);
    partial void OnFilterDescriptionChanged();
    #endregion

		public ChangeOfStateFilter()
		{
			OnCreated();
		}

		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfStateFilter_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ChangeOfStateFilter_ID
		{
			get
			{
				return this._ChangeOfStateFilter_ID;
			}
			set
			{
				if ((this._ChangeOfStateFilter_ID != value))
				{
					this.OnChangeOfStateFilter_IDChanging(value);
					this.SendPropertyChanging();
					this._ChangeOfStateFilter_ID = value;
					this.SendPropertyChanged("ChangeOfStateFilter_ID");
					this.OnChangeOfStateFilter_IDChanged();
				}
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FilterDescription", DbType="NVarChar(100)")]
		public string FilterDescription
		{
			get
			{
				return this._FilterDescription;
			}
			set
			{
				if ((this._FilterDescription != value))
				{
					this.OnFilterDescriptionChanging(value);
					this.SendPropertyChanging();
					this._FilterDescription = value;
					this.SendPropertyChanged("FilterDescription");
					this.OnFilterDescriptionChanged();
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
