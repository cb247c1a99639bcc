/*
 * Attaches a DebugTracing message inspector to WCF traffic. It can be applied to a single endpoint
 * on the client or dispatch side, or, as a service behavior or attribute, to every endpoint
 * dispatcher of a service host. Only the Apply methods add inspectors; the binding-parameter and
 * validation hooks are empty. Each application adds its own DebugTracing instance, so applying it
 * twice to the same endpoint adds two inspectors.
 */
using System;
using System.Collections.ObjectModel;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using TelmeVan.Wcf.Extensions;
namespace TelmeVan.Wcf.Behaviors
{
    /// <summary>
    /// Deriving from Attribute lets the class be placed on a service type as well as added to
    /// behavior collections in code.
    /// </summary>
    public class DiagnosticBehavior : Attribute, IEndpointBehavior, IServiceBehavior
    {
        #region IEndpointBehavior
        void IEndpointBehavior.AddBindingParameters(ServiceEndpoint endpoint,
                                                        BindingParameterCollection bindingParameters)
        {
            /* not used */
        }
        void IEndpointBehavior.ApplyClientBehavior(ServiceEndpoint endpoint,
                                                    ClientRuntime clientRuntime)
        {
            // On a client proxy the inspector sees outgoing requests and the replies that come
            // back.
            clientRuntime.MessageInspectors.Add(new DebugTracing());
        }

        void IEndpointBehavior.ApplyDispatchBehavior(ServiceEndpoint endpoint,
                                                    EndpointDispatcher endpointDispatcher)
        {
            // On the service side only this one endpoint gets an inspector, unlike the
            // service-level hook below.
            endpointDispatcher.DispatchRuntime.MessageInspectors.Add(new DebugTracing());
        }

        void IEndpointBehavior.Validate(ServiceEndpoint endpoint)
        {
            /* not used */
        }
        #endregion
        #region IServiceBehavior
        void IServiceBehavior.AddBindingParameters(ServiceDescription
                                                            serviceDescription,
                                                ServiceHostBase serviceHostBase,
                                    Collection<ServiceEndpoint> endpoints,
                                    BindingParameterCollection bindingParameters)
        {
            /* not used */
        }
        void IServiceBehavior.ApplyDispatchBehavior(ServiceDescription serviceDescription,
                                                            ServiceHostBase serviceHostBase)
        {
            // Walks every channel dispatcher of the host and every endpoint inside it, so all
            // endpoints of the service are traced.
            foreach (ChannelDispatcher cdispatcher in serviceHostBase.ChannelDispatchers)
            {
                foreach (EndpointDispatcher edispatcher in cdispatcher.Endpoints)
                {
                    edispatcher.DispatchRuntime.MessageInspectors.Add(new DebugTracing());
                }
            }
        }
        void IServiceBehavior.Validate(ServiceDescription serviceDescription,
                                                    ServiceHostBase serviceHostBase)
        {
            /* not used */
        }
        #endregion IServiceBehaviors
    }
}
