using System.Collections.Generic;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.Access.Common.Services
{
    /// <summary>
    /// Provides functionality relating to the ASM's ability to respond to incoming transactions generated
    /// by the MC hardware. This service only dispatches the received message, but the act of responding to
    /// the transaction is implemented completely standalone of this service.
    /// </summary>
    public interface ITransactionHandlingServices
    {
        /// <summary>
        /// Separate entry points for hardware-generated and software-generated transactions.
        /// </summary>
        void HandleTransaction(SCPReplyTransaction trans);

        void HandleSoftwareTransaction(SCPReplyTransaction trans);

        /// <summary>
        /// Takes the raw reply rather than a transaction.
        /// </summary>
        void HandleHardwareStatus(SCPReply statusMessage);

        /// <summary>
        /// Tells a door controller to execute an action group.  Typically used with expansion devices.  
        /// </summary>
        /// <param name="procedureId">Procedure ID to execute</param>
        /// <param name="actionGroupId">Action group to execute</param>
        void ExecuteActionGroup(short procedureId, short actionGroupId);

        /// <summary>
        /// Tells a door controller to resume an action group.  Typically used with expansion devices.  
        /// </summary>
        /// <param name="procedureId">Procedure ID to execute</param>
        /// <param name="actionGroupId">Action group to execute</param>
        void ResumeActionGroup(short procedureId, short actionGroupId);

        /// <summary>
        /// Tells a door controller node to abort a procedure.  Typically used with expansion devices.
        /// </summary>
        /// <param name="procedureId">Procedure ID to abort</param>
        void AbortProcedure(short procedureId);

        /// <summary>
        /// Reports both the primary and the redundant link state in one call.
        /// </summary>
        void NotifyControllerOnlineStatus(short controllerId, bool primaryOnline, bool redundantOnline);
        
        /// <summary>
        /// Returns a string result, and the variables dictionary supplies values for the action.
        /// </summary>
        string ExecutePluginAction(short deviceNamespaceId, short deviceId, string deviceConfiguration, short actionId, string actionConfiguration, Dictionary<string, string> pluginVariables);

        /// <summary>
        /// Lists the variable names the action's configuration refers to.
        /// </summary>
        string[] EnumerateVariablesUsedByAction(short actionId, short namespaceId, string actionConfiguration);
    }
}
