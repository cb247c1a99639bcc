namespace TelmeVan.Access.Common.ChangeNotification {
    using System;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ChangeNotificationServiceClient : System.ServiceModel.DuplexClientBase<IChangeNotificationService>, IChangeNotificationService {

        public ChangeNotificationServiceClient(System.ServiceModel.InstanceContext callbackInstance) :
            base(callbackInstance) {
        }

        public ChangeNotificationServiceClient(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName) :
            base(callbackInstance, endpointConfigurationName) {
        }

        public ChangeNotificationServiceClient(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName, string remoteAddress) :
            base(callbackInstance, endpointConfigurationName, remoteAddress) {
        }

        public ChangeNotificationServiceClient(System.ServiceModel.InstanceContext callbackInstance, string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) :
            base(callbackInstance, endpointConfigurationName, remoteAddress) {
        }

        public ChangeNotificationServiceClient(System.ServiceModel.InstanceContext callbackInstance, System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
            base(callbackInstance, binding, remoteAddress) {
        }

        public void SendNodeUpdate(TelmeVan.Access.Common.ChangeNotification.ChangeType type, short namespaceId, short nodeId) {
            this.Channel.SendNodeUpdate(type, namespaceId, nodeId);
        }

        public System.Threading.Tasks.Task SendNodeUpdateAsync(TelmeVan.Access.Common.ChangeNotification.ChangeType type, short namespaceId, short nodeId) {
            return this.Channel.SendNodeUpdateAsync(type, namespaceId, nodeId);
        }

        public void SendCardUpdate(TelmeVan.Access.Common.ChangeNotification.ChangeType type, ulong cardNumber) {
            this.Channel.SendCardUpdate(type, cardNumber);
        }

        public System.Threading.Tasks.Task SendCardUpdateAsync(TelmeVan.Access.Common.ChangeNotification.ChangeType type, ulong cardNumber) {
            return this.Channel.SendCardUpdateAsync(type, cardNumber);
        }

        public void SendCardholderUpdate(TelmeVan.Access.Common.ChangeNotification.ChangeType type, long cardholderId) {
            this.Channel.SendCardholderUpdate(type, cardholderId);
        }

        public System.Threading.Tasks.Task SendCardholderUpdateAsync(TelmeVan.Access.Common.ChangeNotification.ChangeType type, long cardholderId) {
            return this.Channel.SendCardholderUpdateAsync(type, cardholderId);
        }

        public void SendUpdate(TelmeVan.Access.Common.ChangeNotification.ChangeNotificationType changeType, string details) {
            this.Channel.SendUpdate(changeType, details);
        }

        public System.Threading.Tasks.Task SendUpdateAsync(TelmeVan.Access.Common.ChangeNotification.ChangeNotificationType changeType, string details) {
            return this.Channel.SendUpdateAsync(changeType, details);
        }

        public void Subscribe() {
            this.Channel.Subscribe();
        }

        public System.Threading.Tasks.Task SubscribeAsync() {
            return this.Channel.SubscribeAsync();
        }

        public void Unsubscribe() {
            this.Channel.Unsubscribe();
        }

        public System.Threading.Tasks.Task UnsubscribeAsync() {
            return this.Channel.UnsubscribeAsync();
        }
    }
}
