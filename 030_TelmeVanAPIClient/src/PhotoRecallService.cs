using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Security;
using TelmeVan.APIClient.PhotoRecallAPI;

namespace TelmeVan.APIClient
{
	/// <summary>
	/// Class to provide access to the PhotoRecallAPI
	/// </summary>
	public class PhotoRecallService
	{
		#region fields

		/// <summary>
		/// Created on first read of Instance and shared by every caller.
		/// </summary>
		static PhotoRecallService _instance;

		PhotoRecallAPIClient _photoRecallAPIClient;
		/// <summary>
		/// The credentials are kept so InnerChannel_Faulted can rebuild the client with the same
		/// user after a fault.
		/// </summary>
		string _userName;
		string _password;
		#endregion
		#region constructor
		/// <summary>
		/// ctor
		/// </summary>
		private PhotoRecallService()
		{
		}

		/// <summary>
		/// Lazy Singleton
		/// </summary>
		public static PhotoRecallService Instance
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new PhotoRecallService();
                }
                return _instance;
            }
        }
		#endregion

		#region Init Client

		/// <summary>
		/// Initialize the PhotoRecall client
		/// </summary>
		/// <param name="remoteAddress"></param>
		/// <param name="username"></param>
		/// <param name="password"></param>
		[Localizable(false)]
		public void Init(string remoteAddress, string username, string password)
		{
			_password = password;
			_userName = username;

			// Transport security with username credentials in the message. The second argument
			// turns on reliable sessions.
			var _bp = new NetTcpBinding(SecurityMode.TransportWithMessageCredential, true);
			_bp.Security.Message.ClientCredentialType = System.ServiceModel.MessageCredentialType.UserName;

			// The service certificate must present this DNS name, or WCF rejects the endpoint
			// identity and the call fails.
			var epa = new EndpointAddress(
				new Uri(remoteAddress),
				EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT"));

			_photoRecallAPIClient = new PhotoRecallAPIClient(_bp, epa);
			// PeerOrChainTrust accepts the service certificate if it is in the Trusted People
			// store or chains to a trusted root.
			_photoRecallAPIClient.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = X509CertificateValidationMode.PeerOrChainTrust;
			_photoRecallAPIClient.ClientCredentials.UserName.UserName = _userName;
			_photoRecallAPIClient.ClientCredentials.UserName.Password = _password;
			// This handler rebuilds the client whenever the channel faults.
			_photoRecallAPIClient.InnerChannel.Faulted += InnerChannel_Faulted;
		}

		/// <summary>
		/// Reset the service
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		[Localizable(false)]
		private void InnerChannel_Faulted(object sender, EventArgs e)
		{
			Trace.WriteLine("API ERROR - API Client PhotoRecall Service Faulted, Recreating");
			// Unhook and abort before re-initialising, since a faulted channel can only be
			// aborted. The address is read back from the aborted client, and the stored
			// credentials are reused.
			_photoRecallAPIClient.InnerChannel.Faulted -= InnerChannel_Faulted;
			_photoRecallAPIClient.Abort();
			// reset the service
			Init(_photoRecallAPIClient.Endpoint.Address.Uri.ToString(), _userName, _password);
		}
		/// <summary>
		/// abort
		/// </summary>
		public void Abort()
		{
			if (_photoRecallAPIClient != null)
			{
				_photoRecallAPIClient.Abort();
			}
		}
		#endregion

		#region Open/Close Client
		/// <summary>
		/// true if opened
		/// </summary>
		public bool IsOpened { get { return State == CommunicationState.Opened; } }

		/// <summary>
		/// Indicates the State of the API client
		/// </summary>
		public CommunicationState State
		{
			get
			{
				// Before Init there is no client, so the state reports Closed instead of throwing.
				if (_photoRecallAPIClient != null)
				{
					return _photoRecallAPIClient.State;
				}

				return CommunicationState.Closed;
			}
		}

		/// <summary>
		/// Open the API connection
		/// </summary>
		public void Open()
		{
			if (_photoRecallAPIClient != null)
			{
				// Skips Open when the client is already Opened or Opening, because calling Open in
				// those states throws InvalidOperationException.
				if (_photoRecallAPIClient.State != CommunicationState.Opened 
					&& _photoRecallAPIClient.State != CommunicationState.Opening)
				{
					_photoRecallAPIClient.Open();
				}
			}
		}

		/// <summary>
		/// Close the API connection
		/// </summary>
		public void Close()
		{
			if (_photoRecallAPIClient != null)
			{
				// Unhook before closing so a fault raised while closing does not rebuild the
				// client.
				_photoRecallAPIClient.InnerChannel.Faulted -= InnerChannel_Faulted;
				_photoRecallAPIClient.Close();
			}
		}
		#endregion

		#region PhotoRecallAPI


		/// <summary>
		/// Call the method on the server
		/// </summary>
		/// <param name="CardHolderID"></param>
		/// <param name="UseDefault"></param>
		/// <param name="IsDefault"></param>
		/// <returns></returns>
		public byte[] RetrieveCardholderPhoto(UInt64 CardHolderID, bool UseDefault, out bool IsDefault)
		{
			// The proxy takes the out flag as its first argument. This wrapper keeps it last in
			// its own signature.
			return _photoRecallAPIClient.RetrieveCardholderPhoto(out IsDefault, CardHolderID, UseDefault);
		}
		#endregion
	}
}
