namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Collections.Generic;
    using System.Linq;
    using System.Linq.Expressions;
    using System.ComponentModel;
    using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TimeZoneInterval")]
	public class TimeZoneInterval : AccessUIBase, System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	{
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		private short _Interval_ID;
		
		private short _TimeZone_ID;
		
		private short _DayMask;
		
		private System.Nullable<System.DateTime> _StartTime;
		
		private System.Nullable<System.DateTime> _EndTime;
		
		private bool _Enable;

		public TimeZoneInterval()
		{
		}


		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Interval_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Interval_ID
		{
			get
			{
				return this._Interval_ID;
			}
			set
			{
				if ((this._Interval_ID != value))
				{
					this.SendPropertyChanging();
					this._Interval_ID = value;
					this.SendPropertyChanged("Interval_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short TimeZone_ID
		{
			get
			{
				return this._TimeZone_ID;
			}
			set
			{
				if ((this._TimeZone_ID != value))
				{
					this.SendPropertyChanging();
					this._TimeZone_ID = value;
					this.SendPropertyChanged("TimeZone_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DayMask", DbType="SmallInt NOT NULL")]
		public short DayMask
		{
			get
			{
				return this._DayMask;
			}
			set
			{
				if ((this._DayMask != value))
				{
					this.SendPropertyChanging();
					this._DayMask = value;
					this.SendPropertyChanged("DayMask");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StartTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> StartTime
		{
			get
			{
				return this._StartTime;
			}
			set
			{
				if ((this._StartTime != value))
				{
					this.SendPropertyChanging();
					this._StartTime = value;
					this.SendPropertyChanged("StartTime");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EndTime", DbType="DateTime")]
		public System.Nullable<System.DateTime> EndTime
		{
			get
			{
				return this._EndTime;
			}
			set
			{
				if ((this._EndTime != value))
				{
					this.SendPropertyChanging();
					this._EndTime = value;
					this.SendPropertyChanged("EndTime");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enable", DbType="Bit NOT NULL")]
		public bool Enable
		{
			get
			{
				return this._Enable;
			}
			set
			{
				if ((this._Enable != value))
				{
					this.SendPropertyChanging();
					this._Enable = value;
					this.SendPropertyChanged("Enable");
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
		#pragma warning restore 1591

    public override short NamespaceId
    {
      get
      {
        return 13;
      }
    }

    public override short Id
    {
      get
      {
        return Interval_ID;
      }
    }

    [Localizable(false)]
    public override string ToString()
    {
      List<string> weekDayNames = new List<string>();

      if (Days.Contains(DayOfWeek.Sunday))
        weekDayNames.Add(DayOfWeek.Sunday.ToString());
      if (Days.Contains(DayOfWeek.Monday))
        weekDayNames.Add(DayOfWeek.Monday.ToString());
      if (Days.Contains(DayOfWeek.Tuesday))
        weekDayNames.Add(DayOfWeek.Tuesday.ToString());
      if (Days.Contains(DayOfWeek.Wednesday))
        weekDayNames.Add(DayOfWeek.Wednesday.ToString());
      if (Days.Contains(DayOfWeek.Thursday))
        weekDayNames.Add(DayOfWeek.Thursday.ToString());
      if (Days.Contains(DayOfWeek.Friday))
        weekDayNames.Add(DayOfWeek.Friday.ToString());
      if (Days.Contains(DayOfWeek.Saturday))
        weekDayNames.Add(DayOfWeek.Saturday.ToString());

      return string.Join(", ", weekDayNames.ToArray());

    }

    public List<DayOfWeek> Days
    {
      get
      {
        List<DayOfWeek> dayList = new List<DayOfWeek>();
        using (PremisysDataContext context = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
        {
          var days = context.DayFlags.Where(day => (DayMask & day.DayFlag1) == day.DayFlag1).OrderBy(day => day.DayFlag1).Select(day => day.Name).ToList();
          foreach (string dayName in days)
          {
            dayList.Add((DayOfWeek)Enum.Parse(typeof(DayOfWeek), dayName));
          }
        }

        return dayList;
      }
    }

    public List<Holiday> Holidays
    {
      get
      {
        List<Holiday> holidays = null;
        using (PremisysDataContext context = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
        {
          List<short> holidayTypesChecked = new List<short>();

          if ((short)(DayMask & 256) == 256)
          {
            holidayTypesChecked.Add((short)256);
          }

          if ((short)(DayMask & 512) == 512)
          {
            holidayTypesChecked.Add((short)512);
          }

          if ((short)(DayMask & 1024) == 1024)
          {
            holidayTypesChecked.Add((short)1024);
          }

          if ((short)(DayMask & 2048) == 2048)
          {
            holidayTypesChecked.Add((short)2048);
          }

          if ((short)(DayMask & 4096) == 4096)
          {
            holidayTypesChecked.Add((short)4096);
          }

          if ((short)(DayMask & 8192) == 8192)
          {
            holidayTypesChecked.Add((short)8192);
          }

          if ((short)(DayMask & 16384) == 16384)
          {
            holidayTypesChecked.Add((short)16384);
          }

          holidays = context.Holidays.Where(holiday => holidayTypesChecked.Contains(holiday.DayMask.Value)).ToList();
        }

        return holidays;
      }
    }

    public static System.Collections.Generic.List<TimeZoneInterval> Enumerate()
    {
      List<TimeZoneInterval> timeZoneIntervals = null;
      using (PremisysDataContext context = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
      {
        timeZoneIntervals = context.TimeZoneIntervals.ToList<TimeZoneInterval>();
      }
      return timeZoneIntervals;
    }

    public static TimeZoneInterval Read(short intervalId)
    {
      TimeZoneInterval timeZoneInterval = null;

      using (PremisysDataContext context = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
      {
        timeZoneInterval = context.TimeZoneIntervals
              .FirstOrDefault(tzi => tzi.Interval_ID == intervalId);
      }

      return timeZoneInterval;
    }
  }
}
#pragma warning restore 1591
