/*
 * Holds one LINQ to SQL result row with its own ServicesServerChannel_ID, ServicesServer_ID and
 * ServicesChannelType_ID, a Name, a Port, and a set of timeout, retry and interval ints. Every
 * column except Name is NOT NULL and maps to a plain int, so each of those reads as a number and
 * never as null. The class only stores the values; nothing here opens connections, waits or
 * applies the settings.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_ServicesServerChannelReadResult
	{
		private int _ServicesServerChannel_ID;

		private int _ServicesServer_ID;

		private int _ServicesChannelType_ID;

		private string _Name;

		/// <summary>
		/// A plain int with no range check, so any value the column holds, including 0 or a
		/// negative number, passes through unchanged.
		/// </summary>
		private int _Port;

		/// <summary>
		/// The _millisec fields are plain ints with no conversion. A caller wanting a TimeSpan must
		/// build one, for example TimeSpan.FromMilliseconds(5000) for a stored 5000.
		/// </summary>
		private int _ConnectionTimeout_millisec;

		private int _InvocationTimeout_millisec;

		private int _ClosePersistentConnectionAfterInactivity_millisec;

		private int _PersistentConnectionSendPingAfterInactivity_millisec;

		/// <summary>
		/// A count with no bound enforced here, so 0 or a negative value is kept as given.
		/// </summary>
		private int _ReconnectionTries;

		private int _SleepBetweenReconnections_millisec;

		private int _MaxTimeSpanToReconnect_millisec;

		/// <summary>
		/// Before LINQ to SQL fills a row, every int field is 0 and Name is null.
		/// </summary>
		public ID_ServicesServerChannelReadResult()
		{
		}

		[Column(Storage="_ServicesServerChannel_ID", DbType="Int NOT NULL")]
		public int ServicesServerChannel_ID
		{
			get
			{
				return this._ServicesServerChannel_ID;
			}
			set
			{
				if ((this._ServicesServerChannel_ID != value))
				{
					this._ServicesServerChannel_ID = value;
				}
			}
		}

		[Column(Storage="_ServicesServer_ID", DbType="Int NOT NULL")]
		public int ServicesServer_ID
		{
			get
			{
				return this._ServicesServer_ID;
			}
			set
			{
				if ((this._ServicesServer_ID != value))
				{
					this._ServicesServer_ID = value;
				}
			}
		}

		[Column(Storage="_ServicesChannelType_ID", DbType="Int NOT NULL")]
		public int ServicesChannelType_ID
		{
			get
			{
				return this._ServicesChannelType_ID;
			}
			set
			{
				if ((this._ServicesChannelType_ID != value))
				{
					this._ServicesChannelType_ID = value;
				}
			}
		}

		/// <summary>
		/// Name is the only column in this row not declared NOT NULL, so a database NULL reads as
		/// null.
		/// </summary>
		[Column(Storage="_Name", DbType="NVarChar(50)")]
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
					this._Name = value;
				}
			}
		}

		[Column(Storage="_Port", DbType="Int NOT NULL")]
		public int Port
		{
			get
			{
				return this._Port;
			}
			set
			{
				if ((this._Port != value))
				{
					this._Port = value;
				}
			}
		}

		[Column(Storage="_ConnectionTimeout_millisec", DbType="Int NOT NULL")]
		public int ConnectionTimeout_millisec
		{
			get
			{
				return this._ConnectionTimeout_millisec;
			}
			set
			{
				if ((this._ConnectionTimeout_millisec != value))
				{
					this._ConnectionTimeout_millisec = value;
				}
			}
		}

		[Column(Storage="_InvocationTimeout_millisec", DbType="Int NOT NULL")]
		public int InvocationTimeout_millisec
		{
			get
			{
				return this._InvocationTimeout_millisec;
			}
			set
			{
				if ((this._InvocationTimeout_millisec != value))
				{
					this._InvocationTimeout_millisec = value;
				}
			}
		}

		[Column(Storage="_ClosePersistentConnectionAfterInactivity_millisec", DbType="Int NOT NULL")]
		public int ClosePersistentConnectionAfterInactivity_millisec
		{
			get
			{
				return this._ClosePersistentConnectionAfterInactivity_millisec;
			}
			set
			{
				if ((this._ClosePersistentConnectionAfterInactivity_millisec != value))
				{
					this._ClosePersistentConnectionAfterInactivity_millisec = value;
				}
			}
		}

		[Column(Storage="_PersistentConnectionSendPingAfterInactivity_millisec", DbType="Int NOT NULL")]
		public int PersistentConnectionSendPingAfterInactivity_millisec
		{
			get
			{
				return this._PersistentConnectionSendPingAfterInactivity_millisec;
			}
			set
			{
				if ((this._PersistentConnectionSendPingAfterInactivity_millisec != value))
				{
					this._PersistentConnectionSendPingAfterInactivity_millisec = value;
				}
			}
		}

		[Column(Storage="_ReconnectionTries", DbType="Int NOT NULL")]
		public int ReconnectionTries
		{
			get
			{
				return this._ReconnectionTries;
			}
			set
			{
				if ((this._ReconnectionTries != value))
				{
					this._ReconnectionTries = value;
				}
			}
		}

		[Column(Storage="_SleepBetweenReconnections_millisec", DbType="Int NOT NULL")]
		public int SleepBetweenReconnections_millisec
		{
			get
			{
				return this._SleepBetweenReconnections_millisec;
			}
			set
			{
				if ((this._SleepBetweenReconnections_millisec != value))
				{
					this._SleepBetweenReconnections_millisec = value;
				}
			}
		}

		[Column(Storage="_MaxTimeSpanToReconnect_millisec", DbType="Int NOT NULL")]
		public int MaxTimeSpanToReconnect_millisec
		{
			get
			{
				return this._MaxTimeSpanToReconnect_millisec;
			}
			set
			{
				// As with every setter in these rows, the field is written only when the value
				// changes.
				if ((this._MaxTimeSpanToReconnect_millisec != value))
				{
					this._MaxTimeSpanToReconnect_millisec = value;
				}
			}
		}
	}
}
