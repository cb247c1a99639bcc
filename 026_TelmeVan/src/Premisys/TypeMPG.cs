/*
 * Maps one row of the dbo.TypeMPG table for LINQ to SQL. The row has a BigInt key and twenty-two
 * nullable SmallInt columns, and is tied one-to-one to a TransactionHeader whose Transaction_ID is
 * both this row's primary key and its foreign key. Every column setter compares the new value with
 * the stored one, raises PropertyChanging, stores the value, then raises PropertyChanged with the
 * property name, so a subscribing DataContext can record original values before an edit. The
 * TransactionHeader property keeps both ends of the link and the key in step, which is why the
 * Transaction_ID setter refuses changes once a header is attached.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    using System.ComponentModel;
    using System;
    
    
    /// <summary>
    /// The TableAttribute binds the class to dbo.TypeMPG. Each ColumnAttribute below names its
    /// backing field through Storage, so rows read from the database are written straight into the
    /// fields and raise no change events.
    /// </summary>
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeMPG")]
    public class TypeMPG : INotifyPropertyChanging, INotifyPropertyChanged
    {
        
        /// <summary>
        /// One shared instance with an empty property name serves every PropertyChanging
        /// notification, so nothing is allocated per edit. Listeners learn only that something on
        /// this object is about to change, not which property.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        /// <summary>
        /// Holds the key. It is written by the Transaction_ID setter and also directly by the
        /// TransactionHeader setter, which skips the guard in Transaction_ID.
        /// </summary>
        private long _Transaction_ID;
        
        private System.Nullable<short> _Mask_Count;
        
        private System.Nullable<short> _NumActiveMonitorPoints;
        
        /// <summary>
        /// Ten MP fields and, further down, ten Type fields follow, each a nullable smallint column
        /// with the same change-notifying property; null stands for a database NULL.
        /// </summary>
        private System.Nullable<short> _MP1;
        
        private System.Nullable<short> _MP2;
        
        private System.Nullable<short> _MP3;
        
        private System.Nullable<short> _MP4;
        
        private System.Nullable<short> _MP5;
        
        private System.Nullable<short> _MP6;
        
        private System.Nullable<short> _MP7;
        
        private System.Nullable<short> _MP8;
        
        private System.Nullable<short> _MP9;
        
        private System.Nullable<short> _MP10;
        
        private System.Nullable<short> _Type1;
        
        private System.Nullable<short> _Type2;
        
        private System.Nullable<short> _Type3;
        
        private System.Nullable<short> _Type4;
        
        private System.Nullable<short> _Type5;
        
        private System.Nullable<short> _Type6;
        
        private System.Nullable<short> _Type7;
        
        private System.Nullable<short> _Type8;
        
        private System.Nullable<short> _Type9;
        
        private System.Nullable<short> _Type10;
        
        /// <summary>
        /// Reference to the header row. Its HasLoadedOrAssignedValue flag decides whether the key
        /// may still be set by hand.
        /// </summary>
        private EntityRef<TransactionHeader> _TransactionHeader;
        
        public TypeMPG()
        {
            // The default struct has no loaded or assigned value, so Transaction_ID stays writable
            // until a header is attached or loaded.
            this._TransactionHeader = default(EntityRef<TransactionHeader>);
        }
        
        /// <summary>
        /// BigInt NOT NULL primary key; through the association below it must equal the attached
        /// header's Transaction_ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                // Writing the value already stored does nothing: no exception and no events, even
                // when a header is attached.
                if ((this._Transaction_ID != value))
                {
					// Once a header has been loaded or assigned, the key has to come from it;
					// changing it here would make the key and the reference disagree, so the
					// setter throws instead.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
                    // PropertyChanging fires before the field is written so a tracker can take a
                    // snapshot of the old value; in the other order it would capture the new one.
                    this.SendPropertyChanging();
                    this._Transaction_ID = value;
                    this.SendPropertyChanged("Transaction_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mask_Count", DbType="SmallInt")]
        public System.Nullable<short> Mask_Count
        {
            get
            {
                return this._Mask_Count;
            }
            set
            {
                // The nullable comparison is lifted: null against null counts as equal and raises
                // nothing, while null to 5 or 5 to null counts as a change.
                if ((this._Mask_Count != value))
                {
                    this.SendPropertyChanging();
                    this._Mask_Count = value;
                    this.SendPropertyChanged("Mask_Count");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumActiveMonitorPoints", DbType="SmallInt")]
        public System.Nullable<short> NumActiveMonitorPoints
        {
            get
            {
                return this._NumActiveMonitorPoints;
            }
            set
            {
                if ((this._NumActiveMonitorPoints != value))
                {
                    this.SendPropertyChanging();
                    this._NumActiveMonitorPoints = value;
                    this.SendPropertyChanged("NumActiveMonitorPoints");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP1", DbType="SmallInt")]
        public System.Nullable<short> MP1
        {
            get
            {
                return this._MP1;
            }
            set
            {
                if ((this._MP1 != value))
                {
                    this.SendPropertyChanging();
                    this._MP1 = value;
                    this.SendPropertyChanged("MP1");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP2", DbType="SmallInt")]
        public System.Nullable<short> MP2
        {
            get
            {
                return this._MP2;
            }
            set
            {
                if ((this._MP2 != value))
                {
                    this.SendPropertyChanging();
                    this._MP2 = value;
                    this.SendPropertyChanged("MP2");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP3", DbType="SmallInt")]
        public System.Nullable<short> MP3
        {
            get
            {
                return this._MP3;
            }
            set
            {
                if ((this._MP3 != value))
                {
                    this.SendPropertyChanging();
                    this._MP3 = value;
                    this.SendPropertyChanged("MP3");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP4", DbType="SmallInt")]
        public System.Nullable<short> MP4
        {
            get
            {
                return this._MP4;
            }
            set
            {
                if ((this._MP4 != value))
                {
                    this.SendPropertyChanging();
                    this._MP4 = value;
                    this.SendPropertyChanged("MP4");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP5", DbType="SmallInt")]
        public System.Nullable<short> MP5
        {
            get
            {
                return this._MP5;
            }
            set
            {
                if ((this._MP5 != value))
                {
                    this.SendPropertyChanging();
                    this._MP5 = value;
                    this.SendPropertyChanged("MP5");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP6", DbType="SmallInt")]
        public System.Nullable<short> MP6
        {
            get
            {
                return this._MP6;
            }
            set
            {
                if ((this._MP6 != value))
                {
                    this.SendPropertyChanging();
                    this._MP6 = value;
                    this.SendPropertyChanged("MP6");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP7", DbType="SmallInt")]
        public System.Nullable<short> MP7
        {
            get
            {
                return this._MP7;
            }
            set
            {
                if ((this._MP7 != value))
                {
                    this.SendPropertyChanging();
                    this._MP7 = value;
                    this.SendPropertyChanged("MP7");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP8", DbType="SmallInt")]
        public System.Nullable<short> MP8
        {
            get
            {
                return this._MP8;
            }
            set
            {
                if ((this._MP8 != value))
                {
                    this.SendPropertyChanging();
                    this._MP8 = value;
                    this.SendPropertyChanged("MP8");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP9", DbType="SmallInt")]
        public System.Nullable<short> MP9
        {
            get
            {
                return this._MP9;
            }
            set
            {
                if ((this._MP9 != value))
                {
                    this.SendPropertyChanging();
                    this._MP9 = value;
                    this.SendPropertyChanged("MP9");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MP10", DbType="SmallInt")]
        public System.Nullable<short> MP10
        {
            get
            {
                return this._MP10;
            }
            set
            {
                if ((this._MP10 != value))
                {
                    this.SendPropertyChanging();
                    this._MP10 = value;
                    this.SendPropertyChanged("MP10");
                }
            }
        }
        
        /// <summary>
        /// The Type columns repeat the compare, notify, store, notify sequence; assigning the value
        /// already held raises no events.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type1", DbType="SmallInt")]
        public System.Nullable<short> Type1
        {
            get
            {
                return this._Type1;
            }
            set
            {
                if ((this._Type1 != value))
                {
                    this.SendPropertyChanging();
                    this._Type1 = value;
                    this.SendPropertyChanged("Type1");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type2", DbType="SmallInt")]
        public System.Nullable<short> Type2
        {
            get
            {
                return this._Type2;
            }
            set
            {
                if ((this._Type2 != value))
                {
                    this.SendPropertyChanging();
                    this._Type2 = value;
                    this.SendPropertyChanged("Type2");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type3", DbType="SmallInt")]
        public System.Nullable<short> Type3
        {
            get
            {
                return this._Type3;
            }
            set
            {
                if ((this._Type3 != value))
                {
                    this.SendPropertyChanging();
                    this._Type3 = value;
                    this.SendPropertyChanged("Type3");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type4", DbType="SmallInt")]
        public System.Nullable<short> Type4
        {
            get
            {
                return this._Type4;
            }
            set
            {
                if ((this._Type4 != value))
                {
                    this.SendPropertyChanging();
                    this._Type4 = value;
                    this.SendPropertyChanged("Type4");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type5", DbType="SmallInt")]
        public System.Nullable<short> Type5
        {
            get
            {
                return this._Type5;
            }
            set
            {
                if ((this._Type5 != value))
                {
                    this.SendPropertyChanging();
                    this._Type5 = value;
                    this.SendPropertyChanged("Type5");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type6", DbType="SmallInt")]
        public System.Nullable<short> Type6
        {
            get
            {
                return this._Type6;
            }
            set
            {
                if ((this._Type6 != value))
                {
                    this.SendPropertyChanging();
                    this._Type6 = value;
                    this.SendPropertyChanged("Type6");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type7", DbType="SmallInt")]
        public System.Nullable<short> Type7
        {
            get
            {
                return this._Type7;
            }
            set
            {
                if ((this._Type7 != value))
                {
                    this.SendPropertyChanging();
                    this._Type7 = value;
                    this.SendPropertyChanged("Type7");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type8", DbType="SmallInt")]
        public System.Nullable<short> Type8
        {
            get
            {
                return this._Type8;
            }
            set
            {
                if ((this._Type8 != value))
                {
                    this.SendPropertyChanging();
                    this._Type8 = value;
                    this.SendPropertyChanged("Type8");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type9", DbType="SmallInt")]
        public System.Nullable<short> Type9
        {
            get
            {
                return this._Type9;
            }
            set
            {
                if ((this._Type9 != value))
                {
                    this.SendPropertyChanging();
                    this._Type9 = value;
                    this.SendPropertyChanged("Type9");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Type10", DbType="SmallInt")]
        public System.Nullable<short> Type10
        {
            get
            {
                return this._Type10;
            }
            set
            {
                if ((this._Type10 != value))
                {
                    this.SendPropertyChanging();
                    this._Type10 = value;
                    this.SendPropertyChanged("Type10");
                }
            }
        }
        
        /// <summary>
        /// One-to-one foreign key association on Transaction_ID. With DeleteOnNull=true, LINQ to
        /// SQL deletes this row on submit when the header is set to null; DeleteRule records
        /// CASCADE for the database schema.
        /// </summary>
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeMPG", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteRule="CASCADE", DeleteOnNull=true)]
        public TransactionHeader TransactionHeader
        {
            get
            {
                return this._TransactionHeader.Entity;
            }
            set
            {
                // The old header is captured before anything changes so it can be unlinked
                // afterwards.
                TransactionHeader previousValue = this._TransactionHeader.Entity;
                // The second test makes the first assignment run even when the old and new values
                // are both null, so the reference becomes marked as assigned.
                if (((previousValue != value) 
                            || (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
                {
                    this.SendPropertyChanging();
                    if ((previousValue != null))
                    {
                        // This side is cleared before the old header's TypeMPG is set to null, so
                        // by then this object no longer points at that header.
                        this._TransactionHeader.Entity = null;
                        previousValue.TypeMPG = null;
                    }
                    this._TransactionHeader.Entity = value;
                    if ((value != null))
                    {
                        // Setting the back reference keeps both ends of the one-to-one link
                        // consistent in memory.
                        value.TypeMPG = this;
                        // The key goes straight to the field and not through Transaction_ID,
                        // because HasLoadedOrAssignedValue is now true and that setter would
                        // throw. Example: attaching a header whose Transaction_ID is 42 sets
                        // _Transaction_ID to 42 without a separate Transaction_ID event.
                        this._Transaction_ID = value.Transaction_ID;
                    }
                    else
                    {
                        // With no header the key falls back to 0, the default for long.
                        this._Transaction_ID = default(long);
                    }
                    // Only TransactionHeader is named here; listeners get no PropertyChanged for
                    // Transaction_ID even though the key moved.
                    this.SendPropertyChanged("TransactionHeader");
                }
            }
        }
        
        public event PropertyChangingEventHandler PropertyChanging;
        
        public event PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Raises PropertyChanging with the shared empty-name arguments and does nothing when no
        /// handler is attached; it is virtual, so a subclass can change how notifications go out.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }
        
        /// <summary>
        /// Builds new arguments on each call because the property name differs each time; with no
        /// handler attached nothing is raised.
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
