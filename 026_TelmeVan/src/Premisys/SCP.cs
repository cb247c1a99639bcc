/*
 * A LINQ to SQL entity for the dbo.SCP table, extended with data-access helpers that look up
 * related rows by SCP id. Each mapped column property is backed by a private field, and its setter
 * raises PropertyChanging and PropertyChanged only when the new value differs from the stored one,
 * so a DataContext can track edits. The helper methods follow one pattern: open a data context,
 * run a query filtered on an SCP id, materialize the results with ToList or a single-row operator
 * inside the using block, and return them after the context is disposed. Instance helpers pass the
 * object's own SCP_ID to a static overload. Equality, hashing and the Id override all rest on
 * SCP_ID alone.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	[Table(Name="dbo.SCP")]
	public partial class SCP : AccessUIBase, System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	{
        /// <summary>
        /// One instance is reused for every PropertyChanging raise, so setters allocate nothing for
        /// that event, and handlers always receive an empty property name rather than the name of
        /// the property being changed.
        /// </summary>
        private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);
		
		private System.Nullable<int> _PollDelay;

		/// <summary>
		/// Primary key value. It feeds Id, Equals, GetHashCode and every instance query below,
		/// which filter on it when they run.
		/// </summary>
		private short _SCP_ID;
		
		private System.Nullable<short> _PhysicalAddress;
		
		private System.Nullable<short> _RetryCount;
		
		private string _CommString;
		
		private string _PswdString;
		
		private System.Nullable<int> _OfflineTime;
		
		private System.Nullable<short> _AltPortNumber;
		
		private System.Nullable<short> _AltPortEnable;
		
		private System.Nullable<short> _AltPortCommAccess;
		
		private System.Nullable<short> _AltPortRetryCount;
		
		private System.Nullable<int> _AltPortPollDelay;
		
		private string _AltPortCommString;

		private System.Nullable<short> _SCPType_ID;
		
		private short _Channel_ID;
		
		private System.Nullable<short> _MSPPort;
		
		private System.Nullable<short> _SIODriver;
		
		private System.Nullable<short> _MSPReplyTimeout;
		
		private System.Nullable<int> _MSPBaudRate;
		
		private System.Nullable<short> _SITE_ID;
		
		private System.Nullable<short> _CardDataBase_ID;
		
		private System.Nullable<short> _Memory_ID;
		
		private System.Nullable<int> _TransactionLimit;

		private System.Nullable<short> _RedundantChannel_ID;
		
		private System.Nullable<bool> _IsDownstreamEnabled;

		private System.Nullable<bool> _ResetRequired;
		
		private System.Nullable<bool> _DownloadRequired;

		private short _AddressingMode;
		
		private bool _IsPolling;

		private string _TimeZoneRegionId;

		/// <summary>
		/// Constant returned by the NamespaceId override for every SCP instance.
		/// </summary>
		private const short _namespaceId = 5;

		public SCP()
		{
		}

		/// <summary>
		/// Every mapped property follows this pattern: compare, raise PropertyChanging while the
		/// old value is still stored, assign, then raise PropertyChanged with the property name.
		/// Assigning an equal value raises nothing, and two nulls compare equal for the Nullable
		/// fields, so setting null over null is also silent.
		/// </summary>
		[Column(Storage="_PollDelay", DbType="Int")]
		public System.Nullable<int> PollDelay
		{
			get
			{
				return this._PollDelay;
			}
			set
			{
				if ((this._PollDelay != value))
				{
					this.SendPropertyChanging();
					this._PollDelay = value;
					this.SendPropertyChanged("PollDelay");
				}
			}
		}
		
		/// <summary>
		/// Key column. Changing it on an object changes the result of Equals and GetHashCode, so an
		/// SCP already placed in a hash-based collection will not be found there after SCP_ID is
		/// reassigned.
		/// </summary>
		[Column(Storage="_SCP_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				if ((this._SCP_ID != value))
				{
					this.SendPropertyChanging();
					this._SCP_ID = value;
					this.SendPropertyChanged("SCP_ID");
				}
			}
		}
		
		[Column(Storage="_PhysicalAddress", DbType="SmallInt")]
		public System.Nullable<short> PhysicalAddress
		{
			get
			{
				return this._PhysicalAddress;
			}
			set
			{
				if ((this._PhysicalAddress != value))
				{
					this.SendPropertyChanging();
					this._PhysicalAddress = value;
					this.SendPropertyChanged("PhysicalAddress");
				}
			}
		}
		
		[Column(Storage="_RetryCount", DbType="SmallInt")]
		public System.Nullable<short> RetryCount
		{
			get
			{
				return this._RetryCount;
			}
			set
			{
				if ((this._RetryCount != value))
				{
					this.SendPropertyChanging();
					this._RetryCount = value;
					this.SendPropertyChanged("RetryCount");
				}
			}
		}
		
		/// <summary>
		/// Fixed-length NChar(32) column. In SQL Server, values read back are padded with spaces to
		/// 32 characters. The setter's != is an ordinal string comparison, so assigning an unpadded
		/// string over the padded one counts as a change.
		/// </summary>
		[Column(Storage="_CommString", DbType="NChar(32)")]
		public string CommString
		{
			get
			{
				return this._CommString;
			}
			set
			{
				if ((this._CommString != value))
				{
					this.SendPropertyChanging();
					this._CommString = value;
					this.SendPropertyChanged("CommString");
				}
			}
		}
		
		/// <summary>
		/// The 16-character limit comes from the column type and is enforced by the database on
		/// submit, not by this setter.
		/// </summary>
		[Column(Storage="_PswdString", DbType="NVarChar(16)")]
		public string PswdString
		{
			get
			{
				return this._PswdString;
			}
			set
			{
				if ((this._PswdString != value))
				{
					this.SendPropertyChanging();
					this._PswdString = value;
					this.SendPropertyChanged("PswdString");
				}
			}
		}
		
		[Column(Storage="_OfflineTime", DbType="Int")]
		public System.Nullable<int> OfflineTime
		{
			get
			{
				return this._OfflineTime;
			}
			set
			{
				if ((this._OfflineTime != value))
				{
					this.SendPropertyChanging();
					this._OfflineTime = value;
					this.SendPropertyChanged("OfflineTime");
				}
			}
		}
		
		[Column(Storage="_AltPortNumber", DbType="SmallInt")]
		public System.Nullable<short> AltPortNumber
		{
			get
			{
				return this._AltPortNumber;
			}
			set
			{
				if ((this._AltPortNumber != value))
				{
					this.SendPropertyChanging();
					this._AltPortNumber = value;
					this.SendPropertyChanged("AltPortNumber");
				}
			}
		}
		
		[Column(Storage="_AltPortEnable", DbType="SmallInt")]
		public System.Nullable<short> AltPortEnable
		{
			get
			{
				return this._AltPortEnable;
			}
			set
			{
				if ((this._AltPortEnable != value))
				{
					this.SendPropertyChanging();
					this._AltPortEnable = value;
					this.SendPropertyChanged("AltPortEnable");
				}
			}
		}
		
		[Column(Storage="_AltPortCommAccess", DbType="SmallInt")]
		public System.Nullable<short> AltPortCommAccess
		{
			get
			{
				return this._AltPortCommAccess;
			}
			set
			{
				if ((this._AltPortCommAccess != value))
				{
					this.SendPropertyChanging();
					this._AltPortCommAccess = value;
					this.SendPropertyChanged("AltPortCommAccess");
				}
			}
		}
		
		[Column(Storage="_AltPortRetryCount", DbType="SmallInt")]
		public System.Nullable<short> AltPortRetryCount
		{
			get
			{
				return this._AltPortRetryCount;
			}
			set
			{
				if ((this._AltPortRetryCount != value))
				{
					this.SendPropertyChanging();
					this._AltPortRetryCount = value;
					this.SendPropertyChanged("AltPortRetryCount");
				}
			}
		}
		
		[Column(Storage="_AltPortPollDelay", DbType="Int")]
		public System.Nullable<int> AltPortPollDelay
		{
			get
			{
				return this._AltPortPollDelay;
			}
			set
			{
				if ((this._AltPortPollDelay != value))
				{
					this.SendPropertyChanging();
					this._AltPortPollDelay = value;
					this.SendPropertyChanged("AltPortPollDelay");
				}
			}
		}
		
		[Column(Storage="_AltPortCommString", DbType="NChar(32)")]
		public string AltPortCommString
		{
			get
			{
				return this._AltPortCommString;
			}
			set
			{
				if ((this._AltPortCommString != value))
				{
					this.SendPropertyChanging();
					this._AltPortCommString = value;
					this.SendPropertyChanged("AltPortCommString");
				}
			}
		}
		
		[Column(Storage="_SCPType_ID", DbType="SmallInt")]
		public System.Nullable<short> SCPType_ID
		{
			get
			{
				return this._SCPType_ID;
			}
			set
			{
				if ((this._SCPType_ID != value))
				{
					this.SendPropertyChanging();
					this._SCPType_ID = value;
					this.SendPropertyChanged("SCPType_ID");
				}
			}
		}
		
		/// <summary>
		/// Non-nullable short, so a newly constructed SCP holds 0 here until a value is assigned.
		/// </summary>
		[Column(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
		{
			get
			{
				return this._Channel_ID;
			}
			set
			{
				if ((this._Channel_ID != value))
				{
					this.SendPropertyChanging();
					this._Channel_ID = value;
					this.SendPropertyChanged("Channel_ID");
				}
			}
		}
		
		[Column(Storage="_MSPPort", DbType="SmallInt")]
		public System.Nullable<short> MSPPort
		{
			get
			{
				return this._MSPPort;
			}
			set
			{
				if ((this._MSPPort != value))
				{
					this.SendPropertyChanging();
					this._MSPPort = value;
					this.SendPropertyChanged("MSPPort");
				}
			}
		}
		
		[Column(Storage="_SIODriver", DbType="SmallInt")]
		public System.Nullable<short> SIODriver
		{
			get
			{
				return this._SIODriver;
			}
			set
			{
				if ((this._SIODriver != value))
				{
					this.SendPropertyChanging();
					this._SIODriver = value;
					this.SendPropertyChanged("SIODriver");
				}
			}
		}
		
		[Column(Storage="_MSPReplyTimeout", DbType="SmallInt")]
		public System.Nullable<short> MSPReplyTimeout
		{
			get
			{
				return this._MSPReplyTimeout;
			}
			set
			{
				if ((this._MSPReplyTimeout != value))
				{
					this.SendPropertyChanging();
					this._MSPReplyTimeout = value;
					this.SendPropertyChanged("MSPReplyTimeout");
				}
			}
		}
		
		[Column(Storage="_MSPBaudRate", DbType="Int")]
		public System.Nullable<int> MSPBaudRate
		{
			get
			{
				return this._MSPBaudRate;
			}
			set
			{
				if ((this._MSPBaudRate != value))
				{
					this.SendPropertyChanging();
					this._MSPBaudRate = value;
					this.SendPropertyChanged("MSPBaudRate");
				}
			}
		}
		
		[Column(Storage="_SITE_ID", DbType="SmallInt")]
		public System.Nullable<short> SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				if ((this._SITE_ID != value))
				{
					this.SendPropertyChanging();
					this._SITE_ID = value;
					this.SendPropertyChanged("SITE_ID");
				}
			}
		}
		
		[Column(Storage="_CardDataBase_ID", DbType="SmallInt")]
		public System.Nullable<short> CardDataBase_ID
		{
			get
			{
				return this._CardDataBase_ID;
			}
			set
			{
				if ((this._CardDataBase_ID != value))
				{
					this.SendPropertyChanging();
					this._CardDataBase_ID = value;
					this.SendPropertyChanged("CardDataBase_ID");
				}
			}
		}
		
		[Column(Storage="_Memory_ID", DbType="SmallInt")]
		public System.Nullable<short> Memory_ID
		{
			get
			{
				return this._Memory_ID;
			}
			set
			{
				if ((this._Memory_ID != value))
				{
					this.SendPropertyChanging();
					this._Memory_ID = value;
					this.SendPropertyChanged("Memory_ID");
				}
			}
		}
		
		[Column(Storage="_TransactionLimit", DbType="Int")]
		public System.Nullable<int> TransactionLimit
		{
			get
			{
				return this._TransactionLimit;
			}
			set
			{
				if ((this._TransactionLimit != value))
				{
					this.SendPropertyChanging();
					this._TransactionLimit = value;
					this.SendPropertyChanged("TransactionLimit");
				}
			}
		}
		
		[Column(Storage="_RedundantChannel_ID", DbType="SmallInt")]
		public System.Nullable<short> RedundantChannel_ID
		{
			get
			{
				return this._RedundantChannel_ID;
			}
			set
			{
				if ((this._RedundantChannel_ID != value))
				{
					this.SendPropertyChanging();
					this._RedundantChannel_ID = value;
					this.SendPropertyChanged("RedundantChannel_ID");
				}
			}
		}
		
		[Column(Storage="_IsDownstreamEnabled", DbType="Bit")]
		public System.Nullable<bool> IsDownstreamEnabled
		{
			get
			{
				return this._IsDownstreamEnabled;
			}
			set
			{
				if ((this._IsDownstreamEnabled != value))
				{
					this.SendPropertyChanging();
					this._IsDownstreamEnabled = value;
					this.SendPropertyChanged("IsDownstreamEnabled");
				}
			}
		}
		
		[Column(Storage="_ResetRequired", DbType="Bit")]
		public System.Nullable<bool> ResetRequired
		{
			get
			{
				return this._ResetRequired;
			}
			set
			{
				if ((this._ResetRequired != value))
				{
					this.SendPropertyChanging();
					this._ResetRequired = value;
					this.SendPropertyChanged("ResetRequired");
				}
			}
		}
		
		[Column(Storage="_DownloadRequired", DbType="Bit")]
		public System.Nullable<bool> DownloadRequired
		{
			get
			{
				return this._DownloadRequired;
			}
			set
			{
				if ((this._DownloadRequired != value))
				{
					this.SendPropertyChanging();
					this._DownloadRequired = value;
					this.SendPropertyChanged("DownloadRequired");
				}
			}
		}
		
		/// <summary>
		/// Declared NOT NULL and typed as plain short, so it defaults to 0 on a new instance, like
		/// Channel_ID.
		/// </summary>
		[Column(Storage="_AddressingMode", DbType="SmallInt NOT NULL")]
		public short AddressingMode
		{
			get
			{
				return this._AddressingMode;
			}
			set
			{
				if ((this._AddressingMode != value))
				{
					this.SendPropertyChanging();
					this._AddressingMode = value;
					this.SendPropertyChanged("AddressingMode");
				}
			}
		}
		
		/// <summary>
		/// Written through the static Polling method, which loads the row, sets this property and
		/// submits the change.
		/// </summary>
		[Column(Storage="_IsPolling", DbType="Bit NOT NULL")]
		public bool IsPolling
		{
			get
			{
				return this._IsPolling;
			}
			set
			{
				if ((this._IsPolling != value))
				{
					this.SendPropertyChanging();
					this._IsPolling = value;
					this.SendPropertyChanged("IsPolling");
				}
			}
		}

		/// <summary>
		/// The mapping marks this column as non-nullable. The setter itself only compares and
		/// notifies.
		/// </summary>
		[Column(Storage="_TimeZoneRegionId", DbType="NVarChar(48) NOT NULL", CanBeNull=false)]
		public string TimeZoneRegionId
		{
			get
			{
				return this._TimeZoneRegionId;
			}
			set
			{
				if ((this._TimeZoneRegionId != value))
				{
					this.SendPropertyChanging();
					this._TimeZoneRegionId = value;
					this.SendPropertyChanged("TimeZoneRegionId");
				}
			}
		}

        /// <summary>
        /// Raised by SendPropertyChanging before any mapped field is overwritten.
        /// </summary>
        public event System.ComponentModel.PropertyChangingEventHandler PropertyChanging;
		
        /// <summary>
        /// Raised by SendPropertyChanged after a mapped field has been assigned, carrying that
        /// property's name.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
				
		/// <summary>
		/// The null check skips the raise when nothing is subscribed. Handlers always receive the
		/// shared args with an empty name.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Unlike the changing event, this builds new event args on each call so that handlers see
		/// which property changed.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}

        /// <summary>
        /// Overrides the base member and returns the constant 5 for every SCP.
        /// </summary>
        public override short NamespaceId
        {
            get { return _namespaceId; }
        }

        /// <summary>
        /// Reports the key column as the base class identifier.
        /// </summary>
        public override short Id
        {
            get { return SCP_ID; }
        }

        /// <summary>
        /// Delegates to the Cards overload that takes an id, passing this object's SCP_ID.
        /// </summary>
        public List<Card> Cards()
        {
            return (Cards(SCP_ID));
        }

        /// <summary>
        /// Delegates to the CardCount overload that takes an id, passing this object's SCP_ID.
        /// </summary>
        public int CardCount()
        {
            return (CardCount(SCP_ID));
        }

        /// <summary>
        /// Reads NumberOfCards from the card database linked to the given SCP. For example, if SCP
        /// 3 has CardDataBase_ID 2, the join matches CardDatabases row 2 and that row's
        /// NumberOfCards is returned. An SCP whose CardDataBase_ID is null matches no row in the
        /// join.
        /// </summary>
        public static int CardDbSize(short scpId)
        {
            int size = 0;

            // The context is disposed when the using block ends, so the query must run inside it.
            // FirstOrDefault does that here.
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
	        {
                var s = (from scp in db.SCPs join carddb in db.CardDatabases on scp.CardDataBase_ID equals carddb.CardDataBase_ID
                         where (scp.SCP_ID == scpId)
                         select carddb.NumberOfCards).FirstOrDefault();
                // When no row matches, FirstOrDefault yields the default of the selected column's
                // type, and this cast turns that into the returned size.
                size = (int)s;
            }
            return size;
        }

        /// <summary>
        /// Returns every row of dbo.SCP. ToList runs inside the using block, so the list is
        /// complete before the context is disposed.
        /// </summary>
        static public List<SCP> Enumerate()
        {
            List<SCP> scps = new List<SCP>();

            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
	        {
		        scps = (from scp in db.SCPs select scp).ToList();
	        }
            return scps;
        }

        /// <summary>
        /// SingleOrDefault returns null when no row has this key, and throws if more than one row
        /// matches. Because SCP_ID is the primary key, at most one row can match.
        /// </summary>
        public static SCP Read(short scpId)
        {
            SCP scp;
            // This disposes whatever the wrapper property returns, so each call is expected to get
            // a context the caller owns.
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                scp = (from c in db.SCPs
                       where (c.SCP_ID == scpId)
                       select c).SingleOrDefault();
            }
            return scp;
        }

        /// <summary>
        /// An overload for int ids, using FirstOrDefault instead. An int argument such as the
        /// literal Read(5) binds here, while a short variable binds to the overload above.
        /// </summary>
        public static SCP Read(int scpId)
        {
            SCP s = null;
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                s = (from scp in db.SCPs
                     where (scp.SCP_ID == scpId)
                     select scp).FirstOrDefault();
            }
            return s;
        }

        /// <summary>
        /// Uses this object's current SCP_ID. If SCP_ID is reassigned, the next call returns a
        /// different set of access levels.
        /// </summary>
        public List<AccessLevel> AccessLevels()
        {
            List<AccessLevel> acls = new List<AccessLevel>();
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                acls = (from al in db.AccessLevels
                        where (al.SCP_ID == SCP_ID)
                        select al).ToList();
            }
            return acls;
        }
        /// <summary>
        /// returns list of io boards satisfying current object's SCP_ID
        /// </summary>
        public List<SIO> IoBoards
        {
            // Each read opens a context and queries the database again, returning a new list, so
            // reading the property in a loop repeats the query every time.
            get
            {
                List<SIO> ios = null;
                using (var db = PremisysDataContextWrapper.DataContext)
                {
                    ios = (from sio in db.SIOs
                           where (sio.SCP_ID == SCP_ID)
                           select sio).ToList();
                }
                return ios;
            }
        }

        /// <summary>
        /// Returns null when no SCP exists with this id, but an empty list when the SCP exists and
        /// has no SIO rows, so callers must handle both cases. It issues two queries: one to read
        /// the SCP, one through IoBoards.
        /// </summary>
        public static List<SIO> EnumerateIoBoards(short scpId)
        {
            
            List<SIO> ios = null;
            // A short argument, so this binds to the SingleOrDefault overload of Read.
            SCP scp = SCP.Read(scpId);
            if (scp != null)
                ios = scp.IoBoards;
            return ios;
        }
        /// <summary>
        /// Delegates to the static overload with this object's SCP_ID.
        /// </summary>
        public List<MonitorPoint> EnumerateMonitorPoint()
        {
            return EnumerateMonitorPoint(SCP_ID);
        }

        /// <summary>
        /// Lists the MonitorPoints rows whose SCP_ID matches. The list is complete before the
        /// context is disposed, and it is empty rather than null when nothing matches.
        /// </summary>
        public static List<MonitorPoint> EnumerateMonitorPoint(short scpId)
        {
            List<MonitorPoint> mps = null;
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                mps = (from mp in db.MonitorPoints
                       where (mp.SCP_ID == scpId)
                       select mp).ToList();
            }
            return mps;
        }

        /// <summary>
        /// Delegates to the static overload with this object's SCP_ID.
        /// </summary>
        public List<ControlPoint> EnumerateControlPoint()
        {
            return EnumerateControlPoint(SCP_ID);
        }
        /// <summary>
        /// Same pattern as EnumerateMonitorPoint, applied to the ControlPoints table.
        /// </summary>
        public static List<ControlPoint> EnumerateControlPoint(short scpId)
        {
            List<ControlPoint> cps = null;
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                cps = (from cp in db.ControlPoints
                       where (cp.SCP_ID == scpId)
                       select cp).ToList();
            }
            return cps;
        }

        public List<AccessControlReader> EnumerateDoor()
        {
            return EnumerateDoor(SCP_ID);
        }

        /// <summary>
        /// Keeps readers whose Reader_Cfg_ID is below 4 and that belong to the given SCP. With
        /// non-negative ids, that means configurations 0 to 3.
        /// </summary>
        public static List<AccessControlReader> EnumerateDoor(short scpId)
        {
            List<AccessControlReader> acrs = null;
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                acrs = (from acr in db.AccessControlReaders
                        where (acr.Reader_Cfg_ID < 4) && (acr.SCP_ID == scpId)
                             select acr).ToList();
            }
            return acrs;
        }

        public List<AccessControlReader> EnumerateElevator()
        {
            return EnumerateElevator(SCP_ID);
        }

        /// <summary>
        /// Keeps Reader_Cfg_ID values strictly between 3 and 5 inclusive, that is 4 and 5. This
        /// range does not overlap EnumerateDoor's, and a reader with configuration 6 or above is
        /// returned by neither method.
        /// </summary>
        public static List<AccessControlReader> EnumerateElevator(short scpId)
        {
            List<AccessControlReader> acrs = null;
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                acrs = (from acr in db.AccessControlReaders
                        where (acr.Reader_Cfg_ID > 3) && (acr.Reader_Cfg_ID < 6) && (acr.SCP_ID == scpId)
                        select acr).ToList();
            }
            return acrs;
        }

        public List<SCPCardFormat> SCPCardFormats()
        {
            return SCPCardFormats(SCP_ID);
        }

        /// <summary>
        /// Returns the SCPCardFormats rows for the given SCP, or an empty list when there are none.
        /// </summary>
        public static List<SCPCardFormat> SCPCardFormats(short scpId)
        {
            List<SCPCardFormat> scpCardFormats = null;
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                scpCardFormats = (from c in db.SCPCardFormats
                       where (c.SCP_ID == scpId)
                       select c).ToList();
            }
            return scpCardFormats;
        }

        public List<SCPHoliday> SCPHolidays()
        {
            return SCPHolidays(SCP_ID);
        }

        /// <summary>
        /// Returns the SCPHolidays rows for the given SCP, following the same open, query,
        /// materialize and dispose pattern.
        /// </summary>
        public static List<SCPHoliday> SCPHolidays(short scpId)
        {
            List<SCPHoliday> scpHolidays = null;
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                scpHolidays = (from c in db.SCPHolidays
                               where (c.SCP_ID == scpId)
                               select c).ToList();
            }
            return scpHolidays;
        }

        /// <summary>
        /// Loads the row in a context that tracks it, sets IsPolling and submits. The setter's
        /// PropertyChanging raise lets the context record the edit. If the value already matches,
        /// or no row has this id, nothing is marked changed and SubmitChanges has nothing to write.
        /// </summary>
        public static void Polling(short scpId, bool isPolling)
        {
            using (TelmeVan.Premisys.PremisysDataContext db = new TelmeVan.Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                SCP scp = db.SCPs.Where(o => o.SCP_ID == scpId).SingleOrDefault();
                if (scp != null)
                {
                    scp.IsPolling = isPolling;
                }
                db.SubmitChanges();
            }
        }

        #region Overridden System.Object Members

        /// <summary>
        /// Two SCP objects are equal when their SCP_ID values match, even if other columns differ,
        /// for example copies loaded from different contexts. Any other object is compared using
        /// the base class rule.
        /// </summary>
        public override bool Equals(object obj)
        {
            bool fEqual = false;

            if (obj is SCP)
            {
                SCP p = obj as SCP;
                fEqual = (this.SCP_ID == p.SCP_ID);
            }
            else
            {
                fEqual = base.Equals(obj);
            }

            return fEqual;
        }

        /// <summary>
        /// Hashes only SCP_ID, matching Equals: objects that compare equal always share a hash
        /// code.
        /// </summary>
        public override int GetHashCode()
        {
            return SCP_ID.GetHashCode();
        }

        #endregion
    }
}
