using System;

namespace TelmeVan.APIClient.StatusAPI
{
    using System.Runtime.Serialization;
    using System.ServiceModel;


    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AccessObjectType", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.API.Enums")]
    public enum AccessObjectType : short {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Site = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Channel = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Controller = 5,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        IoBoard = 7,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        TimeInterval = 13,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Input = 17,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Output = 19,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Reader = 21,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MonitorPoint = 27,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MonitorPointGroup = 60,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ControlPoint = 29,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Door = 70,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Elevator = 72,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Holiday = 11,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        TimeZone = 9,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        GlobalDoorGroup = 102,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        GlobalMonitorPointGroup = 107,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        GlobalElevatorGroup = 109,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        GlobalControlPointGroup = 113,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AccessArea = 33,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AlarmPointGroup = 125,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Cabinet = 152,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        IndicatorIcon = 163,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Unknown = -1,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="StatusAPI.IStatusAPI", CallbackContract=typeof(IStatusAPICallback))]
    public interface IStatusAPI {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IStatusAPI/StatusEvent")]
        void StatusEvent(string authUserName, string password, [System.ServiceModel.MessageParameterAttribute(Name="statusEvent")] TelmeVan.APIClient.StatusAPI.StatusEventArgs statusEvent1);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IStatusAPI/Subscribe", ReplyAction="http://tempuri.org/IStatusAPI/SubscribeResponse")]
        bool Subscribe(string authUserName, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IStatusAPI/Unsubscribe", ReplyAction="http://tempuri.org/IStatusAPI/UnsubscribeResponse")]
        bool Unsubscribe();
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface IStatusAPICallback {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IStatusAPI/OnStatusEvent")]
        void OnStatusEvent(TelmeVan.APIClient.StatusAPI.StatusEventArgs statusDetails);
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="StatusMessageType", Namespace="http://schemas.datacontract.org/2004/07/TelmeVan.API.Enums")]
    public enum StatusMessageType : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ControllerIdReport = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ControllerPortDriver = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        ControllerTransaction = 2,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        IoBoard = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ControlPoint = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MonitorPoint = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MonitorPointGroup = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Door = 7,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Elevator = 8,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AccessArea = 9,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        TimeZone = 10,
    }
}
