/*
 * Time zone and schedule records serialized as data contracts. A PwTimeZone holds an ID, a
 * description and a list of PwSchedule; each schedule repeats the owning TimeZoneID and gives
 * start and stop TimeSpans, an InUse flag, one flag per weekday and three holiday flags. PwPanel
 * carries a list of these time zones.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
	/// <summary>
	/// TimeZone Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwTimeZone
	{
		#region Fields

		private string mTimeZoneID;
		private string mDescription;
		private List<PwSchedule> mPwSchedules;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		[DataMember(Order = 0)]
		public string TimeZoneID
		{
			get { return mTimeZoneID; }
			set { mTimeZoneID = value; }
		}

		[DataMember(Order = 1)]
		public string Description
		{
			get { return mDescription; }
			set { mDescription = value; }
		}

		/// <summary>
		/// With EmitDefaultValue=false a null Schedules list is left out, while an empty list is
		/// still written as an empty element.
		/// </summary>
		[DataMember(Order = 2, EmitDefaultValue = false)]
		public List<PwSchedule> Schedules
		{
			get { return mPwSchedules; }
			set { mPwSchedules = value; }
		}

		#endregion

		#region Methods

		#endregion
	}

	/// <summary>
	/// Schedule Data Contract
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
	public class PwSchedule
	{
		#region Fields

		/// <summary>
		/// This repeats the parent time zone's ID; nothing in these classes keeps it in step with
		/// the PwTimeZone that lists the schedule.
		/// </summary>
		private string mTimeZoneID;
		private TimeSpan mStartTime;
		private TimeSpan mStopTime;
		private bool mInUse;
		private bool mMonday;
		private bool mTuesday;
		private bool mWednesday;
		private bool mThursday;
		private bool mFriday;
		private bool mSaturday;
		private bool mSunday;
		private bool mHoliday1;
		private bool mHoliday2;
		private bool mHoliday3;

		#endregion

		#region Constructors

		#endregion

		#region Properties

		[DataMember(Order = 0)]
		public string TimeZoneID
		{
			get { return mTimeZoneID; }
			set { mTimeZoneID = value; }
		}

		/// <summary>
		/// TimeSpan serializes as an XML duration, so 8:30 becomes PT8H30M; this class does not
		/// check that StopTime follows StartTime or that either stays under 24 hours.
		/// </summary>
		[DataMember(Order = 1)]
		public TimeSpan StartTime
		{
			get { return mStartTime; }
			set { mStartTime = value; }
		}

		[DataMember(Order = 2)]
		public TimeSpan StopTime
		{
			get { return mStopTime; }
			set { mStopTime = value; }
		}

		[DataMember(Order = 3)]
		public bool InUse
		{
			get { return mInUse; }
			set { mInUse = value; }
		}

		/// <summary>
		/// Day flags are independent booleans at Orders 4 to 10 for Monday to Sunday, so a schedule
		/// may cover any subset of days.
		/// </summary>
		[DataMember(Order = 4)]
		public bool Monday
		{
			get { return mMonday; }
			set { mMonday = value; }
		}

		[DataMember(Order = 5)]
		public bool Tuesday
		{
			get { return mTuesday; }
			set { mTuesday = value; }
		}

		[DataMember(Order = 6)]
		public bool Wednesday
		{
			get { return mWednesday; }
			set { mWednesday = value; }
		}

		[DataMember(Order = 7)]
		public bool Thursday
		{
			get { return mThursday; }
			set { mThursday = value; }
		}

		[DataMember(Order = 8)]
		public bool Friday
		{
			get { return mFriday; }
			set { mFriday = value; }
		}

		[DataMember(Order = 9)]
		public bool Saturday
		{
			get { return mSaturday; }
			set { mSaturday = value; }
		}

		[DataMember(Order = 10)]
		public bool Sunday
		{
			get { return mSunday; }
			set { mSunday = value; }
		}

		/// <summary>
		/// Holiday1 to Holiday3 follow the weekdays at Orders 11 to 13; no member of PwSchedule
		/// sets EmitDefaultValue=false, so false flags and zero times are written too.
		/// </summary>
		[DataMember(Order = 11)]
		public bool Holiday1
		{
			get { return mHoliday1; }
			set { mHoliday1 = value; }
		}

		[DataMember(Order = 12)]
		public bool Holiday2
		{
			get { return mHoliday2; }
			set { mHoliday2 = value; }
		}

		[DataMember(Order = 13)]
		public bool Holiday3
		{
			get { return mHoliday3; }
			set { mHoliday3 = value; }
		}

		#endregion

		#region Methods

		#endregion
	}
}
