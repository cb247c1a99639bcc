/*
 * Defines LINQ to SQL entity classes, each mapped by its Table attribute to one database table,
 * with one private backing field and one public property per mapped column. Every class except
 * NdeEventScheduleLockAssociation implements INotifyPropertyChanging and INotifyPropertyChanged.
 * Their setters skip equal values, raise PropertyChanging before writing the field and
 * PropertyChanged with the property name after. A DataContext listening to these events learns
 * which entities are about to change and can snapshot them before SubmitChanges.
 * NdeEventScheduleLockAssociation has plain setters and marks no primary key, so LINQ to SQL can
 * read its rows but will refuse to insert, update or delete them through a Table.
 */
using System;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Rows of this table are identified by the pair TableName plus FieldName, since both columns
    /// carry IsPrimaryKey; neither alone is unique to the DataContext's identity map.
    /// </summary>
    [Table(Name = "dbo.MobileFields")]
    public class MobileField : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// One shared, read-only-by-use instance with an empty property name is passed on every
        /// PropertyChanging raise, so no allocation happens per change; listeners learn only that
        /// this entity is about to change, not which member.
        /// </summary>
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        /// <summary>
        /// LINQ to SQL fills this field directly through the Storage setting when it materializes a
        /// row, so loading from the database bypasses the setter and raises no change events.
        /// </summary>
        private string _TableName;

        private string _FieldName;

        private string _DataType;

        /// <summary>
        /// An int defaults to 0, so a new MobileField that never has DisplayOrder set is inserted
        /// with 0 rather than failing the NOT NULL column.
        /// </summary>
        private int _DisplayOrder;

        /// <summary>
        /// Bool? lets the Bit column hold three states: true, false and database NULL.
        /// </summary>
        private global::System.Nullable<bool> _Searchable;

        public MobileField()
        {
        }

        /// <summary>
        /// This column is half of the composite key; changing it on an entity the DataContext
        /// already tracks makes LINQ to SQL throw, because identity members may not change after
        /// attach.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_TableName", DbType = "NVarChar(128) NOT NULL", CanBeNull = false, IsPrimaryKey = true)]

        public string TableName
        {
            get
            {
                return this._TableName;
            }
            set
            {
                // String != compares contents ordinally, so assigning a different string instance
                // with the same text, for example "Cards" over "Cards", raises no events; "cards"
                // over "Cards" does raise them, since case differs.
                if ((this._TableName != value))
                {
                    // PropertyChanging must fire while the field still holds the old value, so a
                    // change tracker can copy the original state before it is overwritten.
                    this.SendPropertyChanging();
                    this._TableName = value;
                    // The literal must match the property name exactly, or bound listeners waiting
                    // for "TableName" will miss the update.
                    this.SendPropertyChanged("TableName");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_FieldName", DbType = "NVarChar(128) NOT NULL", CanBeNull = false, IsPrimaryKey = true)]

        public string FieldName
        {
            get
            {
                return this._FieldName;
            }
            set
            {
                // Same ordinal test as TableName; assigning null over null is equal and raises
                // nothing.
                if ((this._FieldName != value))
                {
                    this.SendPropertyChanging();
                    this._FieldName = value;
                    this.SendPropertyChanged("FieldName");
                }
            }
        }

        /// <summary>
        /// The column allows 40 characters; a longer string is not checked here and only fails when
        /// the database rejects it on SubmitChanges.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DataType", DbType = "NVarChar(40) NOT NULL", CanBeNull = false)]

        public string DataType
        {
            get
            {
                return this._DataType;
            }
            set
            {
                if ((this._DataType != value))
                {
                    this.SendPropertyChanging();
                    this._DataType = value;
                    this.SendPropertyChanged("DataType");
                }
            }
        }

        /// <summary>
        /// No CanBeNull setting is needed because int cannot hold null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DisplayOrder", DbType = "Int NOT NULL")]

        public int DisplayOrder
        {
            get
            {
                return this._DisplayOrder;
            }
            set
            {
                // Integer comparison; re-assigning the current order, for example 3 over 3, leaves
                // the entity unchanged for the tracker.
                if ((this._DisplayOrder != value))
                {
                    this.SendPropertyChanging();
                    this._DisplayOrder = value;
                    this.SendPropertyChanged("DisplayOrder");
                }
            }
        }

        /// <summary>
        /// Bit without NOT NULL, so the column accepts NULL as well as 0 and 1.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Searchable", DbType = "Bit")]

        public global::System.Nullable<bool> Searchable
        {
            get
            {
                return this._Searchable;
            }
            set
            {
                // Nullable comparison treats null and false as different, so changing null to
                // false raises both events, while null to null raises none.
                if ((this._Searchable != value))
                {
                    this.SendPropertyChanging();
                    this._Searchable = value;
                    this.SendPropertyChanged("Searchable");
                }
            }
        }

        /// <summary>
        /// The DataContext subscribes here when it tracks the entity; an entity created with new
        /// has no subscribers until attached or inserted.
        /// </summary>
        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Virtual so a derived entity can intercept change notification; the base raises the event
        /// only when someone has subscribed.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// A fresh PropertyChangedEventArgs is built on each call, carrying the name passed by the
        /// setter.
        /// </summary>
        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Each row is keyed by the database-generated RecordIndex alone; the other columns are
    /// nullable SmallInt or Bit values.
    /// </summary>
    [Table(Name = "dbo.MobileMPStatus")]
    public class MobileMPStatus : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        private int _RecordIndex;

        private global::System.Nullable<short> _MonitorPointID;

        private global::System.Nullable<short> _Status;

        private global::System.Nullable<bool> _Mask;

        private global::System.Nullable<short> _MaskStatus;

        public MobileMPStatus()
        {
        }

        /// <summary>
        /// IsDbGenerated keeps RecordIndex out of INSERT statements, and AutoSync.OnInsert reads
        /// the identity the database assigned back into this property after SubmitChanges inserts
        /// the row.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_RecordIndex", AutoSync = AutoSync.OnInsert, DbType = "Int NOT NULL IDENTITY", IsPrimaryKey = true, IsDbGenerated = true)]

        public int RecordIndex
        {
            get
            {
                return this._RecordIndex;
            }
            // The setter still notifies, so the value LINQ to SQL writes back after an insert goes
            // through the same change path as any other assignment.
            set
            {
                if ((this._RecordIndex != value))
                {
                    this.SendPropertyChanging();
                    this._RecordIndex = value;
                    this.SendPropertyChanged("RecordIndex");
                }
            }
        }

        /// <summary>
        /// Nullable SmallInt maps to short?; a database NULL reads as null rather than 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MonitorPointID", DbType = "SmallInt")]

        public global::System.Nullable<short> MonitorPointID
        {
            get
            {
                return this._MonitorPointID;
            }
            set
            {
                // Short? comparison: null to 5 counts as a change, 5 to 5 does not.
                if ((this._MonitorPointID != value))
                {
                    this.SendPropertyChanging();
                    this._MonitorPointID = value;
                    this.SendPropertyChanged("MonitorPointID");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Status", DbType = "SmallInt")]

        public global::System.Nullable<short> Status
        {
            get
            {
                return this._Status;
            }
            set
            {
                if ((this._Status != value))
                {
                    this.SendPropertyChanging();
                    this._Status = value;
                    this.SendPropertyChanged("Status");
                }
            }
        }

        /// <summary>
        /// Bit column mapped to bool?, so NULL, false and true are all distinct values here.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mask", DbType = "Bit")]

        public global::System.Nullable<bool> Mask
        {
            get
            {
                return this._Mask;
            }
            set
            {
                if ((this._Mask != value))
                {
                    this.SendPropertyChanging();
                    this._Mask = value;
                    this.SendPropertyChanged("Mask");
                }
            }
        }

        /// <summary>
        /// MaskStatus is a separate nullable SmallInt from Status; the setter does not tie one
        /// value to the other.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_MaskStatus", DbType = "SmallInt")]

        public global::System.Nullable<short> MaskStatus
        {
            get
            {
                return this._MaskStatus;
            }
            set
            {
                if ((this._MaskStatus != value))
                {
                    this.SendPropertyChanging();
                    this._MaskStatus = value;
                    this.SendPropertyChanged("MaskStatus");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Each entity class declares its own copy of this helper and its own static args instance
        /// rather than sharing a base class.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Keyed by the identity RecordIndex, so several request rows with the same ScpID can coexist.
    /// </summary>
    [Table(Name = "dbo.MobileMPStatusRequest")]
    public class MobileMPStatusRequest : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        private int _RecordIndex;

        private global::System.Nullable<short> _ScpID;

        private global::System.Nullable<bool> _StatusRequestFlag;

        private global::System.Nullable<System.DateTime> _DateTimeStamp;

        public MobileMPStatusRequest()
        {
        }

        /// <summary>
        /// Same identity mapping as in MobileMPStatus: the value is assigned by the database and
        /// copied back after insert.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_RecordIndex", AutoSync = AutoSync.OnInsert, DbType = "Int NOT NULL IDENTITY", IsPrimaryKey = true, IsDbGenerated = true)]

        public int RecordIndex
        {
            get
            {
                return this._RecordIndex;
            }
            set
            {
                if ((this._RecordIndex != value))
                {
                    this.SendPropertyChanging();
                    this._RecordIndex = value;
                    this.SendPropertyChanged("RecordIndex");
                }
            }
        }

        /// <summary>
        /// Spelled ScpID here and ScpId in MobileSCPStatus; LINQ queries must use the exact
        /// property name of each class.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ScpID", DbType = "SmallInt")]

        public global::System.Nullable<short> ScpID
        {
            get
            {
                return this._ScpID;
            }
            set
            {
                if ((this._ScpID != value))
                {
                    this.SendPropertyChanging();
                    this._ScpID = value;
                    this.SendPropertyChanged("ScpID");
                }
            }
        }

        /// <summary>
        /// Bool? so a request row can hold NULL, false or true in this Bit column.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_StatusRequestFlag", DbType = "Bit")]

        public global::System.Nullable<bool> StatusRequestFlag
        {
            get
            {
                return this._StatusRequestFlag;
            }
            set
            {
                if ((this._StatusRequestFlag != value))
                {
                    this.SendPropertyChanging();
                    this._StatusRequestFlag = value;
                    this.SendPropertyChanged("StatusRequestFlag");
                }
            }
        }

        /// <summary>
        /// The SQL datetime type covers a narrower range than System.DateTime, so a value such as
        /// DateTime.MinValue cannot be stored and fails at SubmitChanges; null maps to database
        /// NULL.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DateTimeStamp", DbType = "DateTime")]

        public global::System.Nullable<System.DateTime> DateTimeStamp
        {
            get
            {
                return this._DateTimeStamp;
            }
            set
            {
                // DateTime? equality compares ticks, so two stamps that differ by a single tick
                // still count as a change.
                if ((this._DateTimeStamp != value))
                {
                    this.SendPropertyChanging();
                    this._DateTimeStamp = value;
                    this.SendPropertyChanged("DateTimeStamp");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Keyed by a database-generated identity like the other status tables, with ScpId, Status and
    /// PrevStatus as nullable shorts.
    /// </summary>
    [Table(Name = "dbo.MobileSCPStatus")]
    public class MobileSCPStatus : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        private int _RecordIndex;

        private global::System.Nullable<short> _ScpId;

        private global::System.Nullable<short> _Status;

        /// <summary>
        /// Stored as its own column; nothing in the setter copies Status into PrevStatus, so
        /// callers set both.
        /// </summary>
        private global::System.Nullable<short> _PrevStatus;

        public MobileSCPStatus()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_RecordIndex", AutoSync = AutoSync.OnInsert, DbType = "Int NOT NULL IDENTITY", IsPrimaryKey = true, IsDbGenerated = true)]

        public int RecordIndex
        {
            get
            {
                return this._RecordIndex;
            }
            set
            {
                // A tracked entity's key member may not change, so assigning RecordIndex on an
                // attached row makes the DataContext throw.
                if ((this._RecordIndex != value))
                {
                    this.SendPropertyChanging();
                    this._RecordIndex = value;
                    this.SendPropertyChanged("RecordIndex");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ScpId", DbType = "SmallInt")]

        public global::System.Nullable<short> ScpId
        {
            get
            {
                return this._ScpId;
            }
            set
            {
                if ((this._ScpId != value))
                {
                    this.SendPropertyChanging();
                    this._ScpId = value;
                    this.SendPropertyChanged("ScpId");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Status", DbType = "SmallInt")]

        public global::System.Nullable<short> Status
        {
            get
            {
                return this._Status;
            }
            set
            {
                if ((this._Status != value))
                {
                    this.SendPropertyChanging();
                    this._Status = value;
                    this.SendPropertyChanged("Status");
                }
            }
        }

        /// <summary>
        /// Nullable like Status; null and 0 are different values to both the setter comparison and
        /// the database.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_PrevStatus", DbType = "SmallInt")]

        public global::System.Nullable<short> PrevStatus
        {
            get
            {
                return this._PrevStatus;
            }
            set
            {
                if ((this._PrevStatus != value))
                {
                    this.SendPropertyChanging();
                    this._PrevStatus = value;
                    this.SendPropertyChanged("PrevStatus");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Maps a single key column; no other column of the table is mapped, so only NDE_SITE_ID is
    /// read or written.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.NdeSite")]
    public class NdeSite : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        private short _NDE_SITE_ID;

        public NdeSite()
        {
        }

        /// <summary>
        /// A plain SmallInt key with no IsDbGenerated, so the caller must supply NDE_SITE_ID before
        /// inserting.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NDE_SITE_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]

        public short NDE_SITE_ID
        {
            get
            {
                return this._NDE_SITE_ID;
            }
            set
            {
                // Short comparison; the default of 0 is treated as a real key value if the entity
                // is inserted without setting it.
                if ((this._NDE_SITE_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NDE_SITE_ID = value;
                    this.SendPropertyChanged("NDE_SITE_ID");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// The identity map resolves rows by Event_ID alone, because only that column carries
    /// IsPrimaryKey; NameSpace_ID is an ordinary required column.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.NdeEventSchedule")]
    public class NdeEventSchedule : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        private short _Event_ID;

        private short _NameSpace_ID;

        private global::System.Nullable<System.DateTime> _StartEvent;

        private global::System.Nullable<System.DateTime> _EndEvent;

        private global::System.Nullable<short> _DaysOfTheWeek;

        private global::System.Nullable<short> _ActionId;

        public NdeEventSchedule()
        {
        }

        /// <summary>
        /// Not database-generated, so Event_ID must be assigned before insert and must not change
        /// once the entity is tracked.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Event_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]

        public short Event_ID
        {
            get
            {
                return this._Event_ID;
            }
            set
            {
                if ((this._Event_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Event_ID = value;
                    this.SendPropertyChanged("Event_ID");
                }
            }
        }

        /// <summary>
        /// Non-null short: a new schedule left unset is written with namespace 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NameSpace_ID", DbType = "SmallInt NOT NULL")]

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

        /// <summary>
        /// StartEvent and EndEvent are independent nullable columns; neither setter checks that
        /// start comes before end.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_StartEvent", DbType = "DateTime")]

        public global::System.Nullable<System.DateTime> StartEvent
        {
            get
            {
                return this._StartEvent;
            }
            set
            {
                // Nullable DateTime comparison: null to a value counts as a change, and so does
                // any value to null.
                if ((this._StartEvent != value))
                {
                    this.SendPropertyChanging();
                    this._StartEvent = value;
                    this.SendPropertyChanged("StartEvent");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_EndEvent", DbType = "DateTime")]

        public global::System.Nullable<System.DateTime> EndEvent
        {
            get
            {
                return this._EndEvent;
            }
            set
            {
                if ((this._EndEvent != value))
                {
                    this.SendPropertyChanging();
                    this._EndEvent = value;
                    this.SendPropertyChanged("EndEvent");
                }
            }
        }

        /// <summary>
        /// Stored as a nullable SmallInt; the setter neither validates nor interprets the number.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DaysOfTheWeek", DbType = "SmallInt")]

        public global::System.Nullable<short> DaysOfTheWeek
        {
            get
            {
                return this._DaysOfTheWeek;
            }
            set
            {
                if ((this._DaysOfTheWeek != value))
                {
                    this.SendPropertyChanging();
                    this._DaysOfTheWeek = value;
                    this.SendPropertyChanged("DaysOfTheWeek");
                }
            }
        }

        /// <summary>
        /// Nullable SmallInt; null here is written to the database as NULL, not 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_ActionId", DbType = "SmallInt")]

        public global::System.Nullable<short> ActionId
        {
            get
            {
                return this._ActionId;
            }
            set
            {
                if ((this._ActionId != value))
                {
                    this.SendPropertyChanging();
                    this._ActionId = value;
                    this.SendPropertyChanged("ActionId");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// No change-notification interfaces and no primary key: LINQ to SQL can query these rows but
    /// rejects inserts, updates and deletes made through this entity type.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.NdeEventScheduleLockAssociations")]
    public class NdeEventScheduleLockAssociation
    {
        // The event namespaces a lock's schedules come from.
        public const short TimeZoneNamespaceId = NameSpaceIdEnum.NdeTimeZone;
        /// <summary>
        /// As const fields, both values are fixed at compile time and copied into any code that
        /// reads them.
        /// </summary>
        public const short HolidayNamespaceId = NameSpaceIdEnum.NdeHoliday;

        /// <summary>
        /// Read straight from the row through Storage, like the other entities' fields.
        /// </summary>
        private short _NdeLock_ID;

        private short _Event_ID;

        private short _Event_NameSpace_ID;

        public NdeEventScheduleLockAssociation()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NdeLock_ID", DbType = "SmallInt NOT NULL")]

        public short NdeLock_ID
        {
            get
            {
                return this._NdeLock_ID;
            }
            // The setter only skips equal values; with no events raised, a DataContext cannot
            // learn about the change from this class.
            set
            {
                if ((this._NdeLock_ID != value))
                {
                    this._NdeLock_ID = value;
                }
            }
        }

        /// <summary>
        /// Together with Event_NameSpace_ID this matches an event by id within a namespace, such as
        /// the time-zone or holiday namespaces named above.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Event_ID", DbType = "SmallInt NOT NULL")]

        public short Event_ID
        {
            get
            {
                return this._Event_ID;
            }
            set
            {
                if ((this._Event_ID != value))
                {
                    this._Event_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Event_NameSpace_ID", DbType = "SmallInt NOT NULL")]

        public short Event_NameSpace_ID
        {
            get
            {
                return this._Event_NameSpace_ID;
            }
            set
            {
                if ((this._Event_NameSpace_ID != value))
                {
                    this._Event_NameSpace_ID = value;
                }
            }
        }
    }

    /// <summary>
    /// The composite key is AccessGroup_ID plus NdeLock_ID, so one access group has at most one row
    /// per lock in the identity map.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.NdeAccessGroupAssignments")]
    public class NdeAccessGroupAssignment : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        private short _AccessGroup_ID;

        private short _NdeLock_ID;

        private short _NdeTimeZone_ID;

        public NdeAccessGroupAssignment()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_AccessGroup_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]

        public short AccessGroup_ID
        {
            get
            {
                return this._AccessGroup_ID;
            }
            set
            {
                if ((this._AccessGroup_ID != value))
                {
                    this.SendPropertyChanging();
                    this._AccessGroup_ID = value;
                    this.SendPropertyChanged("AccessGroup_ID");
                }
            }
        }

        /// <summary>
        /// Second half of the composite key; like AccessGroup_ID, it must be set before insert and
        /// must not change once tracked.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NdeLock_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]

        public short NdeLock_ID
        {
            get
            {
                return this._NdeLock_ID;
            }
            set
            {
                if ((this._NdeLock_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NdeLock_ID = value;
                    this.SendPropertyChanged("NdeLock_ID");
                }
            }
        }

        /// <summary>
        /// The column DbType omits NOT NULL, but the property is a plain short, so an unset value
        /// is written as 0.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_NdeTimeZone_ID", DbType = "SmallInt")]

        public short NdeTimeZone_ID
        {
            get
            {
                return this._NdeTimeZone_ID;
            }
            set
            {
                if ((this._NdeTimeZone_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NdeTimeZone_ID = value;
                    this.SendPropertyChanged("NdeTimeZone_ID");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised with the shared empty args, like every other notifying entity here.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// The key spans all three columns, so the same card can appear once for each distinct pair of
    /// Node_ID and Namespace_ID.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name = "dbo.CardAcrAssignment")]
    public class CardAcrAssignment : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);

        /// <summary>
        /// A long backs the BigInt column, so card numbers beyond the int range fit without
        /// overflow.
        /// </summary>
        private long _Card_Number;

        private short _Node_ID;

        private short _Namespace_ID;

        public CardAcrAssignment()
        {
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Card_Number", DbType = "BigInt NOT NULL", IsPrimaryKey = true)]

        public long Card_Number
        {
            get
            {
                return this._Card_Number;
            }
            set
            {
                // Long comparison; setting the same card number again raises no change events.
                if ((this._Card_Number != value))
                {
                    this.SendPropertyChanging();
                    this._Card_Number = value;
                    this.SendPropertyChanged("Card_Number");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Node_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]

        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Node_ID = value;
                    this.SendPropertyChanged("Node_ID");
                }
            }
        }

        /// <summary>
        /// Third key column; every key member must be set before insert, since none is
        /// database-generated.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Namespace_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]

        public short Namespace_ID
        {
            get
            {
                return this._Namespace_ID;
            }
            set
            {
                if ((this._Namespace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Namespace_ID = value;
                    this.SendPropertyChanged("Namespace_ID");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Called first by every setter in this class so a tracker can record the original key and
        /// values before they change.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// Raised only after the field holds the new value, so handlers reading the property see
        /// the updated value.
        /// </summary>
        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
