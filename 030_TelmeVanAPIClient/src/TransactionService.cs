using System;
using System.ComponentModel;
using System.ServiceModel.Channels;
using TelmeVan.API.Objects;
using TelmeVan.APIClient.TransactionAPI;

namespace TelmeVan.APIClient
{
	/// <summary> This is the static API client object for Transactions </summary>
	public class TransactionService : IApiService, ICallbackAPI
	{
		/// <summary> Backing variable for API </summary>
		private TransactionAPIClient _transactionAPI = null;

		/// <summary> Singleton instance object </summary>
		private static TransactionService _instance = null;

		/// <summary> Private constructor for singleton pattern </summary>
		private TransactionService()
		{
			this.HostAddress = null;
			this.Callback = new TransactionCallback();
		}

		/// <summary> Singleton object reference </summary>
		public static TransactionService Instance
		{
			get
			{
				if (_instance == null)
				{
					_instance = new TransactionService();
				}
				return _instance;
			}
		}

		/// <summary>Subscribes the client to the servers channel for updates</summary>
		[Localizable(false)]
		public void Subscribe(string authUserName, string password)
		{
			if (this.HostAddress == null)
			{
				throw new InvalidOperationException("Cannot subscribe until HostAddress is set");
			}

			this.Unsubscribe();

			var instanceContext = new System.ServiceModel.InstanceContext(Callback);

			// endpoint config
			var endpointAddress = new System.ServiceModel.EndpointAddress(
				new Uri(this.HostAddress),
				System.ServiceModel.EndpointIdentity.CreateDnsIdentity("TELMEVAN_CERT"),
				Array.Empty<AddressHeader>());

			_transactionAPI = new TransactionAPIClient(instanceContext, "TransactionAPIEndpoint", endpointAddress);
			_transactionAPI.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = System.ServiceModel.Security.X509CertificateValidationMode.PeerOrChainTrust;

			_transactionAPI.InnerChannel.Faulted += (s, e) => InnerChannel_Faulted(authUserName, password);

			if (!_transactionAPI.Subscribe(authUserName, password))
			{
				_transactionAPI.Abort();
				this.Unsubscribe();
				throw new InvalidOperationException("The server refused the subscription");
			}
		}


		/// <summary> Tears down the client if the channel faulted for some reason</summary>
		[Localizable(false)]
		private void InnerChannel_Faulted(string authUserName, string password)
		{
			System.Diagnostics.Trace.WriteLine("API ERROR - API Client Transaction Service Faulted, Recreating");
			// abort old client
			if (_transactionAPI != null)
			{
				_transactionAPI.Abort();
			}
			this.Unsubscribe();
		}

		/// <summary>
		/// Unsubscribes the client from recieveing updates
		/// </summary>
		public void Unsubscribe()
		{
			if (_transactionAPI != null)
			{
				if (_transactionAPI.State != System.ServiceModel.CommunicationState.Closed)
				{
					_transactionAPI.Unsubscribe();
					_transactionAPI.Close();
				}
				_transactionAPI = null;
			}
		}

		/// <summary> The host address for the client to connect to </summary>
		public string HostAddress { get; set; }

		/// <summary> The callback object passed from the host </summary>
		public TransactionCallback Callback { get; private set; }
	}
}
