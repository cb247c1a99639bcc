/*
 * Models scheduled tasks that launch an application. SysTaskRunApp holds the task name, executable
 * path, arguments, two run flags and a SysTaskSchedule. SysTaskSchedule wraps one schedule object
 * and records its kind by comparing the object's exact runtime type. The monthly, weekly, daily
 * and holidays-only schedule classes each keep a RunAt time plus the fields that kind needs. None
 * of the classes validates the values it stores.
 */
using System;

namespace Solrovia.Data.SystemTaskRunApplication
{
    /// <summary>
    /// Different scheduling types, and their parameters
    /// </summary>
    public class SysTaskSchedule
    {
        /// <summary>
        /// Values run from yearly = 0 to holidaysOnly = 4 in declaration order, so reordering the
        /// members changes their numbers.
        /// </summary>
        public enum eSchedulingType { yearly, monthly, weekly, daily, holidaysOnly} ;
        public object _schedObject = null;
        /// <summary>
        /// daily is the fallback. An object whose type matches none of the checks keeps this value.
        /// </summary>
        public eSchedulingType _schedulingType = eSchedulingType.daily;

        /// <summary>
        /// A null schedule throws NullReferenceException at GetType, before anything is stored.
        /// </summary>
        public SysTaskSchedule(object schedule)
        {
            // Init the scheduling type from the type of the schedule object
            Type schedType = schedule.GetType();
            // The checks compare exact types, so a subclass of any of these schedule classes
            // matches none of them and stays daily.
            if(schedType == typeof(Solrovia.Data.SystemTaskRunApplication.YearlySchedule))
                _schedulingType = eSchedulingType.yearly;
            else if (schedule.GetType() == typeof(Solrovia.Data.SystemTaskRunApplication.MonthlySchedule))
                _schedulingType = eSchedulingType.monthly;
            else if (schedule.GetType() == typeof(Solrovia.Data.SystemTaskRunApplication.WeeklySchedule))
                _schedulingType = eSchedulingType.weekly;
            else if (schedule.GetType() == typeof(Solrovia.Data.SystemTaskRunApplication.DailySchedule))
                _schedulingType = eSchedulingType.daily;
            else if (schedule.GetType() == typeof(Solrovia.Data.SystemTaskRunApplication.HolidaysOnlySchedule))
                _schedulingType = eSchedulingType.holidaysOnly;

            // The object is stored even when its type matched nothing, so _schedulingType can
            // disagree with the object's actual type.
            _schedObject = schedule;

        }
    }

    public class MonthlySchedule
	{
        private byte m_day;
        private byte m_recurrent;
        private byte m_startFrom;
        private DateTime m_runAt;

        /// <summary>
        /// Stored through the properties without range checks. A Day of 0 or above 31 is accepted
        /// as given.
        /// </summary>
        public MonthlySchedule(byte day, byte recurrent, byte startFrom, DateTime runAt)
        {
            Day = day;
            Recurrent = recurrent;
            StartFrom = startFrom;
            RunAt = runAt;
        }

        public byte Day
        {
            get { return m_day; }
            set { m_day = value; }
        }

        public byte Recurrent
        {
            get { return m_recurrent; }
            set { m_recurrent = value; }
        }

        public byte StartFrom
        {
            get { return m_startFrom; }
            set { m_startFrom = value; }
        }

        public DateTime RunAt
        {
            get { return m_runAt; }
            set { m_runAt = value; }
        }
	}

    public class WeeklySchedule
    {
        /// <summary>
        /// One byte has room for eight bits. The class stores the mask as given and does not map
        /// bits to days.
        /// </summary>
        private byte m_daysBitmask;
        private DateTime m_runAt;

        public WeeklySchedule(byte daysBits, DateTime runAt)
        {
            DaysBitmask = daysBits;
            RunAt = runAt;
        }

        public byte DaysBitmask
        {
            get { return m_daysBitmask; }
            set { m_daysBitmask = value; }
        }

        public DateTime RunAt
        {
            get { return m_runAt; }
            set { m_runAt = value; }
        }
    }

    public class DailySchedule
    {
        private DateTime m_runAt;
        private bool     m_includeHoliday;
 
        /// <summary>
        /// The includeHols argument becomes IncludeHoliday. RunAt is stored as a full DateTime,
        /// with nothing removed from its date part.
        /// </summary>
        public DailySchedule(DateTime runAt, bool includeHols)
        {
            RunAt = runAt;
            IncludeHoliday = includeHols;
        }

        public DateTime RunAt
        {
            get { return m_runAt; }
            set { m_runAt = value; }
        }

        public bool IncludeHoliday
        {
            get { return m_includeHoliday; }
            set { m_includeHoliday = value; }
        }
    }

    public class HolidaysOnlySchedule
    {
        private DateTime m_runAt;
 
        public HolidaysOnlySchedule(DateTime runAt)
        {
            RunAt = runAt;
        }

        public DateTime RunAt
        {
            get { return m_runAt; }
            set { m_runAt = value; }
        }
    }

    /// <summary>
    /// RunApplication scheduled task
    /// </summary>
    public class SysTaskRunApp
    {
        // MANDATORY members, for all types of scheduled tasks
        public string _taskName;
        public string _exePath;
        /// <summary>
        /// Holds the caller's array reference, so later edits by the caller to its elements show up
        /// here.
        /// </summary>
        public string[] _args;
        public bool _bRunOnActiveServerOnly;
        public bool _bDeleteAfterRun;
        public SysTaskSchedule _schedule;

        /// <summary>
        /// Stores all six values as given. Nothing checks for a null name, path, argument array or
        /// schedule.
        /// </summary>
        public SysTaskRunApp(string taskName, string exePath, string[] args, bool runOnActiveServerOnly, bool deleteAfterRun, SysTaskSchedule schedule)
        {
            _taskName = taskName;
            _exePath = exePath;
            _args = args;
            _bRunOnActiveServerOnly = runOnActiveServerOnly;
            _bDeleteAfterRun = deleteAfterRun;
            _schedule = schedule;
        }
    }
}
