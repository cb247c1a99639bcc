/*
 * Maps rows of dbo.ServicesServerChannel for LINQ to SQL. Each row has an identity key and two int
 * columns named after the keys of other tables, though no association is mapped for them. It also
 * holds an optional Name, a Port, and a set of int timing and retry settings. Every setter follows
 * one sequence: compare, Changing hook, PropertyChanging, write, PropertyChanged with the name,
 * Changed hook. No setter validates a range, so any int the caller supplies is stored and later
 * sent to the database as is.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ServicesServerChannel")]
	public partial class ServicesServerChannel : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// Shared across all instances. Because the name in it is empty, a PropertyChanging handler
		/// cannot tell which of the twelve properties is about to change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _ServicesServerChannel_ID;
		
		private int _ServicesServer_ID;
		
		private int _ServicesChannelType_ID;
		
		private string _Name;
		
		private int _Port;
		
		private int _ConnectionTimeout_millisec;
		
		private int _InvocationTimeout_millisec;
		
		private int _ClosePersistentConnectionAfterInactivity_millisec;
		
		private int _PersistentConnectionSendPingAfterInactivity_millisec;
		
		private int _ReconnectionTries;
		
		private int _SleepBetweenReconnections_millisec;
		
		private int _MaxTimeSpanToReconnect_millisec;
		#region 宣告Extensibility Method
		partial void OnCreated();
    partial void OnServicesServerChannel_IDChanged();
    partial void OnServicesServerChannel_IDChanging(int value);
    partial void OnServicesServer_IDChanged();
    partial void OnServicesServer_IDChanging(int value);
    partial void OnServicesChannelType_IDChanged();
    partial void OnServicesChannelType_IDChanging(int value);
    partial void OnNameChanged();
    partial void OnNameChanging(string value);
    partial void OnPortChanged();
    partial void OnPortChanging(int value);
    partial void OnConnectionTimeout_millisecChanged();
    partial void OnConnectionTimeout_millisecChanging(int value);
    partial void OnInvocationTimeout_millisecChanged();
    partial void OnInvocationTimeout_millisecChanging(int value);
    partial void OnClosePersistentConnectionAfterInactivity_millisecChanged();
    partial void OnClosePersistentConnectionAfterInactivity_millisecChanging(int value);
    partial void OnPersistentConnectionSendPingAfterInactivity_millisecChanged();
    partial void OnPersistentConnectionSendPingAfterInactivity_millisecChanging(int value);
    partial void OnReconnectionTriesChanged();
    partial void OnReconnectionTriesChanging(int value);
    partial void OnSleepBetweenReconnections_millisecChanged();
    partial void OnSleepBetweenReconnections_millisecChanging(int value);
    partial void OnMaxTimeSpanToReconnect_millisecChanged();
    partial void OnMaxTimeSpanToReconnect_millisecChanging(int value);
    #endregion
		
		public ServicesServerChannel()
		{
			// Calls the optional OnCreated hook. No defaults are assigned, so every int setting
			// starts at 0 and Name starts at null.
			OnCreated();
		}
		
		/// <summary>
		/// The database generates this key. AutoSync.OnInsert lets LINQ to SQL copy the generated
		/// value into the field after insert, so new objects show 0 until then.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServerChannel_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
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
					this.OnServicesServerChannel_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesServerChannel_ID = value;
					this.SendPropertyChanged("ServicesServerChannel_ID");
					this.OnServicesServerChannel_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// This is only an int column. With no association attribute, assigning it neither checks
		/// nor loads a matching ServicesServer row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServer_ID", DbType="Int NOT NULL")]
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
					this.OnServicesServer_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesServer_ID = value;
					this.SendPropertyChanged("ServicesServer_ID");
					this.OnServicesServer_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// This is also a plain int column with no association. A value that matches no row is
		/// stored here unchecked.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesChannelType_ID", DbType="Int NOT NULL")]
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
					this.OnServicesChannelType_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesChannelType_ID = value;
					this.SendPropertyChanged("ServicesChannelType_ID");
					this.OnServicesChannelType_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// Unlike the Name of ServicesChannelType, this column has no NOT NULL, so null is a valid
		/// value here. Its length, up to 50, is not checked.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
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
					this.OnNameChanging(value);
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
					this.OnNameChanged();
				}
			}
		}
		
		/// <summary>
		/// The setter accepts any int, including 0, negative numbers, or values above 65535.
		/// Nothing here limits it to a valid port range.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Port", DbType="Int NOT NULL")]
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
					this.OnPortChanging(value);
					this.SendPropertyChanging();
					this._Port = value;
					this.SendPropertyChanged("Port");
					this.OnPortChanged();
				}
			}
		}
		
		/// <summary>
		/// The _millisec suffix names the unit. If it is read that way, 30 seconds is stored as
		/// 30000, and the Int column caps the value at 2147483647, about 24.8 days.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ConnectionTimeout_millisec", DbType="Int NOT NULL")]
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
					this.OnConnectionTimeout_millisecChanging(value);
					this.SendPropertyChanging();
					this._ConnectionTimeout_millisec = value;
					this.SendPropertyChanged("ConnectionTimeout_millisec");
					this.OnConnectionTimeout_millisecChanged();
				}
			}
		}
		
		/// <summary>
		/// Stored as a raw int with no check. A value of 0 or below is kept exactly as assigned.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InvocationTimeout_millisec", DbType="Int NOT NULL")]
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
					this.OnInvocationTimeout_millisecChanging(value);
					this.SendPropertyChanging();
					this._InvocationTimeout_millisec = value;
					this.SendPropertyChanged("InvocationTimeout_millisec");
					this.OnInvocationTimeout_millisecChanged();
				}
			}
		}
		
		/// <summary>
		/// Stored unchanged. The ordering between this value and the ping setting below is not
		/// enforced anywhere in this class.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ClosePersistentConnectionAfterInactivity_millisec", DbType="Int NOT NULL")]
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
					this.OnClosePersistentConnectionAfterInactivity_millisecChanging(value);
					this.SendPropertyChanging();
					this._ClosePersistentConnectionAfterInactivity_millisec = value;
					this.SendPropertyChanged("ClosePersistentConnectionAfterInactivity_millisec");
					this.OnClosePersistentConnectionAfterInactivity_millisecChanged();
				}
			}
		}
		
		/// <summary>
		/// This is an independent int column. The setter does not compare it with the
		/// close-after-inactivity value.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PersistentConnectionSendPingAfterInactivity_millisec", DbType="Int NOT NULL")]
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
					this.OnPersistentConnectionSendPingAfterInactivity_millisecChanging(value);
					this.SendPropertyChanging();
					this._PersistentConnectionSendPingAfterInactivity_millisec = value;
					this.SendPropertyChanged("PersistentConnectionSendPingAfterInactivity_millisec");
					this.OnPersistentConnectionSendPingAfterInactivity_millisecChanged();
				}
			}
		}
		
		/// <summary>
		/// This is a count rather than a duration. A value of 0 or a negative number is stored as
		/// given.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReconnectionTries", DbType="Int NOT NULL")]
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
					this.OnReconnectionTriesChanging(value);
					this.SendPropertyChanging();
					this._ReconnectionTries = value;
					this.SendPropertyChanged("ReconnectionTries");
					this.OnReconnectionTriesChanged();
				}
			}
		}
		
		/// <summary>
		/// Stored as a plain int. For example, a value of 5000 is saved exactly as 5000, with no
		/// rounding or clamping.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SleepBetweenReconnections_millisec", DbType="Int NOT NULL")]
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
					this.OnSleepBetweenReconnections_millisecChanging(value);
					this.SendPropertyChanging();
					this._SleepBetweenReconnections_millisec = value;
					this.SendPropertyChanged("SleepBetweenReconnections_millisec");
					this.OnSleepBetweenReconnections_millisecChanged();
				}
			}
		}
		
		/// <summary>
		/// Kept separate from the retry count and the sleep interval. No setter checks that the
		/// three values fit together.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxTimeSpanToReconnect_millisec", DbType="Int NOT NULL")]
		public int MaxTimeSpanToReconnect_millisec
		{
			get
			{
				return this._MaxTimeSpanToReconnect_millisec;
			}
			set
			{
				// Int comparison means that reassigning the current value, including the initial
				// 0, raises no events and calls no hooks.
				if ((this._MaxTimeSpanToReconnect_millisec != value))
				{
					this.OnMaxTimeSpanToReconnect_millisecChanging(value);
					this.SendPropertyChanging();
					this._MaxTimeSpanToReconnect_millisec = value;
					this.SendPropertyChanged("MaxTimeSpanToReconnect_millisec");
					this.OnMaxTimeSpanToReconnect_millisecChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				// The sender passed here is this object, so one handler can serve many channel
				// objects and tell them apart.
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				// A new args object is made on every change so that handlers can switch on the
				// property name passed in.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
