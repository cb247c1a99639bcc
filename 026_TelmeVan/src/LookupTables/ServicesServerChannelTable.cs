/*
 * Holds one channel row of a services server: its ids, name, port, and the timing and reconnection
 * settings. The constructor's twelve arguments are copied unchecked into properties that only this
 * class can assign.
 */
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
	public class ServicesServerChannelTable {
		/// <summary>
		/// Arguments map one to one onto the properties in the order written; no range checks are
		/// made, so a zero or negative port, timeout or try count is stored as given.
		/// </summary>
		public ServicesServerChannelTable(int servicesServerChannelId, int servicesServerId, int servicesChannelTypeId, string name, int port, int connectionTimeoutMillisec, int invocationTimeoutMillisec, int closePersistentConnectionAfterInactivityMillisec,
			int persistentConnectionSendPingAfterInactivityMillisec, int reconnectionTries, int sleepBetweenReconnectionsMillisec, int maxTimeSpanToReconnectMillisec) {
			ServicesServerChannelId								= servicesServerChannelId;
			ServicesServerId									= servicesServerId;
			ServicesChannelTypeId								= servicesChannelTypeId;
			Name												= name;
			Port												= port;
			ConnectionTimeoutMillisec							= connectionTimeoutMillisec;
			InvocationTimeoutMillisec							= invocationTimeoutMillisec;
			ClosePersistentConnectionAfterInactivityMillisec	= closePersistentConnectionAfterInactivityMillisec;
			PersistentConnectionSendPingAfterInactivityMillisec	= persistentConnectionSendPingAfterInactivityMillisec;
			ReconnectionTries									= reconnectionTries;
			SleepBetweenReconnectionsMillisec					= sleepBetweenReconnectionsMillisec;
			MaxTimeSpanToReconnectMillisec						= maxTimeSpanToReconnectMillisec;
		}

		public int ServicesServerChannelId {
			get;
			private set;
		}

		public int ServicesServerId {
			get;
			private set;
		}

		public int ServicesChannelTypeId {
			get;
			private set;
		}

		public string Name {
			get;
			private set;
		}

		public int Port {
			get;
			private set;
		}

		/// <summary>
		/// Every value whose name ends in Millisec is a count of milliseconds held as an int, so
		/// the largest it can hold is int.MaxValue, about 24.8 days.
		/// </summary>
		public int ConnectionTimeoutMillisec {
			get;
			private set;
		}

		public int InvocationTimeoutMillisec {
			get;
			private set;
		}

		public int ClosePersistentConnectionAfterInactivityMillisec {
			get;
			private set;
		}

		/// <summary>
		/// Stored independently of the close-after-inactivity value above; no ordering between the
		/// two intervals is enforced here.
		/// </summary>
		public int PersistentConnectionSendPingAfterInactivityMillisec {
			get;
			private set;
		}

		public int ReconnectionTries {
			get;
			private set;
		}

		public int SleepBetweenReconnectionsMillisec {
			get;
			private set;
		}

		public int MaxTimeSpanToReconnectMillisec {
			get;
			private set;
		}
	}
}
