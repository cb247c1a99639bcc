using TelmeVan.APIClient.DataAPI;
using TelmeVan.Common.DataContracts;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.ServiceModel;
using System.Data;
using System.ServiceModel.Security;
using System.ComponentModel;

namespace TelmeVan.APIClient
{
	/// <summary>
	/// Class to provide access to the DataAPI
	/// </summary>
	public class DataService
	{
		#region fields


		/// <summary>
		/// Created on first read of Instance and shared by every caller for the rest of the
		/// process.
		/// </summary>
		static DataService _instance;

		/// <summary>
		/// client for the PremiSys API
		/// </summary>
		PremiSysWcfServiceClient _dataAPIClient;

		#endregion

		#region constructor

		/// <summary>
		/// ctor
		/// </summary>
		private DataService()
		{
		}

		/// <summary>
		/// Lazy Singleton
		/// </summary>
		public static DataService Instance
        {
            get
            {
                // Creation is deferred to first access, so nothing is built until a caller asks
                // for the service.
                if (_instance == null)
                {
                    _instance = new DataService();
                }
                return _instance;
            }
        }

		#endregion

		#region properties

		/// <summary>
		/// Indicates the State of the API client
		/// </summary>
		public CommunicationState State
		{
			get
			{
				// Before InitDataAPIClient has run there is no client, so the state reports Closed
				// instead of throwing.
				if (_dataAPIClient != null)
				{
					return _dataAPIClient.State;
				}

				return CommunicationState.Closed;
			}
		}

		#endregion

		#region Init Client
		/// <summary>
		/// Initialize the DataAPI Client
		/// </summary>
		/// <param name="endpointConfigurationName"></param>
		/// <param name="remoteAddress"></param>
		public void InitDataAPIClient([Localizable(false)]string endpointConfigurationName, string remoteAddress)
		{
            // Replaces any client held before. The old one is not closed or unsubscribed here, so
            // callers that re-initialise should close or abort it first.
            _dataAPIClient = new PremiSysWcfServiceClient(endpointConfigurationName, remoteAddress);
			// PeerOrChainTrust accepts the service certificate if it is in the Trusted People
			// store or chains to a trusted root.
			_dataAPIClient.ClientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = X509CertificateValidationMode.PeerOrChainTrust;
			// This subscription is what makes the client rebuild itself. A faulted WCF channel
			// cannot be used again and can only be aborted.
			_dataAPIClient.InnerChannel.Faulted += InnerChannel_Faulted;
		}
		/// <summary>
		/// Reset the service
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		[Localizable(false)]
		void InnerChannel_Faulted(object sender, EventArgs e)
		{
			Trace.WriteLine("API ERROR - API Client Data Service Faulted, Recreating");
			// Unhook first so the aborted channel keeps no link to this service and cannot call
			// the handler again.
			_dataAPIClient.InnerChannel.Faulted -= InnerChannel_Faulted;
			// Abort, not Close, because Close on a faulted channel throws. The endpoint name and
			// address are still readable afterwards and are reused to build the new client. That
			// client is left in Created, and WCF opens it on its first call.
			_dataAPIClient.Abort();
			// reset the service
			InitDataAPIClient(_dataAPIClient.Endpoint.Name, _dataAPIClient.Endpoint.Address.Uri.ToString());
		}
		/// <summary>
		/// Abort
		/// </summary>
		public void Abort()
		{
			// Does nothing before initialisation. Abort ends in Closed, not Faulted, so it does
			// not start the rebuild in InnerChannel_Faulted.
			if (_dataAPIClient != null)
			{
				_dataAPIClient.Abort();
			}
		}


		#endregion

		#region Open/Close Client
		/// <summary>
		/// Opens the DataAPI Connection, since we're using a Singleton model
		/// this method is standalone instead of being part of the Constructor
		/// </summary>
		public void OpenClient()
		{
			if (_dataAPIClient != null)
			{
				// Acts only when the state is Created, the only state WCF can open. A client that is
				// already open, closed or faulted is left as it is.
				if (_dataAPIClient.State == CommunicationState.Created)
				{
					_dataAPIClient.Open();
				}
			}
		}

		/// <summary>
		/// Closes the DataAPI Connection
		/// </summary>
		public void CloseClient()
		{
			if (_dataAPIClient != null)
			{
				// Unhook before closing so a fault raised while closing does not rebuild a client
				// the caller meant to shut down.
				_dataAPIClient.InnerChannel.Faulted -= InnerChannel_Faulted;
				_dataAPIClient.Close();
			}
		}
		#endregion

		#region DataAPI

		/// <summary>
		/// Every DataAPI call sends the credentials with the request. Calling any of them before
		/// InitDataAPIClient throws NullReferenceException, because no client exists yet.
		/// </summary>
		public DataSet RetrieveDbSchemaInfo(string username, string password)
		{
			return _dataAPIClient.RetrieveDbSchemaInfo(username, password);
		}

		/// <summary>
		/// Get cardholder info
		/// </summary>
		/// <param name="username"></param>
		/// <param name="password"></param>
		/// <param name="cardholderId"></param>
		/// <returns></returns>
		public DataSet RetrieveFullCardHolderDataByCardHolderId(string username, string password, ulong cardholderId)
		{
			return _dataAPIClient.RetrieveFullCardHolderDataByCardHolderId(username, password, cardholderId);
		}

		/// <summary>
		/// Save Cardholder info
		/// </summary>
		/// <param name="username"></param>
		/// <param name="password"></param>
		/// <param name="dataSet"></param>
		/// <returns></returns>
		public bool SaveFullCardHolderData(string username, string password, DataSet dataSet)
		{
			return _dataAPIClient.SaveFullCardHolderData(username, password, dataSet);
		}

		public bool SaveCardholderTableData(string username, string password, DataSet dataSet)
		{
			return _dataAPIClient.SaveCardholderTableData(username, password, dataSet);
		}

		/// <summary>
		/// Enum CardHolders
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="passWord"></param>
		/// <param name="searchFirstName"></param>
		/// <param name="searchLastName"></param>
		/// <returns></returns>
		public List<IDCardHolder> EnumerateCardHolders(string userName, string passWord, string searchFirstName, string searchLastName)
		{
			// The proxy returns an array, and ToList copies it. A null result from the service
			// would surface as ArgumentNullException.
			return _dataAPIClient.EnumerateCardHolders(userName, passWord, searchFirstName, searchLastName).ToList();
		}

		/// <summary>
		/// CreateNew CardHolder
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="passWord"></param>
		/// <param name="firstName"></param>
		/// <param name="lastName"></param>
		/// <param name="title"></param>
		/// <returns></returns>
		public UInt64 CreateCardHolder(string userName, string passWord, string firstName, string lastName, string title)
		{
			return _dataAPIClient.CreateCardholder(userName, passWord, firstName, lastName, title);
		}

		/// <summary>
		/// CardHolder Read
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="passWord"></param>
		/// <param name="cardHolderID"></param>
		/// <returns></returns>
		public TelmeVan.Common.DataContracts.IDCardHolder CardHolderRead(string userName, string passWord, Int64 cardHolderID)
		{
			// The ID is signed here while the other cardholder lookups take UInt64, so IDs above
			// Int64.MaxValue (9223372036854775807) cannot be passed to this call.
			return _dataAPIClient.CardHolderRead(userName, passWord, cardHolderID);
		}

		/// <summary>
		/// AddCardForCardholderEx
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="passWord"></param>
		/// <param name="cardholderId"></param>
		/// <param name="cardNumber"></param>
		/// <param name="accessGroupNumber"></param>
		/// <param name="activationDate"></param>
		/// <param name="expirationDate"></param>
		/// <param name="issueDate"></param>
		/// <param name="badgeTypeID"></param>
		/// <param name="isPrimary"></param>
		/// <returns></returns>
		public Int64 AddCardForCardholderEx(string userName, string passWord, UInt64 cardholderId, Int64 cardNumber, Int16 accessGroupNumber, DateTime? activationDate, DateTime? expirationDate, DateTime? issueDate, short? badgeTypeID, bool isPrimary)
		{
			// Null dates and a null badge type are passed through to the service unchanged. The
			// card number is signed here, unlike the UInt64 card numbers used elsewhere.
			return _dataAPIClient.AddCardForCardholderEx(userName, passWord, cardholderId, cardNumber, accessGroupNumber, activationDate, expirationDate, issueDate, badgeTypeID, isPrimary);
		}
		/// <summary>
		/// Assign Temp Access Card 
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="CardHolderID"></param>
		/// <param name="CardNumber"></param>
		/// <param name="ExpirationDate"></param>
		public bool AssignTempCardToCardHolder(string userName, string password, UInt64 CardHolderID, UInt64 CardNumber, DateTime ExpirationDate)
		{
			return _dataAPIClient.AssignTempCardToCardHolder(userName, password, CardHolderID, CardNumber, ExpirationDate);
		}

		public byte[] RetrieveImage(string userName, string password, UInt64 cardHolderID, bool useDefault)
		{
			return _dataAPIClient.RetrieveCardholderPhoto(userName, password, cardHolderID, useDefault);
		}

		/// <summary>
		/// Retrieve Signature
		/// </summary>
		/// <param name="username"></param>
		/// <param name="password"></param>
		/// <param name="cardholderId"></param>
		/// <param name="useDefault"></param>
		/// <returns></returns>
		public Byte[] RetrieveSignature(string username, string password, UInt64 cardholderId, bool useDefault)
		{
			return _dataAPIClient.RetrieveCardholderSignature(username, password, cardholderId, useDefault);
		}

		/// <summary>
		/// Save CardHolder Image
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardHolderID"></param>
		/// <param name="image"></param>
		/// <returns></returns>
		public bool SaveImage(string userName, string password, UInt64 cardHolderID, byte[] image)
		{
			return _dataAPIClient.SaveImage(userName, password, cardHolderID, image);
		}

		public bool SaveSignature(string username, string password, UInt64 cardholderId, byte[] image)
		{
			return _dataAPIClient.SaveSignature(username, password, cardholderId, image);
		}

		/// <summary>
		/// Retrieve Cardholder by Cardholder ID
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardHolderID"></param>
		/// <returns></returns>
		public IDCardHolder RetrieveCardholderByCardHolderID(string userName, string password, UInt64 cardHolderID)
		{
			return _dataAPIClient.RetrieveCardholderByCardHolderID(userName, password, cardHolderID);
		}

		/// <summary>
		/// CreateCardholderEx
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardHolderData"></param>
		/// <returns></returns>
		public IDCardHolder CreateCardholderEx(string userName, string password, IDCardHolder cardHolderData)
		{
			return _dataAPIClient.CreateCardholderEx(userName, password, cardHolderData);
		}

		/// <summary>
		/// Retrieve CardholderID by CardNumber
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardNumber"></param>
		/// <returns></returns>
		public UInt64 RetrieveCardholderIDByCardNumber(string userName, string password, UInt64 cardNumber)
		{
			return _dataAPIClient.RetrieveCardholderIDByCardNumber(userName, password, cardNumber);
		}

		/// <summary>
		/// Enumerate AccessGroups
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="contains"></param>
		/// <returns></returns>
		public List<IDAccessGroup> EnumerateAccessGroups(string userName, string password, string contains)
		{
			var _result = new List<IDAccessGroup>();
			try
			{
				_result = _dataAPIClient.EnumerateAccessGroups(userName, password, contains).ToList();
			}
			catch (Exception ex)
			{
				// Only the message is traced. The bare throw rethrows with the original stack
				// trace, so callers still see the service exception.
				Trace.WriteLine(ex.Message);
				throw;
			}

			return _result;
		}

		/// <summary>
		/// Enum Access Groups that Assigned to Cardholder
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardHolderID"></param>
		/// <param name="cardNumber"></param>
		/// <returns></returns>
		public List<IDAccessGroup> EnumerateAccessGroupsPerCardHolder(string userName, string password, ulong cardHolderID, ulong cardNumber)
		{
			return _dataAPIClient.AccessGroupsPerCardHolder(userName, password, cardHolderID, cardNumber).ToList();
		}

		/// <summary>
		/// Assign AccessGroup
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardNumber"></param>
		/// <param name="accessGroups"></param>
		/// <returns></returns>
		public bool AssignAccessGroup(string userName, string password, ulong cardNumber, List<int> accessGroups)
		{
			// A null list throws NullReferenceException before any call is made. An empty list
			// sends an empty array to the service.
			return _dataAPIClient.AssignAccessGroups(userName, password, cardNumber, accessGroups.ToArray());
		}

		/// <summary>
		/// UnAssign AccessGroup
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="cardNumber"></param>
		/// <param name="accessGroups"></param>
		/// <returns></returns>
		public bool UnAssignAccessGroup(string userName, string password, ulong cardNumber, List<int> accessGroups)
		{
			// Same list rules as AssignAccessGroup: null throws before the call, and empty sends
			// an empty array.
			return _dataAPIClient.UnAssignAccessGroups(userName, password, cardNumber, accessGroups.ToArray());
		}

		/// <summary>
		/// RetrieveBadgeTypeIDByDesc
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="password"></param>
		/// <param name="desc"></param>
		/// <returns></returns>
		public Int16 RetrieveBadgeTypeIDByDesc(string userName, string password, string desc)
		{
			return _dataAPIClient.RetrieveBadgeTypeIDByDesc(userName, password, desc);
		}

		/// <summary>
		/// Save AccessCard
		/// </summary>
		/// <param name="userName"></param>
		/// <param name="passWord"></param>
		/// <param name="cardData"></param>
		/// <returns></returns>
		public bool SaveAccessCard(string userName, string passWord, TelmeVan.Common.DataContracts.IDCard cardData)
		{
			return _dataAPIClient.SaveAccessCard(userName, passWord, cardData);
		}

		/// <summary>
		/// Download a card to a panel
		/// </summary>
		/// <param name="Username"></param>
		/// <param name="Password"></param>
		/// <param name="CardNumber"></param>
		/// <returns>bool indicating success for fail</returns>
		public bool DownloadCardToPanel(string Username, string Password, UInt64 CardNumber)
		{
			return _dataAPIClient.DownloadCardToPanel(Username, Password, CardNumber);
		}

		/// <summary>
		/// Delete a Card from the Panel
		/// </summary>
		/// <param name="Username"></param>
		/// <param name="Password"></param>
		/// <param name="CardNumber"></param>
		/// <returns>True for success Operation</returns>
		public bool DeleteCardFromPanel(string Username, string Password, UInt64 CardNumber)
		{
			return _dataAPIClient.DeleteCardFromPanel(Username, Password, CardNumber);
		}

		/// <summary>
		/// Add a card Reader Assignment
		/// </summary>
		/// <param name="username"></param>
		/// <param name="password"></param>
		/// <param name="cardNumber"></param>
		/// <param name="namespaceId"></param>
		/// <param name="acrId"></param>
		/// <returns></returns>
		public bool AddCardReaderAssignment(string username, string password, UInt64 cardNumber, short namespaceId, short acrId)
		{
			return _dataAPIClient.AddCardReaderAssignment(username, password, cardNumber, namespaceId, acrId);
		}

		/// <summary>
		/// Delete a card reader assignment
		/// </summary>
		/// <param name="username"></param>
		/// <param name="password"></param>
		/// <param name="cardNumber"></param>
		/// <param name="namespaceId"></param>
		/// <param name="acrId"></param>
		/// <returns></returns>
		public bool DeleteCardReaderAssignment(string username, string password, UInt64 cardNumber, short namespaceId, short acrId)
		{
			return _dataAPIClient.DeleteCardReaderAssignment(username, password, cardNumber, namespaceId, acrId);
		}

		/// <summary>
		/// Read all card reader assignments for the card number specified
		/// </summary>
		/// <param name="username"></param>
		/// <param name="password"></param>
		/// <param name="cardNumber"></param>
		/// <returns></returns>
		public List<Tuple<short, short>> ReadCardReaderAssignment(string username, string password, UInt64 cardNumber)
		{
			// Each tuple holds two shorts from the service; the list is a copy of the returned
			// array.
			return _dataAPIClient.ReadCardReaderAssignment(username, password, cardNumber).ToList();
		}
		#endregion
	}
}
