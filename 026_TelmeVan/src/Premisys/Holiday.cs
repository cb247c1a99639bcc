/*
 * Maps dbo.Holiday rows for LINQ to SQL as an AccessUIBase with a fixed namespace id of 11 and its
 * key exposed as Id. Read and Enumerate each open a fresh PremisysDataContext and run their query
 * inside the using block, so the rows are loaded before disposal and come back detached. Every
 * column setter raises PropertyChanging before it writes and PropertyChanged with the property
 * name after, and only when the new value differs.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Holiday")]
    public class Holiday : AccessUIBase, global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// One shared instance with an empty property name is reused for every PropertyChanging
        /// event, so listeners to that event are not told which property is about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(string.Empty);

        private short _Holiday_ID;

        private System.Nullable<short> _DayMask;

        private System.Nullable<System.DateTime> _Holiday_Date;

        private System.Nullable<short> _Duration;

        public override short NamespaceId
        {
            get { return 11; }
        }

        public override short Id
        {
            get { return Holiday_ID; }
        }

        public static Holiday Read(short holidayId)
        {
            Holiday holiday;
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Returns null when no row has this key; Holiday_ID is the primary key, so at most
                // one row can match.
                holiday = db.Holidays.FirstOrDefault(h => h.Holiday_ID == holidayId);
            }
            return holiday;
        }

        public static List<Holiday> Enumerate()
        {
            List<Holiday> list;
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Loads the whole table with no filter or ordering; an empty table gives an empty
                // list, not null.
                list = db.Holidays.ToList();
            }
            return list;
        }

        /// <summary>
        /// Primary key of the row, also returned by Id.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Holiday_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short Holiday_ID
        {
            get
            {
                return this._Holiday_ID;
            }
            set
            {
                // Changing fires before the write and Changed after it, so a Changing listener
                // still sees the old value; assigning an equal value raises neither event.
                if ((this._Holiday_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Holiday_ID = value;
                    this.SendPropertyChanged("Holiday_ID");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DayMask", DbType="SmallInt")]
        public System.Nullable<short> DayMask
        {
            get
            {
                return this._DayMask;
            }
            set
            {
                // Nullable comparison: null and 0 count as different and raise both events, while
                // two nulls do not.
                if ((this._DayMask != value))
                {
                    this.SendPropertyChanging();
                    this._DayMask = value;
                    this.SendPropertyChanged("DayMask");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Holiday_Date", DbType="DateTime")]
        public System.Nullable<System.DateTime> Holiday_Date
        {
            get
            {
                return this._Holiday_Date;
            }
            set
            {
                if ((this._Holiday_Date != value))
                {
                    this.SendPropertyChanging();
                    this._Holiday_Date = value;
                    this.SendPropertyChanged("Holiday_Date");
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Duration", DbType="SmallInt")]
        public System.Nullable<short> Duration
        {
            get
            {
                return this._Duration;
            }
            set
            {
                if ((this._Duration != value))
                {
                    this.SendPropertyChanging();
                    this._Duration = value;
                    this.SendPropertyChanged("Duration");
                }
            }
        }

        public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected virtual void SendPropertyChanging()
        {
            // The event is null when nothing is subscribed, so the check keeps the setters from
            // throwing.
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(string propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                // A new args object is made on each call because it carries the property name.
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

}
