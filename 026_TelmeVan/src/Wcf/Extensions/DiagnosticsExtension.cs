using System;
using System.Linq;
using System.ServiceModel.Configuration;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Channels;
using System.ServiceModel;

namespace TelmeVan.Wcf.Extensions {
    /// <summary>
    /// Message inspector to aid in debugging.
    /// To use, add the following to the serviceBehaviors.serviceDebug tag:
    /// <add name="debugTracing" />
    /// </summary>
    
    public class DebugTracing : IDispatchMessageInspector, IClientMessageInspector {

        [System.ComponentModel.Localizable(false)]
        static Message WriteDebugOutput(MessageBuffer buffer, bool isServer) {
            Message m = buffer.CreateMessage();
            return buffer.CreateMessage();
        }

        public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext) {
            // Int32.MaxValue places no cap on the buffer, so the whole message is held in memory.
            request = WriteDebugOutput(request.CreateBufferedCopy(Int32.MaxValue), true);
            // The null correlation state is what BeforeSendReply later receives.
            return (null);
        }

        public void BeforeSendReply(ref Message reply, object correlationState) {
            reply = WriteDebugOutput(reply.CreateBufferedCopy(Int32.MaxValue), true);
        }

        public void AfterReceiveReply(ref Message reply, object correlationState) {
            reply = WriteDebugOutput(reply.CreateBufferedCopy(Int32.MaxValue), false);
        }

        public object BeforeSendRequest(ref Message request, IClientChannel channel) {
            request = WriteDebugOutput(request.CreateBufferedCopy(Int32.MaxValue), false);
            return (null);
        }
    }

    //This is class needs to be added to the app.config file of the service in order to trap 
    //all incoming and outgoing messages from and to this service
    public class DebugTracingConfigExtensionElement : BehaviorExtensionElement {
        public override Type BehaviorType
        {
            // The config element maps to DiagnosticBehavior, not to DebugTracing itself.
            get { return (typeof(TelmeVan.Wcf.Behaviors.DiagnosticBehavior)); }
        }
        protected override object CreateBehavior() {
            return (new TelmeVan.Wcf.Behaviors.DiagnosticBehavior());
        }
    }
}
