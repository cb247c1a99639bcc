namespace TelmeVan.APIClient.AlarmAckAPI {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="AlarmAckAPI.IAlarmAckAPI", CallbackContract=typeof(TelmeVan.APIClient.AlarmAckAPI.IAlarmAckAPICallback))]
    public interface IAlarmAckAPI {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IAlarmAckAPI/AlarmAckEvent")]
        void AlarmAckEvent(string authUserName, string password, TelmeVan.APIClient.AlarmAckAPI.AlarmAckEventArgs e);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IAlarmAckAPI/Subscribe", ReplyAction="http://tempuri.org/IAlarmAckAPI/SubscribeResponse")]
        bool Subscribe(string authUserName, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IAlarmAckAPI/Unsubscribe", ReplyAction="http://tempuri.org/IAlarmAckAPI/UnsubscribeResponse")]
        bool Unsubscribe();
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface IAlarmAckAPICallback {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/IAlarmAckAPI/OnAlarmAckEvent")]
        void OnAlarmAckEvent(TelmeVan.APIClient.AlarmAckAPI.AlarmAckEventArgs alarmAckDetails);
    }
}
