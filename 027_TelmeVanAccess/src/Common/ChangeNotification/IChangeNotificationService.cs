namespace TelmeVan.Access.Common.ChangeNotification
{
    using System;
    using System.ServiceModel;
    using System.Threading.Tasks;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="ChangeNotification.IChangeNotificationService", CallbackContract=typeof(IChangeNotificationServiceCallback))]
    public interface IChangeNotificationService
    {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/SendNodeUpdate", ReplyAction="http://tempuri.org/IChangeNotificationService/SendNodeUpdateResponse")]
        void SendNodeUpdate(ChangeType type, short namespaceId, short nodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/SendNodeUpdate", ReplyAction="http://tempuri.org/IChangeNotificationService/SendNodeUpdateResponse")]
        System.Threading.Tasks.Task SendNodeUpdateAsync(ChangeType type, short namespaceId, short nodeId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/SendCardUpdate", ReplyAction="http://tempuri.org/IChangeNotificationService/SendCardUpdateResponse")]
        void SendCardUpdate(ChangeType type, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/SendCardUpdate", ReplyAction="http://tempuri.org/IChangeNotificationService/SendCardUpdateResponse")]
        System.Threading.Tasks.Task SendCardUpdateAsync(ChangeType type, ulong cardNumber);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/SendCardholderUpdate", ReplyAction="http://tempuri.org/IChangeNotificationService/SendCardholderUpdateResponse")]
        void SendCardholderUpdate(ChangeType type, long cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/SendCardholderUpdate", ReplyAction="http://tempuri.org/IChangeNotificationService/SendCardholderUpdateResponse")]
        System.Threading.Tasks.Task SendCardholderUpdateAsync(ChangeType type, long cardholderId);
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IChangeNotificationService/SendUpdate")]
        void SendUpdate(ChangeNotificationType changeType, string details);
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IChangeNotificationService/SendUpdate")]
        System.Threading.Tasks.Task SendUpdateAsync(ChangeNotificationType changeType, string details);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/Subscribe", ReplyAction="http://tempuri.org/IChangeNotificationService/SubscribeResponse")]
        void Subscribe();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/Subscribe", ReplyAction="http://tempuri.org/IChangeNotificationService/SubscribeResponse")]
        System.Threading.Tasks.Task SubscribeAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/Unsubscribe", ReplyAction="http://tempuri.org/IChangeNotificationService/UnsubscribeResponse")]
        void Unsubscribe();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IChangeNotificationService/Unsubscribe", ReplyAction="http://tempuri.org/IChangeNotificationService/UnsubscribeResponse")]
        System.Threading.Tasks.Task UnsubscribeAsync();
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface IChangeNotificationServiceCallback
    {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IChangeNotificationService/SendUpdateCallBack")]
        void SendUpdateCallBack(ChangeNotificationType changeType, string details);
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ChangeType", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.Service")]
    public enum ChangeType : int
    {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Add = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Update = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Delete = 2,

        // The name the gateway uses for an update.
        Modification = Update,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ChangeNotificationType", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.Service")]
    public enum ChangeNotificationType : int
    {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RelationSet = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        BuildingMode = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        HardwareStatus = 3,

        // The names the access UI uses for the notifications above: lockdown's building mode
        // changes and a hardware state change.
        HomeNotification = BuildingMode,
        HardwareStateUpdate = HardwareStatus,
    }
}
