/*
 * Client-side proxy that forwards transaction, hardware-status, procedure and plugin-action
 * requests to a remote transaction handling service. Every public method follows one pattern: if
 * the base reports IsAvailable, it fetches the service object through GetAssertedServices with an
 * action description and passes its arguments straight through; otherwise it does nothing and
 * returns a default. Failures are traced and handed to AppContext.One.ExHandler, and the exception
 * is rethrown only when Handle returns true, so callers must cope with defaults after a swallowed
 * error. The five-argument ExecutePluginAction is the one method with its own logic: it asks the
 * service which variables an action uses and may prompt the user for their values before
 * executing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Services;
using TelmeVan.Extensions;
using TelmeVan.Services;
using PluginHostSupport.PluginVariables;

namespace TelmeVan.Access.Common.Clients
{
    /// <summary>
    /// Serializable, and implements the same service interface it calls, so callers can use it
    /// wherever an ITransactionHandlingServices is expected.
    /// </summary>
    [Serializable]
    public class TransactionHandlingClient : 
        ApplicationServicesClientBase,
        ITransactionHandlingServices
    {
        public override string ServicesName
        {
            get { return "TransactionHandlingServices"; }
        }

        /// <summary>
        /// Must stay in step with the cast in GetAssertedServices, which casts the base's service
        /// object to ITransactionHandlingServices and throws InvalidCastException if the object is
        /// of another type.
        /// </summary>
        public override Type ServicesType
        {
            get { return typeof(ITransactionHandlingServices); }
        }

        #region "Constructors & finalizers"

        /// <summary>
        /// The parameterless form takes the endpoint from the application settings'
        /// TransactionHandlingServicesUrl and chains to the URL constructor.
        /// </summary>
        public TransactionHandlingClient() : this(AppContext.One.Settings.TransactionHandlingServicesUrl){}

        public TransactionHandlingClient(ServicesUrl url) : base(url){}

        #endregion "Constructors & finalizers"

        #region "ITransaction handling interface methods"

        /// <summary>
        /// This functions handles the SCPReplyCardholder and SCPReplyConsole
        /// items sent from an SCP.  Those type of messages contain card swipe and PIN 
        /// number entry data etc and are handled as a transaction for processing purposes.
        /// </summary>
        /// <param name="trans">The SCPReplyMessage containing the relevant transaction data</param>
        [Localizable(false)]
        public void HandleTransaction(SCPReplyTransaction trans)
        {
            try
            {
                // When the service is not available the transaction is dropped silently, with no
                // exception and no trace entry.
                if (IsAvailable)
                {
                    GetAssertedServices("HandleTransaction").HandleTransaction(trans);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Handle decides the outcome: a true result rethrows with the original stack
                // through the bare throw, while false swallows the error and the method returns
                // normally.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        [Localizable(false)]
        public void HandleSoftwareTransaction(SCPReplyTransaction trans)
        {
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("HandleSoftwareTransaction").HandleSoftwareTransaction(trans);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        [Localizable(false)]
        public void HandleHardwareStatus(SCPReply statusMessage)
        {
            // Begin and end markers bracket the call; the end marker is also written after a
            // swallowed exception, but not after a rethrow.
            Trace.WriteLine("TransactionHandlingClient.HandleHardwareStatus: begin");
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("HandleHardwareStatus").HandleHardwareStatus(statusMessage);
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.HandleHardwareStatus: end");
        }

        [Localizable(false)]
        public void ResumeActionGroup(short procedureId, short actionGroupId)
        {
            Trace.WriteLine("TransactionHandlingClient.ResumeActionGroup: begin");
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("ResumeActionGroup").ResumeActionGroup(procedureId, actionGroupId);
                }
            }
            catch (Exception ex)
            {
                // Unlike the first three methods, the procedure and action group methods log only
                // the exception's Source and Message rather than the WriteToTrace output.
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.ResumeActionGroup: end");
        }

        [Localizable(false)]
        public void ExecuteActionGroup(short procedureId, short actionGroupId)
        {
            Trace.WriteLine("TransactionHandlingClient.ExecuteActionGroup: begin");
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("ExecuteActionGroup").ExecuteActionGroup(procedureId, actionGroupId);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.ExecuteActionGroup: end");
        }

        [Localizable(false)]
        public void AbortActionGroup(short procedureId)
        {
            Trace.WriteLine("TransactionHandlingClient.AbortActionGroup: begin");
            try
            {
                if (IsAvailable)
                {
                    // The service operation invoked here is AbortProcedure, with AbortActionGroup
                    // passed only as the description to GetAssertedServices; the remote side
                    // receives just procedureId.
                    GetAssertedServices("AbortActionGroup").AbortProcedure(procedureId);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.AbortActionGroup: end");
        }

        [Localizable(false)]
        public void AbortProcedure(short procedureId)
        {
            Trace.WriteLine("TransactionHandlingClient.AbortProcedure: begin");
            try
            {
                if (IsAvailable)
                {
                    GetAssertedServices("AbortProcedure").AbortProcedure(procedureId);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.AbortProcedure: end");
        }

        [Localizable(false)]
        public void NotifyControllerOnlineStatus(short controllerId, bool primaryOnline, bool redundantOnline)
        {
            Trace.WriteLine("TransactionHandlingClient.NotifyControllerOnlineStatus: begin");
            try
            {
                if (IsAvailable)
                {
                    // The primary and redundant online flags are forwarded separately and
                    // unchanged, together with the controller ID.
                    GetAssertedServices("NotifyControllerOnlineStatus").NotifyControllerOnlineStatus(controllerId, primaryOnline, redundantOnline);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.NotifyControllerOnlineStatus: end");
        }

        /// <summary>
        /// Executes plugin action on plugin device node.
        /// </summary>
        /// <param name="deviceNamespaceId">Plugin namespace Id.</param>
        /// <param name="deviceId">Plugin device node Id.</param>
        /// <param name="deviceConfiguration">Device namespace specific configuration of a device node.</param>
        /// <param name="actionId">Plugin action Id.</param>
        /// <param name="actionConfiguration">Plugin action specific configuration.</param>
        /// <returns>Execution result. Success or failure.</returns>
        public string ExecutePluginAction(Int16 deviceNamespaceId, Int16 deviceId, String deviceConfiguration, Int16 actionId, String actionConfiguration)
        {
            // Stays empty when the service is unavailable or an error is swallowed, so an empty
            // return carries no result from the service.
            var retVal = String.Empty;

            Trace.WriteLine("TransactionHandlingClient.ExecutePluginAction: begin");
            try
            {
                if (IsAvailable)
                {
                    // Starts empty so that, when the action uses no variables and the dialog is
                    // skipped, the service still receives a non-null dictionary.
                    Dictionary<String, String> pluginVariables = new Dictionary<String, string>();

                    // try retrieve the variables list, to see if we need to prompt the user
                    String[] variablesUsed = GetAssertedServices("EnumerateVariablesUsedByAction").EnumerateVariablesUsedByAction(actionId, deviceNamespaceId, actionConfiguration);

                    // Skip the dialog if no variables used, this way we back to previous basaviour when nothing is going to change for overtaken actions.
                    if (variablesUsed != null && variablesUsed.Length > 0)
                    {
                        // The dialog fills pluginVariables through its out parameter, replacing
                        // the empty dictionary created above with the values the user entered.
                        bool? doContinue = PluginVariablesEditorDialog.ShowDialog(variablesUsed.ToList(), out pluginVariables);
                        // Only an explicit false cancels; true and null both fall through to
                        // execution. The early return hands back the localized cancellation text
                        // and skips the end trace line.
                        if (doContinue == false) // null is ok
                            return Resources.Plugin_Action_execution_was_canceled_by_user;
                    }

                    // Calls the service's six-argument ExecutePluginAction directly rather than
                    // this class's overload, so the work is traced once, under this method's begin
                    // and end markers.
                    retVal = GetAssertedServices("ExecutePluginAction").ExecutePluginAction(deviceNamespaceId, deviceId, deviceConfiguration, actionId, actionConfiguration, pluginVariables);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.ExecutePluginAction: end");

            return retVal;
        }

        /// <summary>
        /// Executes plugin action on plugin device node.
        /// </summary>
        /// <param name="deviceNamespaceId">Plugin namespace Id.</param>
        /// <param name="deviceId">Plugin device node Id.</param>
        /// <param name="deviceConfiguration">Device namespace specific configuration of a device node.</param>
        /// <param name="actionId">Plugin action Id.</param>
        /// <param name="actionConfiguration">Plugin action specific configuration.</param>
        /// <param name="pluginVariables">Variables that can be used during action execution.</param>
        /// <returns>Execution result. Success or failure.</returns>
        [Localizable(false)]
        public String ExecutePluginAction(Int16 deviceNamespaceId, Int16 deviceId, String deviceConfiguration, Int16 actionId, String actionConfiguration, Dictionary<String, String> pluginVariables)
        {
            Trace.WriteLine("TransactionHandlingClient.ExecutePluginAction: begin");

            var retVal = String.Empty;

            try
            {
                if (IsAvailable)
                {
                    // This overload expects the caller to have collected variable values already;
                    // it does no enumeration and shows no dialog.
                    retVal = GetAssertedServices("ExecutePluginAction").ExecutePluginAction(deviceNamespaceId, deviceId, deviceConfiguration, actionId, actionConfiguration, pluginVariables);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.ExecutePluginAction: end");

            return retVal;
        }

        /// <summary>
        /// Enumerates variables used by the action
        /// </summary>
        /// <param name="actionId"></param>
        /// <param name="namespaceId"></param>
        /// <param name="actionConfiguration"></param>
        /// <returns></returns>
        [Localizable(false)]
        public String[] EnumerateVariablesUsedByAction(Int16 actionId, Int16 namespaceId, String actionConfiguration)
        {
            Trace.WriteLine("TransactionHandlingClient.EnumerateVariablesUsedByAction: begin");

            // An empty array rather than null is returned when the service is unavailable or an
            // error is swallowed, so callers can read Length; the service's own result may still
            // be null, which is why ExecutePluginAction checks for null as well.
            var retVal = new String[] { };

            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("EnumerateVariablesUsedByAction").EnumerateVariablesUsedByAction(actionId, namespaceId, actionConfiguration);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(String.Format("Source:{0}, Description:{1}", ex.Source, ex.Message));
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            Trace.WriteLine("TransactionHandlingClient.EnumerateVariablesUsedByAction: end");

            return retVal;
        }

        #endregion "ITransaction handling interface methods"

        #region "Private methods"

        protected ITransactionHandlingServices GetAssertedServices([Localizable(false)] string actionDescription)
        {
            // Wraps the base lookup, which takes the action description, and casts the result to
            // this client's interface so each public method can call the typed operation.
            return (ITransactionHandlingServices)base.GetAssertedServices(actionDescription);
        }

        #endregion "Private methods"
    }
}
