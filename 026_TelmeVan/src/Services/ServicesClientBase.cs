/*
 * Client-side base for a .NET Remoting service stub that keeps a proxy to a remote service and
 * tracks whether it can be used. Connect creates the proxy with Activator.GetObject, tests it,
 * marks it Available and runs the subclass hooks; Disconnect undoes this, and both run their hook
 * sequence under one lock and raise availability events after releasing it. Genuine Channels
 * network events arrive through HandleGenuineChannelsGlobalEvent, serialized by a second lock, and
 * move the availability state between Available, UnavailableMaintainingState and Disconnected.
 * Each instance registers a listener with ServicesClientGcGlobalEventManager on construction and
 * removes it in its finalizer.
 */
using System;
using TelmeVan.Eventing;
using TelmeVan.Orchestration;
using TelmeVan.Threading;
using TelmeVan.Collections;
using System.ComponentModel;
using TelmeVan.Services.GenuineChannels;
using System.Runtime.Remoting;
using System.Diagnostics;
using Belikov.GenuineChannels;
using Belikov.GenuineChannels.DotNetRemotingLayer;
using Belikov.GenuineChannels.GenuineExceptions;

namespace TelmeVan.Services
{
	/// <summary>
	/// Represents the base functionality for an TelmeVan Services stub (the client proxy of a client and services combination).
	/// </summary>
	public abstract class ServicesClientBase : MarshalByRefObject
	{
		/// <summary>
		/// Passed as the last argument to ServicesUrl when SetUrl is called with prefix, host and
		/// port.
		/// </summary>
		public abstract string ServicesName { get; }

		/// <summary>
		/// Type handed to Activator.GetObject when the proxy is created.
		/// </summary>
		public abstract Type ServicesType { get; }

		/// <summary>
		/// Unspecified (initially and after any error) and Disconnected both make IsConnectRequired
		/// true; other states make Connect and SetUrl treat the stub as connected.
		/// </summary>
		private ServicesAvailabilityState _availability;

		/// <summary>
		/// Proxy to the remote service; null until Connect succeeds and set back to null by every
		/// Reset.
		/// </summary>
		private IIDServices _services;

		private ServicesUrl _url;

		/// <summary>
		/// Serializes the Connect and Disconnect hook sequences; availability events are raised
		/// only after it is released.
		/// </summary>
		private readonly object _methodLock;

		private readonly EventRaiser _eventRaiser;

		/// <summary>
		/// Serializes network event handling among itself only; it is a different object from
		/// _methodLock, so event handling does not wait on Connect or Disconnect.
		/// </summary>
		private readonly object _handleGenuineChannelsEventLock;

		/// <summary>
		/// Host Uri seen on the first established connection; a later established connection with a
		/// different Uri is treated as a server restart. Cleared by Reset.
		/// </summary>
		private string _currentUri;

		/// <summary>
		/// Listener registered with the global manager; it is given a reference to this instance.
		/// </summary>
		private readonly PleaseLetMeGo _dontWantToBeHere;

		/// <summary>
		/// ConstructorSemantics
		/// </summary>
		protected ServicesClientBase(ServicesUrl url)
		{
			_url = url;
			_services = null;
			_availability = ServicesAvailabilityState.Unspecified;
			_methodLock = new object();
			_eventRaiser = new EventRaiser();
			_handleGenuineChannelsEventLock = new object();
			_currentUri = null;
			_dontWantToBeHere = new PleaseLetMeGo(this);
			// This registration is undone only in the finalizer.
			ServicesClientGcGlobalEventManager.AddListener(_dontWantToBeHere);
		}

		~ServicesClientBase()
		{
			ServicesClientGcGlobalEventManager.RemoveListener(_dontWantToBeHere);
		}

		// (a read-only exposure of the url of the services)
		public IServicesUrlReadOnly Url
		{
			get { return _url; }
		}


		/// <summary>
		/// Gets a link to the underlying stub of services
		/// </summary>
		protected IIDServices Services
		{
			get { return _services; }
		}

		/// <summary>
		/// Gets a value indicating what is the availability state of this object
		/// </summary>
		public ServicesAvailabilityState Availability
		{
			get { return _availability; }
		}

		/// <summary>
		/// Gets a value indicating if it if currently possible to use the services represented by this stub.
		/// </summary>
		public bool IsAvailable
		{
			get { return Availability == ServicesAvailabilityState.Available; }
		}

		/// <summary>
		/// Gets a value indicating if a connect is required before the services represented by this stub can be used.
		/// </summary>
		public bool IsConnectRequired
		{
			// Available and UnavailableMaintainingState both count as connected here, so an
			// interrupted connection does not need a new Connect.
			get { return Availability == ServicesAvailabilityState.Disconnected || Availability == ServicesAvailabilityState.Unspecified; }
		}

		/// <summary>
		/// ObjectLifetimeServicesInterface
		/// </summary>
		public event ServicesAvailabilityChangedHandler ServiceAvailabilityChanged;

		/// <summary>
		/// ObjectLifetimeServicesInterface
		/// </summary>
		public event EventHandler ServicesBecameAvailable;

		/// <summary>
		/// ObjectLifetimeServicesInterface
		/// </summary>
		public event EventHandler ServicesBecameUnavailable;

		/// <summary>
		/// ObjectLifetimeServicesInterface
		/// </summary>
		public event VoidObjectStringArgsSignatureHandler NetworkEventDescribed;

		// NetworkSettingsServicesClientInterface
		// NetworkDataServicesSpecificClientInterface
		public void SetUrl(string prefix, string host, string portString)
		{
			SetUrl(new ServicesUrl(prefix, host, portString, ServicesName));
		}

		public void SetUrl(ServicesUrl url)
		{
			// The URL can only change while Unspecified or Disconnected; otherwise the existing
			// proxy would no longer match the URL.
			if (!IsConnectRequired)
			{
				throw new ServicesException("You may only set the 'ServicesServerUrl' while disconnected.");
			}
			_url = url;
		}

		// ObjectLifetimeServicesInterface

		public void Connect()
		{
			Connect(true);
		}


		[Localizable(false)]
		public bool Connect(bool throwOnErr)
		{
			// Already connected or holding state through an interruption, so there is nothing to
			// do and the call counts as a success.
			if (!IsConnectRequired)
			{
				return true;
			}
			try
			{
				// The state before connecting becomes the "previous" value in the availability
				// event.
				var currentAvailability = Availability;
				lock (_methodLock)
				{
					// Order matters: the proxy must exist before the connect test, and state is
					// set to Available before Subscribe so that overrides calling
					// GetAssertedServices pass its check.
					BeforeConnect();
					_services = GetServicesProxy();
					TestConnection_ClientConnecting();
					_availability = ServicesAvailabilityState.Available;
					Subscribe();
					AfterConnect();
				}
				OnServicesAvailabilityChanged(new ServicesAvailabilityChangedEventArgs(Url.ServicesRemotingName, currentAvailability, ServicesAvailabilityState.Available));
				return true;
			}
			catch (Exception ex)
			{
				Trace.WriteLine("ServicesClientBase.Connect: throwing " + ex.Message);
				// Any failure, including one thrown by a hook, drops the proxy and returns to
				// Unspecified, so the next Connect starts from scratch; no availability event is
				// raised on this path.
				ResetForError();
				var serviceConnectionException = new ServicesConnectionException(CreateConnectExceptionDescription(ex), ex);
				if (throwOnErr)
				{
					throw serviceConnectionException;
				}
				return false;
			}
		}

		protected virtual string CreateConnectExceptionDescription(Exception ex)
		{
			// Remoting or unavailability failures get the message naming the Windows service; any
			// other exception gets the generic failed-to-connect message.
			if (ex is OperationException
				|| ex is RemotingException
				|| ex is ServicesUnavailableException
				|| ex is ServicesConnectionException)
			{
				return string.Format(MessageConstants.ServicesUnavailable, MessageConstants.WindowsServiceName, Url.ToServicesServerUrlString(), Url.ServicesRemotingName);
			}
			return string.Format(MessageConstants.FailedToConnect, Url.ServicesRemotingName, Url.ToServicesServerUrlString());
		}


		public void Disconnect()
		{
			Disconnect(true);
		}

		public bool Disconnect(bool throwOnError)
		{
			Exception throwaway;
			return Disconnect(throwOnError, out throwaway);
		}

		[Localizable(false)]
		public bool Disconnect(bool throwOnError, out Exception exception)
		{
			exception = null;
			// Nothing to tear down, so the call succeeds at once.
			if (IsConnectRequired)
			{
				return true;
			}
			try
			{
				var currentAvailability = Availability;
				lock (_methodLock)
				{
					BeforeDisconnect();
					// Unsubscribe runs while the proxy is still set, before ResetForDisconnect
					// clears it.
					Unsubscribe();
					ResetForDisconnect();
					AfterDisconnect();
				}
				OnServicesAvailabilityChanged(new ServicesAvailabilityChangedEventArgs(Url.ServicesRemotingName, currentAvailability, ServicesAvailabilityState.Disconnected));
				return true;
			}
			catch (Exception ex)
			{
				// A failed disconnect ends in Unspecified rather than Disconnected, with the proxy
				// dropped and no event raised.
				ResetForError();
				exception = ex;
				if (throwOnError)
				{
					throw exception;
				}
				return false;
			}
		}

		public void TestConnectivity()
		{
			TestConnectivity(true);
		}

		public bool TestConnectivity(bool throwOnError)
		{
			Exception throwaway;
			return TestConnectivity(throwOnError, out throwaway);
		}

		public bool TestConnectivity(bool throwOnError, out Exception exception)
		{
			try
			{
				// Runs the remote TestConnection with a timeout taken from the application
				// settings; a timeout or any exception from the call is wrapped in a
				// TestConnectivityTimeoutException.
				BeginInvokeWithTimeout.CallBeginInvokeWithTimeout(TestConnectivity_Private, AppContext.One.Settings.Services_TestConnectionTimeout_millisec);
				exception = null;
				return true;
			}
			catch (Exception ex)
			{
				exception = new TestConnectivityTimeoutException(ex, "TestConnectivity failed for services " + Url.ServicesRemotingName);
				if (throwOnError)
				{
					throw exception;
				}
				return false;
			}
		}

		public override object InitializeLifetimeService()
		{
			// Returning null gives this remoted object an infinite lease, so the remoting lease
			// manager never expires it.
			return null;
		}


		protected virtual void OnNetworkEventDescribed(StringArgs args)
		{
			if (NetworkEventDescribed != null)
			{
				// Each handler is invoked through the EventRaiser; the returned
				// ExceptionCollectionException is discarded here.
				RaiseEventSynchronousMarshalledNoThrow(NetworkEventDescribed.GetInvocationList(), new object[] { this, args });
			}
		}

		protected virtual void OnServicesAvailabilityChanged(ServicesAvailabilityChangedEventArgs args)
		{
			if (ServiceAvailabilityChanged != null)
			{
				// Handlers of this event receive only the event arguments, with no sender.
				RaiseEventSynchronousMarshalledNoThrow(ServiceAvailabilityChanged.GetInvocationList(), new object[] { args });
			}

			// After the general event, a change into Available also raises
			// ServicesBecameAvailable, and any other change that is not between two unavailable
			// states raises ServicesBecameUnavailable.
			if (args.IsChangeToAvailable)
			{
				OnServicesBecameAvailable(new EventArgs());
			}
			else if (!args.IsChangeBetweenUnavailableStates)
			{
				OnServicesBecameUnavailable(new EventArgs());
			}
		}

		private void OnServicesBecameAvailable(EventArgs args)
		{
			if (ServicesBecameAvailable != null)
			{
				RaiseEventSynchronousMarshalledNoThrow(ServicesBecameAvailable.GetInvocationList(), new object[] { this, args });
			}
		}

		private void OnServicesBecameUnavailable(EventArgs args)
		{
			if (ServicesBecameUnavailable != null)
			{
				RaiseEventSynchronousMarshalledNoThrow(ServicesBecameUnavailable.GetInvocationList(), new object[] { this, args });
			}
		}

		/// <summary>
		/// RaiseEventSynchronousMarshalledNoThrow
		/// </summary>
		protected ExceptionCollectionException RaiseEventSynchronousMarshalledNoThrow(Delegate[] delegateList, object[] args)
		{
			// The "Marshalled" variants pass true as the third EventRaiser argument and the Wtf
			// variant passes false; only this variant returns the collected handler exceptions
			// instead of throwing them.
			return _eventRaiser.RaiseSynchronouslyNoThrow(delegateList, args, true, null);
		}

		/// <summary>
		/// RaiseEventSynchronousMarshalled
		/// </summary>
		protected void RaiseEventSynchronousMarshalled(Delegate[] delegateList, object[] args, IStoppable stoppable)
		{
			_eventRaiser.RaiseSynchronously(delegateList, args, true, stoppable);
		}

		/// <summary>
		/// RaiseEventSynchronousMarshalledWtf
		/// </summary>
		protected void RaiseEventSynchronousMarshalledWtf(Delegate[] delegateList, object[] args, IStoppable stoppable)
		{
			_eventRaiser.RaiseSynchronously(delegateList, args, false, stoppable);
		}

		/// <summary>
		/// RaiseEventSynchronousMarshalled
		/// </summary>
		protected void RaiseEventSynchronousMarshalled(Delegate[] delegateList, object[] args)
		{
			RaiseEventSynchronousMarshalled(delegateList, args, null);
		}


		/// <summary>
		/// OverridableMethodPattern
		/// </summary>
		protected virtual void BeforeConnect()
		{
		}

		/// <summary>
		/// OverridableMethodPattern
		/// </summary>
		protected virtual void AfterConnect()
		{
		}

		/// <summary>
		/// OverridableMethodPattern
		/// </summary>
		[Localizable(false)]
		protected virtual void BeforeDisconnect()
		{
			Trace.WriteLine("ServicesClientBase.BeforeDisconnect");
		}

		/// <summary>
		/// OverridableMethodPattern
		/// </summary>
		[Localizable(false)]
		protected virtual void AfterDisconnect()
		{
			Trace.WriteLine("ServicesClientBase.AfterDisconnect");
		}

		/// <summary>
		/// OverridableMethodPattern
		/// </summary>
		protected virtual void Subscribe()
		{
		}

		/// <summary>
		/// OverridableMethodPattern
		/// </summary>
		[Localizable(false)]
		protected virtual void Unsubscribe()
		{
			Trace.WriteLine("ServicesClientBase.Unsubscribe");
		}


		/// <summary>
		/// ClearlyDescribeWhatIsBeingDoneAndWhyItCannotBePerformed
		/// </summary>
		[Localizable(false)]
		protected void AssertServices(string actionDescription)
		{
			// Both conditions are required. For example, AssertServices("load") with a null proxy
			// throws "Services: Cannot 'load' because services are null."
			if (Services == null || Availability != ServicesAvailabilityState.Available)
			{
				string reason = (Services == null) ? "services are null" : "services are not available";
				string desc = string.Format("Services: Cannot '{0}' because {1}.", actionDescription, reason);
				throw new ServicesUnavailableException(desc);
			}
		}


		/// <summary>
		/// ClearlyDescribeWhatIsBeingDoneAndWhyItCannotBePerformed
		/// </summary>
		protected IIDServices GetAssertedServices(string actionDescription)
		{
			AssertServices(actionDescription);
			return Services;
		}

		/// <summary>
		/// ChangeObjectStateAndNotifyOfChange
		/// </summary>
		protected virtual void SetServicesAvailability(ServicesAvailabilityState availability, bool forceReregister)
		{
			// Setting the current value again does nothing, so no duplicate events are raised.
			if (Availability != availability)
			{
				var prevAvailability = Availability;
				_availability = availability;
				if (Availability == ServicesAvailabilityState.Available)
				{
					// Subscribe runs again on entering Available unless the stub is returning from
					// UnavailableMaintainingState, where the server kept the subscriptions;
					// forceReregister overrides this after a detected server restart.
					if (forceReregister || prevAvailability != ServicesAvailabilityState.UnavailableMaintainingState)
					{
						Subscribe();
					}
				}
				OnServicesAvailabilityChanged(new ServicesAvailabilityChangedEventArgs(Url.ServicesRemotingName, prevAvailability, Availability));
			}
		}

		private IIDServices GetServicesProxy()
		{
			var url = Url.ToServicesUrlString();
			// Activator.GetObject only builds a proxy without contacting the server, so
			// reachability is checked by the later TestConnection calls.
			var result = (IIDServices)Activator.GetObject(ServicesType, url);
			if (result == null)
			{
				throw new CouldNotCreateProxyException();
			}
			return result;
		}

		private void TestConnectivity_Private()
		{
			Services.TestConnection();
		}

		protected virtual void TestConnection_ClientConnecting()
		{
			// Tells the server which machine is connecting.
			Services.TestConnection_ClientConnecting(Environment.MachineName);
		}

		/// <summary>
		/// ResetDoingThingsThatNeedToBeDoneWhenErrorOccurs
		/// </summary>
		private void ResetForError()
		{
			Reset(ServicesAvailabilityState.Unspecified);
		}

		/// <summary>
		/// ResetDoingThingsThatNeedToBeDoneWhenDisconnecting
		/// </summary>
		private void ResetForDisconnect()
		{
			Reset(ServicesAvailabilityState.Disconnected);
		}

		/// <summary>
		/// CommonCleanupBreakout
		/// </summary>
		private void Reset(ServicesAvailabilityState state)
		{
			// Clearing the Uri makes the next established connection set a new baseline, so it is
			// not mistaken for a restart.
			_currentUri = null;
			_services = null;
			_availability = state;
		}

		private static string Describe(GenuineEventArgs e)
		{
			return GenuineChannelsHelper.Describe(e);
		}

		[Localizable(false)]
		internal void HandleGenuineChannelsGlobalEvent(object sender, GenuineEventArgs e)
		{
			lock (_handleGenuineChannelsEventLock)
			{
				try
				{
					var action = "NoAction";
					var descr = string.Empty;
					// Events are acted on only while connected or holding state, and only for this
					// stub's server URL; all other events are still described below with action
					// "NoAction".
					if (Availability != ServicesAvailabilityState.Disconnected &&
						Availability != ServicesAvailabilityState.Unspecified &&
						e.HostInformation != null &&
						e.HostInformation.Url == Url.ToServicesServerUrlString()
						)
					{
						if (e.EventType == GenuineEventType.GeneralConnectionReestablishing)
						{
							descr = "GenuineEventType.GeneralConnectionReestablishing";
							// A reestablishing connection moves the state to
							// UnavailableMaintainingState without dropping the proxy.
							HandleServerConnectionUnavailable();
							action = "HandleServerConnectionUnavailable";
						}
						else if (e.EventType == GenuineEventType.GeneralConnectionEstablished)
						{
							descr = "GenuineEventType.GeneralConnectionEstablished";
							var serverRestarted = HandleServerConnectionAvailable(e.HostInformation.Uri);
							action = "HandleServerConnectionAvailable: serverRestarted=" + serverRestarted.ToString();
						}
						else if (e.EventType == GenuineEventType.GeneralServerRestartDetected && Services != null)
						{
							descr = "GenuineEventType.GeneralServerRestartDetected";
							// An exception from this test reaches the outer catch.
							Services.TestConnection();
							action = "TestConnection (for GeneralServerRestartDetected)";
						}
						else if (e.EventType == GenuineEventType.GeneralConnectionClosed
							|| e.EventType == GenuineEventType.SpecificConnectionClosed)
						{
							// Closed events whose source exception is exactly
							// ServerHasBeenRestarted leave the state untouched, and descr stays
							// empty when it is logged.
							if (!(e.SourceException != null && e.SourceException.GetType() == typeof(ServerHasBeenRestarted)))
							{
								descr = string.Format("{0}", e.EventType);
								HandleServerConnectionClosed();
								action = "HandleServerConnectionClosed";
							}
						}

						AppContext.One.Logger.Log(descr);
					}

					// A separate try, so a failure while describing the event or in a
					// NetworkEventDescribed handler is only traced and never reaches the outer
					// handler.
					try
					{
						string description = string.Format("{0}: {1}", action, Describe(e));
						OnNetworkEventDescribed(new StringArgs(description));
					}
					catch (Exception ex)
					{
						Trace.WriteLine("ServicesClientBase.HandleGenuineChannelsGlobalEvent: OnNetworkEventDescribed: eating exception: " + ex.Message);
					}
				}
				catch (Exception ex)
				{
					string description = "ServicesClientBase.HandleGenuineChannelsGlobalEvent: CAUGHT: " + ex.Message;
					Trace.WriteLine(description);
					// The application exception handler decides: if it returns true, the error is
					// described and rethrown; otherwise it is swallowed.
					if (AppContext.One.ExHandler.Handle(ex))
					{
						OnNetworkEventDescribed(new StringArgs(description));
						throw;
					}
				}
			}
		}

		private void HandleServerConnectionUnavailable()
		{
			SetServicesAvailability(ServicesAvailabilityState.UnavailableMaintainingState, false);
		}

		private bool HandleServerConnectionAvailable(string uri)
		{
			var serverRestarted = false;

			try
			{
				// The first Uri seen becomes the baseline. For example, with "A" recorded and an
				// event carrying "B", a new proxy is created and tested, "B" is recorded, and
				// Available is set with forced re-subscription.
				if (_currentUri == null)
				{
					_currentUri = uri;
				}
				if (_currentUri != uri)
				{
					serverRestarted = true;
					_services = GetServicesProxy();
					Services.TestConnection();
					_currentUri = uri;
				}
				SetServicesAvailability(ServicesAvailabilityState.Available, serverRestarted);
			}
			catch (Exception)
			{
				// A failed reconnection drops the proxy and returns to Unspecified without raising
				// an event, then rethrows to HandleGenuineChannelsGlobalEvent.
				ResetForError();
				throw;
			}

			return serverRestarted;
		}

		private void HandleServerConnectionClosed()
		{
			var currentAvailability = Availability;
			// Unlike Disconnect, this path drops the proxy without calling Unsubscribe or the
			// disconnect hooks.
			ResetForDisconnect();
			OnServicesAvailabilityChanged(new ServicesAvailabilityChangedEventArgs(Url.ServicesRemotingName, currentAvailability, ServicesAvailabilityState.Disconnected));
		}
	}
}
