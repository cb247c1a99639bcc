/*
 * Holds one stored channel configuration that belongs to a server: its keys, port, timeouts,
 * keep-alive settings, reconnect settings and a resolved channel type object. Instances are built
 * blank, from a SqlDataReader, or from a DataRow. In each loading path SetState copies columns
 * into fields, and for a DataRow SetAssociations then looks up the channel type through a
 * ServicesChannelTypeManager. Save and Delete go to the owning ServicesServerChannelManager after
 * AssertManager, so Manager must be set before either call. GetRemotingChannelProperties turns the
 * stored integers into the string-valued RemotingChannelProperties.
 */
#pragma warning disable 1591

using System;

using System.Text;
using TelmeVan.Collections.Generic;
using System.Data.SqlClient;
using Idc = TelmeVan;
using System.ComponentModel;
using System.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Runtime.Remoting;


namespace TelmeVan.Services.Meta
{
	public class ServicesServerChannel : ServicesParentedMetaMemberBase
	{
		#region Fields

		// Unique identifier
		private int _servicesServerChannel_ID;

		// Foreign key fields (non-instance)
		private int _servicesServer_ID;
		/// <summary>
		/// Changing this ID through the ServicesChannelType_ID setter does not touch
		/// _servicesChannelType. Only SetChannelType updates the ID and the object together.
		/// </summary>
		private int _servicesChannelType_ID;

		// Foreign key associated objects
		private ServicesChannelType _servicesChannelType;

		// General Data	
		private string _name;
		/// <summary>
		/// Port is stored as an int and becomes a string only when GetRemotingChannelProperties
		/// copies it, and only when setPort is true.
		/// </summary>
		private int _port;

		// Message Timeouts
		private int _connectTimeout_millisec;
		private int _invocationTimeout_millisec;

		// Behavior
		private int _closePersistentConnectionAfterInactivity_millisec;
		private int _persistentConnectionSendPingAfterInactivity_millisec;

		// Reconnect
		private int _reconnectionTries;
		private int _sleepBetweenReconnections_millisec;
		/// <summary>
		/// Every reconnect value except the try count is in milliseconds. None of the constructors
		/// give them usable defaults; SetDefaults does.
		/// </summary>
		private int _maxTimeSpanToReconnect_millisec;

		#endregion

		#region Constructors

		/// <summary>
		/// Copies every argument into its field as given, with no range checks. ChannelType stays
		/// null until SetChannelType is called.
		/// </summary>
		public ServicesServerChannel(IServicesMetaContext context, int servicesServerChannel_ID,
			int servicesServer_ID, int servicesChannelType_ID, string name,
			int port, int connectTimeout_millisec, int invocationTimeout_millisec,
			int closePersistentConnectionAfterInactivity_millisec,
			int persistentConnectionSendPingAfterInactivity_millisec,
			int reconnectionTries, int sleepBetweenReconnections_millisec,
			int maxTimeSpanToReconnect_millisec) : base(context)
		{
			_servicesServerChannel_ID = servicesServerChannel_ID;
			_servicesServer_ID = servicesServer_ID;
			_servicesChannelType_ID = servicesChannelType_ID;
			_name = name;
			_port = port;
			_connectTimeout_millisec = connectTimeout_millisec;
			_invocationTimeout_millisec = invocationTimeout_millisec;
			_closePersistentConnectionAfterInactivity_millisec =
				closePersistentConnectionAfterInactivity_millisec;
			_persistentConnectionSendPingAfterInactivity_millisec =
				persistentConnectionSendPingAfterInactivity_millisec;
			_reconnectionTries = reconnectionTries;
			_sleepBetweenReconnections_millisec = sleepBetweenReconnections_millisec;
			_maxTimeSpanToReconnect_millisec = maxTimeSpanToReconnect_millisec;
		}

		/// <summary>
		/// Produces an unsaved channel. The keys are -1 until a save assigns the primary key and
		/// CreateUnsaved fills in the server key. Name is null, so the channel type name is used as
		/// the remoting name. Every port and timing value is 0 until SetDefaults or the setters
		/// run.
		/// </summary>
		public ServicesServerChannel(IServicesMetaContext context)
			: this(context, -1, -1, -1, null, 0, 0, 0, 0, 0, 0, 0, 0)
		{
		}

		/// <summary>
		/// Loads fields only. No channel type is resolved and no Manager is set, so ChannelType
		/// stays null and Save or Delete need a Manager assigned first.
		/// </summary>
		public ServicesServerChannel(
			IServicesMetaContext context, SqlDataReader reader) : base(context)
		{
			SetState(reader);
		}

		public ServicesServerChannel(IServicesMetaContext context, DataRow row,
			ServicesChannelTypeManager channelTypeManager) : base(context)
		{
			SetState(row);
			// Must follow SetState, because the lookup uses the ServicesChannelType_ID that
			// SetState has just read from the row.
			SetAssociations(channelTypeManager);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Casts the base manager, so a manager of any other type makes this getter throw
		/// InvalidCastException.
		/// </summary>
		public ServicesServerChannelManager Manager
		{
			get
			{
				return (ServicesServerChannelManager)base.Manager;
			}
			
			set
			{
				base.Manager = value;
			}
		}

		/// <summary>
		/// Hides the base Parent and casts it to ServicesServer, so a parent of another type throws
		/// on access.
		/// </summary>
		public new ServicesServer Parent
		{
			get
			{
				return (ServicesServer)base.Parent;
			}
		}

		public int ServicesServerChannel_ID
		{
			get { return _servicesServerChannel_ID; }
		}

		public int ServicesServer_ID
		{
			get
			{
				return _servicesServer_ID;
			}

            set
            {
                _servicesServer_ID = value;
            }
		}

		public int ServicesChannelType_ID
		{
			get
			{
				return _servicesChannelType_ID;
			}

            set
            {
                _servicesChannelType_ID = value;
            }
		}

		public ServicesChannelType ChannelType
		{
			get
			{
				return _servicesChannelType;
			}
		}

		public string Name
		{
			get
			{
				return _name;
			}

            set
            {
                _name = value;
            }
		}

		public int Port
		{
			get
			{
				return _port;
			}

            set
            {
                _port = value;
            }
		}

		public int ConnectTimeout_millisec
		{
			get { return _connectTimeout_millisec; }
			set { _connectTimeout_millisec = value; }
		}

		public int InvocationTimeout_millisec
		{
			get { return _invocationTimeout_millisec; }
			set { _invocationTimeout_millisec = value; }
		}

		public int ClosePersistentConnectionAfterInactivity_millisec
		{
			get { return _closePersistentConnectionAfterInactivity_millisec; }
			set { _closePersistentConnectionAfterInactivity_millisec = value; }
		}

		public int PersistentConnectionSendPingAfterInactivity_millisec
		{
			get { return _persistentConnectionSendPingAfterInactivity_millisec; }
			set { _persistentConnectionSendPingAfterInactivity_millisec = value; }
		}

		public int ReconnectionTries
		{
			get { return _reconnectionTries; }
			set { _reconnectionTries = value; }
		}

		public int SleepBetweenReconnections_millisec
		{
			get { return _sleepBetweenReconnections_millisec; }
			set { _sleepBetweenReconnections_millisec = value; }
		}

		public int MaxTimeSpanToReconnect_millisec
		{
			get { return _maxTimeSpanToReconnect_millisec; }
			set { _maxTimeSpanToReconnect_millisec = value; }
		}

		#endregion

		#region ServicesMetaMemberBase overrides

		/// <summary>
		/// With key 3, name tcp, port 9000 and the default timeouts, this gives "ServerChannel:
		/// ID=3 tcp p=9000 cto=5000 ito=120000". A null name leaves an empty slot.
		/// </summary>
		public override string Caption
		{
			get 
			{
				return String.Format(
					"ServerChannel: ID={0} {1} p={2} cto={3} ito={4}",
					this.PrimaryKey,
					this.Name,
					this.Port,
					this.ConnectTimeout_millisec,
					this.InvocationTimeout_millisec);
			}
		}

		#endregion

		#region Public instance methods

		/// <summary>
		/// Passes a null prefix. String.Format writes null as an empty string, so the remoting name
		/// is just Name, or the type name when Name is null.
		/// </summary>
		public RemotingChannelProperties GetRemotingChannelProperties(bool setPort)
		{
            return this.GetRemotingChannelProperties(setPort, null /*channelNamePrefix*/);
        }

		[Localizable(false)]
		public RemotingChannelProperties GetRemotingChannelProperties(bool setPort, string channelNamePrefix)
		{
			RemotingChannelProperties remotingChannelProperties = new RemotingChannelProperties();

			// ChannelType must be non-null here. The type name fills both ChannelType and Prefix,
			// and it is also the fallback name.
			remotingChannelProperties.ChannelType = this.ChannelType.Name;
            remotingChannelProperties.Prefix = this.ChannelType.Name;

			// Example: with Name null, channel type name tcp and prefix client_, the remoting name
			// becomes client_tcp.
			string name = this.Name ?? this.ChannelType.Name;
			remotingChannelProperties.Name = String.Format("{0}{1}", channelNamePrefix, name);

			// When setPort is false, this method does not assign a port.
			if (true == setPort)
			{
				remotingChannelProperties.Port = this.Port.ToString();
			}

			// Priority 100 and the 1000 queued items are fixed values. They are not stored on the
			// channel, so they are the same for every channel.
			remotingChannelProperties.Priority = 100.ToString();
            // Each millisecond value is passed on unchanged as the decimal text of the int, with
            // no unit conversion.
            remotingChannelProperties.ConnectTimeout = this.ConnectTimeout_millisec.ToString();
            remotingChannelProperties.InvocationTimeout = this.InvocationTimeout_millisec.ToString();
            remotingChannelProperties.ClosePersistentConnectionAfterInactivity = this.ClosePersistentConnectionAfterInactivity_millisec.ToString();
            remotingChannelProperties.PersistentConnectionSendPingAfterInactivity = this.PersistentConnectionSendPingAfterInactivity_millisec.ToString();
            remotingChannelProperties.ReconnectionTries = this.ReconnectionTries.ToString();
            remotingChannelProperties.SleepBetweenReconnections = this.SleepBetweenReconnections_millisec.ToString();
            remotingChannelProperties.MaxTimeSpanToReconnect = this.MaxTimeSpanToReconnect_millisec.ToString();
            remotingChannelProperties.MaxQueuedItems = 1000.ToString();

			return remotingChannelProperties;
		}

		/// <summary>
		/// Overwrites the port and all timing and reconnect values, but leaves the keys, name and
		/// channel type alone. For scale: 7260000 ms is 121 minutes, 1800000 ms is 30 minutes and
		/// 600000 ms is 10 minutes. The 250 tries with 1000 ms sleeps add up to 250 seconds of
		/// sleep alone.
		/// </summary>
		public void SetDefaults()
		{
			this.Port = 9000;

			this.ConnectTimeout_millisec = 5000;
			this.InvocationTimeout_millisec = 120000;

			this.ClosePersistentConnectionAfterInactivity_millisec = 7260000;
			this.PersistentConnectionSendPingAfterInactivity_millisec = 1800000;

			this.ReconnectionTries = 250;
			this.SleepBetweenReconnections_millisec = 1000;
			this.MaxTimeSpanToReconnect_millisec = 600000;
		}

		/// <summary>
		/// A null type is ignored: the previous object and ID stay as they were, and nothing is
		/// raised.
		/// </summary>
		public void SetChannelType(ServicesChannelType type)
		{
			if (null != type)
			{
				_servicesChannelType = type;
				_servicesChannelType_ID = type.ServicesChannelType_ID;
			}
		}

		#endregion

		#region Public methods forwarded to ServicesServerChannel_Manager object

		/// <summary>
		/// AssertManager runs before the forward, so the manager is checked before it is cast and
		/// used.
		/// </summary>
		public override void Save()
		{
			this.AssertManager();
			this.Manager.Save(this);
		}

		public override void Delete()
		{
			this.AssertManager();
			this.Manager.Delete(this);
		}
		#endregion

		#region Internal methods

		/// <summary>
		/// Gets the primary key.
		/// </summary>
		public override int PrimaryKey
		{
			get
			{
				return this.ServicesServerChannel_ID;
			}
		}

		/// <summary>
		/// Sets the primary key after a successful save.
		/// </summary>
		/// <param name="key">The key.</param>
		public override void SetPrimaryKeyFromSave(int key)
		{
			// Called after a create so that PrimaryKey, Caption and later update or delete calls
			// use the new database key instead of -1.
			_servicesServerChannel_ID = key;
		}

		#endregion

		#region Protected methods

		/// <summary>
		/// Sets the state.
		/// </summary>
		/// <param name="provider">The provider.</param>
		protected override void SetState(IIndexibleValue_get<string, object> provider)
		{
			_servicesServerChannel_ID = SqlParamHelper.GetInt(provider["ServicesServerChannel_ID"]);
			_servicesServer_ID = SqlParamHelper.GetInt(provider["ServicesServer_ID"]);
			_servicesChannelType_ID = SqlParamHelper.GetInt(provider["ServicesChannelType_ID"]);
			_name = SqlParamHelper.GetString(provider["Name"]);
			_port = SqlParamHelper.GetInt(provider["Port"]);
			// The column is named ConnectionTimeout_millisec, not ConnectTimeout, matching the
			// @ConnectionTimeout_millisec parameter the manager sends on save.
			_connectTimeout_millisec = SqlParamHelper.GetInt(provider["ConnectionTimeout_millisec"]);
			_invocationTimeout_millisec = SqlParamHelper.GetInt(provider["InvocationTimeout_millisec"]);
			
			_closePersistentConnectionAfterInactivity_millisec = SqlParamHelper.GetInt(provider["ClosePersistentConnectionAfterInactivity_millisec"]);
			_persistentConnectionSendPingAfterInactivity_millisec = SqlParamHelper.GetInt(provider["PersistentConnectionSendPingAfterInactivity_millisec"]);

			_reconnectionTries = SqlParamHelper.GetInt(provider["ReconnectionTries"]);
			_sleepBetweenReconnections_millisec = SqlParamHelper.GetInt(provider["SleepBetweenReconnections_millisec"]);
			_maxTimeSpanToReconnect_millisec = SqlParamHelper.GetInt(provider["MaxTimeSpanToReconnect_millisec"]);
		}

		#endregion

		#region Private methods

		/// <summary>
		/// Sets the associations.
		/// </summary>
		/// <param name="manager">The manager.</param>
		private void SetAssociations(ServicesChannelTypeManager manager)
		{
			// If the lookup returns null, SetChannelType keeps ChannelType null while the ID read
			// from the row stays in place.
			this.SetChannelType(manager.GetLoadedChannelType(ServicesChannelType_ID));
        }

		#endregion
	}
}

#pragma warning restore 1591
