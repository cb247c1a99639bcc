// Stand-in for the TelmeVan API server (not in the repo): the server side of the parts of the
// QueryAPI, ActionAPI and StatusAPI contracts that the API client (030) reaches in its tests, with
// the operation actions and parameter names the client sends.
using System.Runtime.Serialization;
using System.ServiceModel;
using TelmeVan.API.Enums;
using TelmeVan.API.Objects;

namespace TelmeVanApiServer
{
	[ServiceContract]
	public interface IQueryAPI
	{
		[OperationContract(Action = "http://tempuri.org/IQueryAPI/GetUserSalt", ReplyAction = "http://tempuri.org/IQueryAPI/GetUserSaltResponse")]
		string GetUserSalt(string userId);

		[OperationContract(Action = "http://tempuri.org/IQueryAPI/ValidateUser", ReplyAction = "http://tempuri.org/IQueryAPI/ValidateUserResponse")]
		UserValidationResult ValidateUser(string userId, string hashPassword);

		[OperationContract(Action = "http://tempuri.org/IQueryAPI/SiteRead", ReplyAction = "http://tempuri.org/IQueryAPI/SiteReadResponse")]
		Site SiteRead(string authUserName, string password, short siteId);

		[OperationContract(Action = "http://tempuri.org/IQueryAPI/StatusRequest_Door", ReplyAction = "http://tempuri.org/IQueryAPI/StatusRequest_DoorResponse")]
		bool StatusRequest_Door(string authUserName, string password, short namespaceId, short nodeId);

		[OperationContract(Action = "http://tempuri.org/IQueryAPI/StatusRequest_Controller", ReplyAction = "http://tempuri.org/IQueryAPI/StatusRequest_ControllerResponse")]
		bool StatusRequest_Controller(string authUserName, string password, short namespaceId, short nodeId);
	}

	[ServiceContract]
	public interface IActionAPI
	{
		[OperationContract(Action = "http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlock", ReplyAction = "http://tempuri.org/IActionAPI/ExecuteAction_MomentaryUnlockResponse")]
		void ExecuteAction_MomentaryUnlock(string authUserName, string password, short nameSpaceId, short nodeId, short floorNumber, short strikeTime, short heldOpenTime, short preAlarmTime, string deviceName);
	}

	[ServiceContract(CallbackContract = typeof(IStatusAPICallback))]
	public interface IStatusAPI
	{
		[OperationContract(Action = "http://tempuri.org/IStatusAPI/Subscribe", ReplyAction = "http://tempuri.org/IStatusAPI/SubscribeResponse")]
		bool Subscribe(string authUserName, string password);

		[OperationContract(Action = "http://tempuri.org/IStatusAPI/Unsubscribe", ReplyAction = "http://tempuri.org/IStatusAPI/UnsubscribeResponse")]
		bool Unsubscribe();
	}

	public interface IStatusAPICallback
	{
		[OperationContract(IsOneWay = true, Action = "http://tempuri.org/IStatusAPI/OnStatusEvent")]
		void OnStatusEvent(StatusEventArgs statusDetails);
	}

	/// <summary>One status message: its kind, the nodes it is about and their attribute lists.</summary>
	[DataContract(Namespace = "http://schemas.datacontract.org/2004/07/TelmeVan.API.Objects")]
	public class StatusEventArgs
	{
		[DataMember] public StatusMessageType MessageType { get; set; }
		[DataMember] public Node[] Node { get; set; }
		[DataMember] public int[] IntStatusAttribs { get; set; }
		[DataMember] public short[] ShortStatusAttribs { get; set; }
		[DataMember] public bool[] BooleanStatusAttribs { get; set; }
		[DataMember] public string[] StringStatusAttribs { get; set; }
	}
}
