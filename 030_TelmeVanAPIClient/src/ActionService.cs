/*
 * Wraps one generated WCF action client behind a lazily created singleton and forwards door, rack,
 * area, point, time zone and building commands to the remote action API. InitActionAPIClient must
 * run before any other call that uses the client, because every forwarding method dereferences the
 * client field without a null check. It stores the endpoint configuration name and address so that
 * a channel fault can tear the client down and build a replacement with the same settings. Most
 * synchronous actions first pass their node and arguments to ActionArgumentValidator and send
 * nothing when it returns false, while the three building-wide commands are awaited straight
 * through.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.ServiceModel;
using System.ServiceModel.Security;
using System.Threading.Tasks;
using TelmeVan.API.Enums;
using TelmeVan.API.Objects;
using TelmeVan.APIClient.ActionAPI;

namespace TelmeVan.APIClient
{
	public class ActionService
	{
		/// <summary>
		/// Created on the first read of Instance; the private constructor leaves the client null
		/// until InitActionAPIClient runs.
		/// </summary>
		private static ActionService _instance;
		private TelmeVan.APIClient.ActionAPI.ActionAPIClient _actionApiClient;
		/// <summary>
		/// Kept only so InnerChannel_Faulted can rebuild the client with the same configuration
		/// name and address.
		/// </summary>
		private string _endpointConfigurationName;
		private string _remoteAddress;

		private ActionService()
		{
		}

		public static ActionService Instance => _instance ?? (_instance = new ActionService());

		/// <summary>
		/// Gets the current state of the service.
		/// </summary>
		public CommunicationState State => _actionApiClient == null ? CommunicationState.Closed : _actionApiClient.State;

		/// <summary>
		/// Connect to the action API service
		/// <param name="endpointConfigurationName"></param>
		/// <param name="remoteAddress"></param>
		/// </summary>
		public void InitActionAPIClient([Localizable(false)] string endpointConfigurationName, string remoteAddress)
		{
			// These are stored before the client is built so that fault recovery reuses them;
			// calling this method again simply replaces the client field with a new one.
			_endpointConfigurationName = endpointConfigurationName;
			_remoteAddress = remoteAddress;
			// The DNS identity is the name the service certificate must present, and with
			// PeerOrChainTrust below the certificate is accepted if it is in the trusted people
			// store or chains to a trusted root.
			_actionApiClient = new ActionAPIClient(endpointConfigurationName,
				new EndpointAddress(new Uri(remoteAddress),
					System.ServiceModel.EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT")));
			_actionApiClient.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode =
				X509CertificateValidationMode.PeerOrChainTrust;
			// Hooking the inner channel's Faulted event lets a broken channel be replaced
			// automatically, instead of leaving the singleton holding a faulted client.
			_actionApiClient.InnerChannel.Faulted += InnerChannel_Faulted;
		}

		[Localizable(false)]
		private void InnerChannel_Faulted(object sender, EventArgs e)
		{
			Trace.WriteLine("API ERROR - API Client Action Service Faulted, Recreating");
			// The handler is detached before Abort so the discarded client cannot call back in,
			// then InitActionAPIClient builds a fresh client from the stored values; Open is not
			// called on it here.
			_actionApiClient.InnerChannel.Faulted -= InnerChannel_Faulted;
			_actionApiClient.Abort();
			InitActionAPIClient(_endpointConfigurationName, _remoteAddress);
		}
		
		/// <summary>
		/// Finds out if the api client service is currently connected to the host
		/// </summary>
		public bool IsConnected()
		{
			// Any state other than Closed counts as connected, so Created, Opening, Opened and
			// Faulted all return true, while a client shut down by Abort or CloseClient returns
			// false.
			return _actionApiClient != null && (_actionApiClient.State != CommunicationState.Closed);
		}

		/// <summary>
		/// Open a connection to the api host
		/// </summary>
		public bool OpenClient()
		{
			// The result stays false when no client exists, when the client is already Opened, or
			// when opening throws, since the exception is swallowed and the caller never learns
			// why.
			var result = false;

			try
			{
				if (_actionApiClient != null)
				{
					if (_actionApiClient.State != CommunicationState.Opened)
					{
						if (_actionApiClient.State != CommunicationState.Created)
							_actionApiClient.Open();
						result = true;
					}
				}
			}
			catch (Exception)
			{
				// ignored
			}
			return result;
		}

		public void Abort()
		{
			if (_actionApiClient != null)
			{
				// Detaching first keeps InnerChannel_Faulted from rebuilding a client that is
				// being shut down on purpose; the field still holds the aborted client, so State
				// reports Closed until InitActionAPIClient runs again.
				_actionApiClient.InnerChannel.Faulted -= InnerChannel_Faulted;
				_actionApiClient.Abort();
			}
		}
		
		/// <summary>
		/// Close the connection to the host
		/// </summary>
		public void CloseClient()
		{
			if (_actionApiClient != null)
			{
				// Same detach as in Abort; Close is a graceful close and can block or throw where
				// Abort would not.
				_actionApiClient.InnerChannel.Faulted -= InnerChannel_Faulted;
				_actionApiClient.Close();
			}
		}

		/// <summary>
		/// Sent without validation; the default floorNumber of -1 and the empty reason are
		/// forwarded to the service unchanged.
		/// </summary>
		public void SendUserTypeAction(string authUserName, string password, short scpNumber, short sourceType, short sourceNumber, 
			short transactionCode, Guid userId, string computerName, short floorNumber = -1, string reason = "")
		{
			_actionApiClient.SendUserTypeAction(authUserName, password, scpNumber, sourceType, sourceNumber, transactionCode, userId,
				computerName, floorNumber, reason);
		}

		public void AccessAreaControl(string authUserName, string password, Node node, AreaSetCommand command, int occupancy)
		{
			// When the validator returns false the method returns quietly, sending nothing and
			// raising no error, so a caller cannot tell a rejected action from a sent one; the
			// node supplies both the namespace id and the node id.
			if (ActionArgumentValidator.ValidateAccessAreaControl(node, command, occupancy))
				_actionApiClient.ExecuteAction_AccessAreaControl(authUserName, password, node.NamespaceId, node.NodeId, command, occupancy);
		}

		public void ApbFreePass(string authUserName, string password, Node node, long cardNumber)
		{
			if (ActionArgumentValidator.ValidateApbFreePass(node, cardNumber))
				_actionApiClient.ExecuteAction_ApbFreePass(authUserName, password, node.NamespaceId, node.NodeId, cardNumber);
		}

		public void ArmDisarmMonitorPointGroup(string authUserName, string password, Node node, MonitorPointGroupCommand command,
			short overrideArgument)
		{
			if (ActionArgumentValidator.ValidateArmDisarmMonitorPointGroup(node))
				_actionApiClient.ExecuteAction_ArmDisarmMonitorPointGroup(authUserName, password, node.NamespaceId, node.NodeId, command,
					overrideArgument);
		}

		public void DoorElevatorMode(string authUserName, string password, Node node, AcrMode acrMode, string deviceName = "")
		{
			if (ActionArgumentValidator.ValidateAcrModeControl(node))
				_actionApiClient.ExecuteAction_DoorElevatorMode(authUserName, password, node.NamespaceId, node.NodeId,
					acrMode.AcrModeId, deviceName);
		}

		public void RackMode(string authUserName, string password, Node node, bool isFront, AcrMode acrMode, string deviceName = "")
		{
			// Unlike DoorElevatorMode, only NodeId is sent, with no NamespaceId, and the mode is
			// reduced to its AcrModeId.
			if (ActionArgumentValidator.ValidateAcrModeControl(node))
				_actionApiClient.ExecuteAction_RackMode(authUserName, password, node.NodeId, isFront, acrMode.AcrModeId, deviceName);
		}

		/// <summary>
		/// A plain query passed to the service with no validation; the client must already be
		/// initialised.
		/// </summary>
		public bool IsSingleTwoReaderRack(Int16 rackNodeId)
		{
			return _actionApiClient.IsSingleTwoReaderRack(rackNodeId);
		}

		public bool IsHalfRack(Int16 rackNodeId)
		{
			return _actionApiClient.IsHalfRack(rackNodeId);
		}

		public void ForcedOpenMask(string authUserName, string password, Node node, Int16 mask)
		{
			if (ActionArgumentValidator.ValidateForcedOpenMask(node))
				_actionApiClient.ExecuteAction_ForcedOpenMask(authUserName, password, node.NamespaceId, node.NodeId, mask);
		}

		public void HeldOpenMask(string authUserName, string password, Node node, Int16 mask)
		{
			if (ActionArgumentValidator.ValidateHeldOpenMask(node))
				_actionApiClient.ExecuteAction_HeldOpenMask(authUserName, password, node.NamespaceId, node.NodeId, mask);
		}

		public void MomentaryUnlock(string authUserName, string password, Node node, Int16 floorNumber, Int16 strikeTime,
			Int16 heldOpenTime, Int16 preAlarmTime, string deviceName = "")
		{
			if (ActionArgumentValidator.ValidateAcrMomentaryUnlock(node, strikeTime, heldOpenTime, preAlarmTime))
				_actionApiClient.ExecuteAction_MomentaryUnlock(authUserName, password, node.NamespaceId, node.NodeId, floorNumber, 
					strikeTime, heldOpenTime, preAlarmTime, deviceName);
		}

		public void LockAux(string authUserName, string password, Node node, string deviceName = "")
		{
			// LockAux and UnlockAux reuse the momentary-unlock validator with all three times set
			// to zero, and like the other aux and rack commands they send only NodeId.
			if (ActionArgumentValidator.ValidateAcrMomentaryUnlock(node, 0, 0, 0))
				_actionApiClient.ExecuteAction_AuxLock(authUserName, password, node.NodeId, deviceName);  
		}

		public void UnlockAux(string authUserName, string password, Node node, string deviceName = "")
		{
			if (ActionArgumentValidator.ValidateAcrMomentaryUnlock(node, 0, 0, 0))
				_actionApiClient.ExecuteAction_AuxUnlock(authUserName, password, node.NodeId, deviceName);
		}

		public void MomentaryUnlockAux(string authUserName, string password, Node node, Int16 strikeTime, string deviceName = "")
		{
			// Only strikeTime is real here; held-open and pre-alarm times go to the validator as
			// zero and are not sent to the service.
			if (ActionArgumentValidator.ValidateAcrMomentaryUnlock(node, strikeTime, 0, 0))
				_actionApiClient.ExecuteAction_AuxMomentaryUnlock(authUserName, password, node.NodeId, strikeTime, deviceName);
		}

		public void MomentaryUnlockRack(string authUserName, string password, Node node, bool isFront, Int16 strikeTime,
			string deviceName = "")
		{
			if (ActionArgumentValidator.ValidateAcrMomentaryUnlock(node, strikeTime, 0, 0))
				_actionApiClient.ExecuteAction_MomentaryUnlockRack(authUserName, password, node.NodeId, isFront, strikeTime, deviceName);
		}

		public void MomentaryUnlockAbort(string authUserName, string password, Node node)
		{
			if (ActionArgumentValidator.ValidateMomentaryUnlockAbort(node))
				_actionApiClient.ExecuteAction_MomentaryUnlockAbort(authUserName, password, node.NamespaceId, node.NodeId);
		}

		public void ReaderLedMode(string authUserName, string password, Node node, LedMode ledMode)
		{
			if (ActionArgumentValidator.ValidateReaderLedMode(node, ledMode))
				_actionApiClient.ExecuteAction_ReaderLedMode(authUserName, password, node.NamespaceId, node.NodeId, ledMode);
		}

		public void TimeZoneControl(string authUserName, string password, Node node, TimeZoneCommand timeZoneCommand)
		{
			// The validator sees the whole command object, but only its TimeZoneCommandId is sent
			// to the service.
			if (ActionArgumentValidator.ValidateTimeZoneControl(node, timeZoneCommand))
				_actionApiClient.ExecuteAction_TimeZoneControl(authUserName, password, node.NamespaceId, node.NodeId, timeZoneCommand.TimeZoneCommandId);
		}

		public void MonitorPointMask(string authUserName, string password, Node node, bool maskPoint, string deviceName = "")
		{
			if (ActionArgumentValidator.ValidateMonitorPointMask(node))
				_actionApiClient.ExecuteAction_MonitorPointMask(authUserName, password, node.NamespaceId, node.NodeId, maskPoint, deviceName);
		}

		public void ControlPoint(string authUserName, string password, Node node, ControlPointCommand command, Int32 pulseOnTime,
			Int32 pulseOffTime, Int32 pulseCount, string deviceName = "")
		{
			if (ActionArgumentValidator.ValidateControlPoint(node, command, pulseOnTime, pulseOffTime, pulseCount))
				_actionApiClient.ExecuteAction_ControlPoint(authUserName, password, node.NamespaceId, node.NodeId, command, pulseOnTime,
					pulseOffTime, pulseCount, deviceName);
		}

		/// <summary>
		/// The building-wide commands skip ActionArgumentValidator and await the generated async
		/// proxy, so failures surface as exceptions on the returned task.
		/// </summary>
		public async Task Lockdown(string authUserName, string password, List<Int16> buildingIds, string deviceName = "")
		{
			await _actionApiClient.ExecuteAction_LockdownAsync(authUserName, password, buildingIds, deviceName);
		}

		public async Task Lockout(string authUsername, string password, List<Int16> buildingIds, string deviceName = "")
		{
			await _actionApiClient.ExecuteAction_LockoutAsync(authUsername, password, buildingIds, deviceName);
		}

		public async Task Clear(string authUserName, string password, List<Int16> buildingIds, string deviceName = "")
		{
			await _actionApiClient.ExecuteAction_ClearAsync(authUserName, password, buildingIds, deviceName);
		}
	}
}
