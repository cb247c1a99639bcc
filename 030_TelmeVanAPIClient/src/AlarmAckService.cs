/*
 * Keeps one duplex subscription to the remote alarm acknowledgement API so that server callbacks
 * reach the shared AlarmAckCallback. Every note, detail, response, permission, acknowledge and
 * clear request is passed on to QueryService.Instance rather than to this client. HostAddress must
 * be set before Subscribe, which drops any previous client, builds a new one and asks the server
 * to subscribe. A channel fault aborts the client and tries one resubscription with the
 * credentials captured at subscribe time, and a flag stops a failing resubscription from looping.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.ServiceModel;
using System.ServiceModel.Security;
using TelmeVan.API.Enums;
using TelmeVan.API.Objects;
using TelmeVan.APIClient.AlarmAckAPI;

namespace TelmeVan.APIClient
{
	public class AlarmAckService : IApiService, ICallbackAPI
	{
		private static AlarmAckService _instance;
		private AlarmAckAPIClient _alarmAckAPIClient;
		/// <summary>
		/// True only while InnerChannel_Faulted runs its own Subscribe, so a fault raised by that
		/// attempt does not start another one.
		/// </summary>
		private bool _resubscribing;
		public string HostAddress { get; set; }
		public AlarmAckCallback Callback { get; set; }

		private AlarmAckService()
		{
			HostAddress = null;
			// One callback object lives for the whole singleton and is wrapped in a new
			// InstanceContext on each Subscribe, so the same object keeps receiving server calls
			// across resubscriptions unless the property is replaced first.
			Callback = new AlarmAckCallback();
		}

		public static AlarmAckService Instance
		{
			get
			{
				if (_instance == null)
				{
					_instance = new AlarmAckService();
				}
				return _instance;
			}
		}

		public List<AlarmNote> RetrieveNotesForAlarm(string authUserName, string password, long alarmId)
		{
			// Queries and alarm actions go through QueryService and do not use the subscription
			// channel at all.
			return QueryService.Instance.RetrieveNotesForAlarm(authUserName, password, alarmId);
		}

		public List<AlarmDetail> RetrieveAlarmDetails(string authUserName, string password)
		{
			return QueryService.Instance.RetrieveAlarmDetails(authUserName, password);
		}

		public List<AlarmResponse> RetrieveAlarmResponses(string authUserName, string password, AlarmDetail alarmDetail)
		{
			return QueryService.Instance.RetrieveAlarmResponses(authUserName, password, alarmDetail);
		}

		public bool UserCanAddAlarmNotes(string authUserName, string password, string username)
		{
			return QueryService.Instance.UserCanAddAlarmNotes(authUserName, password, username);
		}

		public bool UserCanAcknowledgeAlarm(string authUserName, string password, long alarmId, string username)
		{
			return QueryService.Instance.UserCanAcknowledgeAlarm(authUserName, password, alarmId, username);
		}

		public bool UserCanClearAlarm(string authUserName, string password, long alarmId, string username)
		{
			return QueryService.Instance.UserCanClearAlarm(authUserName, password, alarmId, username);
		}

		public UserValidationResult AddAlarmNote(string authUserName, string authPassword, string username, string password,
			AlarmDetail alarmDetail, AlarmResponse response)
		{
			// The two overloads take either a predefined response or free text; both pass separate
			// credentials for the calling connection and for the user doing the action.
			return QueryService.Instance.AddAlarmNote(authUserName, authPassword, username, password, alarmDetail, response);
		}

		public UserValidationResult AddAlarmNote(string authUserName, string authPassword, string username, string password,
			AlarmDetail alarmDetail, string noteText)
		{
			return QueryService.Instance.AddAlarmNote(authUserName, authPassword, username, password, alarmDetail, noteText);
		}

		public UserValidationResult AcknowledgeAlarm(string authUserName, string authPassword, string username, string password,
			AlarmDetail alarmItem)
		{
			return QueryService.Instance.AcknowledgeAlarm(authUserName, authPassword, username, password, alarmItem);
		}

		public UserValidationResult ClearAlarm(string authUserName, string authPassword, string username, string password,
			AlarmDetail alarmItem)
		{
			return QueryService.Instance.ClearAlarm(authUserName, authPassword, username, password, alarmItem);
		}

		/// <summary>
		/// Connect to remote api host to get new alarms
		/// </summary>
		[Localizable(false)]
		public void Subscribe(string authUserName, string password)
		{
			if (HostAddress == null)
				throw new InvalidOperationException("Cannot subscribe until HostAddress is set");

			// Dropping the old client first means a repeated Subscribe replaces the subscription
			// rather than opening a second one.
			Unsubscribe();

			var context = new InstanceContext(Callback);
			_alarmAckAPIClient = new AlarmAckAPIClient(context, "AlarmAckAPIEndpoint",
				new EndpointAddress(new Uri(HostAddress), System.ServiceModel.EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT"))
			);
			_alarmAckAPIClient.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode =
				X509CertificateValidationMode.PeerOrChainTrust;
			// The lambda captures these credentials so a later fault can resubscribe without the
			// caller supplying them again.
			_alarmAckAPIClient.InnerChannel.Faulted += (s, e) => InnerChannel_Faulted(authUserName, password);
			if (!_alarmAckAPIClient.Subscribe(authUserName, password))
			{
				// After Abort the state is Closed, so Unsubscribe skips the server calls and only
				// clears the field before the refusal is thrown.
				_alarmAckAPIClient.Abort();
				Unsubscribe();
				throw new InvalidOperationException("The server refused the subscription");
			}
		}

		[Localizable(false)]
		private void InnerChannel_Faulted(string authUserName, string password)
		{
			Trace.WriteLine("API ERROR - API Client Alarm Ack Service Faulted, Recreating");
			// Abort leaves the channel Closed, so the following Unsubscribe just nulls the field
			// instead of calling the server over the broken channel.
			_alarmAckAPIClient?.Abort();
			Unsubscribe();
			// A subscribe that fails faults its own new channel within the call: that fault is not retried again.
			if (_resubscribing)
				return;
			_resubscribing = true;
			try
			{
				// Any failure is written to the trace and not rethrown, because no caller is
				// waiting on a fault handler.
				Subscribe(authUserName, password);
			}
			catch (Exception ex)
			{
				Trace.WriteLine("API ERROR - API Client Alarm Ack Service resubscribe failed: " + ex.Message);
			}
			finally
			{
				// Cleared in finally so that later faults can trigger a resubscription again, even
				// when this attempt threw.
				_resubscribing = false;
			}
		}

		public CommunicationState State => _alarmAckAPIClient == null ? CommunicationState.Closed : _alarmAckAPIClient.State;

		/// <summary>
		/// Stop connection to remote host
		/// </summary>
		public void Unsubscribe()
		{
			if (_alarmAckAPIClient != null)
			{
				// Only a client that is not yet Closed is told to unsubscribe and then closed; a
				// Closed client is simply dropped.
				if (_alarmAckAPIClient.State != CommunicationState.Closed)
				{
					_alarmAckAPIClient.Unsubscribe();
					_alarmAckAPIClient.Close();
				}

				_alarmAckAPIClient = null;
			}
		}
	}
}
