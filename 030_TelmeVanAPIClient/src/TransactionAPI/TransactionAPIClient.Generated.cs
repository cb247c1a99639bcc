using System;

namespace TelmeVan.APIClient.TransactionAPI
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="TransactionAPI.ITransactionAPI", CallbackContract=typeof(ITransactionAPICallback))]
    public interface ITransactionAPI {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/ITransactionAPI/TransactionEvent")]
        void TransactionEvent(string authUserName, string password, long transactionId, short transactionTypeId, short sourceTypeId, short transactionCode, long cardNumber, System.DateTime transactionTime, System.DateTime gmtTime);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ITransactionAPI/Subscribe", ReplyAction="http://tempuri.org/ITransactionAPI/SubscribeResponse")]
        bool Subscribe(string authUserName, string password);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/ITransactionAPI/Unsubscribe", ReplyAction="http://tempuri.org/ITransactionAPI/UnsubscribeResponse")]
        bool Unsubscribe();
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface ITransactionAPICallback {
        
        [System.ServiceModel.OperationContractAttribute(IsOneWay=true, Action="http://tempuri.org/ITransactionAPI/OnTransactionEvent")]
        void OnTransactionEvent(TelmeVan.API.Objects.TransactionDetails transaction, System.DateTime timestamp);
    }
}
