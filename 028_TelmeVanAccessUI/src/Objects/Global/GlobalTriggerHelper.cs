using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Linq;
using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI.Objects.Global
{
    internal static partial class GlobalTriggerHelper
    {
        #region Methods

        /// <summary>
        /// Retrieves the SCP Id and the name of a controller based on the given lookup value.  These values will be sent
        /// back to the caller if they could be calculated.  If the controller could not be determined, the controller
        /// Id will be set to -1 and the controller name will be set to "Multiple".
        /// </summary>
        /// <param name="allControllerNodes">A collection of all controller nodes</param>
        /// <param name="lookupControllerId">A mercury controller Id</param>
        /// <param name="controllerId">Out parameter of controller's Id</param>
        /// <param name="controller">Out parameter of controller's name</param>
        internal static void GetControllerIdAndName(PremisysDataContext context, List<Node> allControllerNodes,
            short lookupControllerId, out short controllerId, [Localizable(false)]out string controller)
        {
            // These defaults are what the caller gets when no node has the given Id.
            controllerId = -1;
            controller = "Multiple";
            var controllerNodes = from nodes in allControllerNodes
                                  where nodes.Node_ID == lookupControllerId
                                  select nodes;

            //set the controller values
            if (controllerNodes.Any())
            {
                // Only the first matching node is used if several share the Id.
                Node controllerNode = controllerNodes.First();
                controllerId = controllerNode.Node_ID;
                controller = controllerNode.Name;
            }
        }

        /// <summary>
        /// Returns a value based on whether or not the given node is Global
        /// </summary>
        /// <param name="context">PremisysDataContext to use for making a query</param>
        /// <param name="namespaceId">The node's NameSpace_ID (should be the same as the Global NameSpace)</param>
        /// <param name="nodeId">The node's Node_ID</param>
        /// <returns></returns>
        /// <summary>
        /// The controllers of a triggering point: the controller above it in the hardware tree, or
        /// none when no controller is above it (as for a global group).
        /// </summary>
        internal static List<short> GetTriggeringPointControllerIds(PremisysDataContext context, bool isGlobal,
            short sourceTypeId, short namespaceId, short nodeId)
        {
            var controllerIds = new List<short>();
            var node = context.Nodes.FirstOrDefault(n => n.NameSpace_ID == namespaceId && n.Node_ID == nodeId);
            while (node != null)
            {
                if (node.NameSpace_ID == NameSpace.TelmeVan_AccessUI_SCP)
                {
                    controllerIds.Add(node.Node_ID);
                    break;
                }
                if (node.Parent_Node_ID == null)
                {
                    break;
                }
                var parentUiId = node.Parent_UI_ID;
                var parentId = node.Parent_Node_ID.Value;
                node = context.Nodes.FirstOrDefault(n => n.UI_ID == parentUiId && n.Node_ID == parentId);
            }
            return controllerIds;
        }

        internal static bool IsGlobal(PremisysDataContext context, short namespaceId, short nodeId)
        {
            // A node counts as global only when a GlobalGroups row matches both its Id and its
            // namespace.
            bool isGlobal = context.GlobalGroups.Where(globals => globals.GlobalGroup_ID == nodeId && globals.NameSpace_ID == namespaceId).Any();

            return isGlobal;
        }

        /// <summary>
        /// Determines if the Global Action Groups are cross controller.  If the IsCrossController flag
        /// changes the Global Action Group then IsCrossController flag will be updated and SubmitChanges
        /// will be called.  This method will go through each Global Action to determine if Cross Controller
        /// is set correctly.  If any action is not set correctly the IsCrossController flag of the action
        /// group will be set correctly.
        /// </summary>
        /// <param name="actionGroups">Global Action Groups that will be checked</param>
        internal static void UpdateRemoteHostRequired(PremisysDataContext context,
            List<GlobalActionGroup> actionGroups)
        {
            // Each level of the cascade runs in order: action groups first, then the procedures
            // that use changed groups, then the triggers of changed procedures. Each level decides
            // from the state the level before it has already saved.
            var touchedProcedures = new List<GlobalProcedure>();
            bool changed = false;

            foreach (GlobalActionGroup actionGroup in actionGroups)
            {
                // This discards any unsaved in-memory edits to the group and reloads it from the
                // database. The decision below is then based only on stored data.
                context.Refresh(RefreshMode.OverwriteCurrentValues, actionGroup);

                var possibleScpIds = new List<short>();
                bool isCrossController = false;
                var returnValues = from gaga in context.GlobalActionGroupActions
                                   join ga in context.GlobalActions on gaga.GlobalAction_ID equals ga.GlobalAction_ID
                                   where gaga.GlobalActionGroup_ID == actionGroup.GlobalActionGroup_ID
                                   select ga;
                List<GlobalAction> actionsInGroup = returnValues.ToList();

                foreach (GlobalAction action in actionsInGroup)
                {
                    // Only an explicit false means controllers were chosen by hand. A null value
                    // falls through to the else branch, where only the action's own SCP_ID and
                    // action type are used.
                    bool useActionControllerAssignment = (action.IsControllerSelectionAutomatic != null) && !action.IsControllerSelectionAutomatic.Value;

                    if (useActionControllerAssignment)
                    {
                        //Obtain the action controller identifiers associated with the action
                        List<GlobalActionController> actionControllers
                            = (from gac in context.GlobalActionControllers
                               where gac.GlobalAction_ID == action.GlobalAction_ID
                               select gac).ToList();

                        //if there is more than one action controller then this action is cross controller
                        if (actionControllers.Count > 1)
                        {
                            isCrossController = true;
                        }
                        else
                        {
                            isCrossController = false;
                        }

                        //Collect possible scp identifiers to use when determining whether or not to unset cross controller
                        foreach (GlobalActionController actionController in actionControllers)
                        {
                            // The controllers are collected across all actions in the group. For
                            // example, one action on 3 and another on 5 gives two Ids, so the
                            // group becomes cross controller below.
                            if (!possibleScpIds.Contains(actionController.Controller_ID))
                            {
                                possibleScpIds.Add(actionController.Controller_ID);
                            }
                        }
                    }
                    else
                    {
                        //Actions that are expected to invoke on all controllers should be cross controller
                        if ((action.IsControllerSelectionAutomatic != null) && (action.IsControllerSelectionAutomatic.Value))
                        {
                            // An action set to choose controllers automatically is treated as
                            // running on all controllers.
                            isCrossController = true;
                        }
                        else
                        {
                            if (action.SCPActionType_ID != null)
                            {
                                // A double-bad-card intrusion action adds no controller of its
                                // own.
                                if (action.SCPActionType_ID.Value != (int)SimpleActionType.Intrusion_DoubleBadCard)
                                {
                                    // -1 marks an action with no controller chosen yet, and that
                                    // also forces cross controller.
                                    if (action.SCP_ID == -1)
                                    {
                                        //New default Node case should cause cross controller to be flagged.
                                        isCrossController = true;
                                    }
                                    else
                                    {
                                        isCrossController = false;
                                        if (!possibleScpIds.Contains(action.SCP_ID))
                                        {
                                            possibleScpIds.Add(action.SCP_ID);
                                        }
                                    }
                                }
                                else
                                {
                                    isCrossController = false;
                                }
                            }
                        }
                    }

                    //Check to see if there are two or more possible scp identifiers and return true if there
                    //are two or more
                    if (possibleScpIds.Count > 1)
                    {
                        isCrossController = true;
                    }

                    // The scan stops at the first action that makes the group cross controller. A
                    // later action can therefore never clear the flag again.
                    if (isCrossController)
                    {
                        break;
                    }
                }

                // Changes are made only when the computed flag differs from the stored one, so
                // unchanged groups trigger no save and no cascade.
                if ((!isCrossController && actionGroup.IsCrossController) || (isCrossController && !actionGroup.IsCrossController))
                {
                    changed = true;
                    actionGroup.IsCrossController = isCrossController;

                    if (actionGroup.IsCrossController == false)
                    {
                        //Set the SCP Id of the action group, use the -1 in the case that there is no possible controllers
                        if (possibleScpIds.Count > 0)
                        {
                            // The group takes the first controller collected, or -1 when no action
                            // named one.
                            actionGroup.ScpId = possibleScpIds[0];
                        }
                        else
                        {
                            actionGroup.ScpId = -1;
                        }
                    }

                    //Add the assosiated procedures from the group to the list of procedures that will be 
                    //processed by the GlobalProcedureHelper
                    if (actionGroup.GlobalProcedureActionGroups != null)
                    {
                        foreach (GlobalProcedureActionGroup procedure in actionGroup.GlobalProcedureActionGroups)
                        {
                            // A procedure shared by several changed groups is queued only once.
                            if ((procedure != null) && (!touchedProcedures.Contains(procedure.GlobalProcedure)))
                            {
                                touchedProcedures.Add(procedure.GlobalProcedure);
                            }
                        }
                    }
                }
            }

            //Submit changes on the context if the action group had values changed
            if (changed)
            {
                // This has to be saved before the procedures are processed. Each procedure is
                // refreshed from the database, and it reads its groups' IsCrossController and
                // ScpId from there.
                context.SubmitChanges();
            }

            //Only update remote host if there are group actions that need to be updated
            if (touchedProcedures.Count > 0)
            {
                UpdateRemoteHostRequired(context, touchedProcedures);
            }
        }

        /// <summary>
        /// Determines if the Global Procedure is cross controller.  If the IsCrossController flag
        /// changes the Global Procedure then IsCrossController flag will be updated and SubmitChanges
        /// will be called.  This method will go through each Global Action to determine if Cross Controller
        /// is set correctly.
        /// </summary>
        /// <param name="procedures">Global Procedures that will be checked</param>
        internal static void UpdateRemoteHostRequired(PremisysDataContext context,
            List<GlobalProcedure> procedures)
        {
            var touchedTriggerPoints = new List<GlobalTrigger>();
            bool changed = false;

            foreach (GlobalProcedure procedure in procedures)
            {
                context.Refresh(RefreshMode.OverwriteCurrentValues, procedure);
                bool procedureChanged = false;

                //The Procedure MUST not be assigned the Global Mercury Node check first to be sure
                if (procedure.IsCrossController)
                {
                    // A procedure with more than four action groups is never placed on a single
                    // controller. Only procedures with four or fewer groups can have the flag
                    // cleared.
                    if (procedure.GlobalProcedureActionGroups.Count <= 4)
                    {
                        bool crossController = procedure.GlobalProcedureActionGroups.Where(ags => ags.GlobalActionGroup.IsCrossController).Any();

                        if (!crossController)
                        {
                            //Check to see if any of the assosiated action groups contain the same assignment
                            IEnumerable<short?> distinct = (from ags in procedure.GlobalProcedureActionGroups
                                                            where ags.GlobalActionGroup.ScpId != -1
                                                            select ags.GlobalActionGroup.ScpId).Distinct();
                            List<short?> distinctScpIds = distinct.ToList();

                            //Unset the cross controller flag if there is either no assigned action groups or only one
                            //assigned action groups.
                            if (distinctScpIds.Count <= 1)
                            {
                                // If every group is unassigned, scpId stays -1 and the procedure
                                // stays cross controller.
                                short? scpId = -1;

                                //Set the scp id to the first action group within the trigger point
                                if (distinctScpIds.Count == 1)
                                {
                                    scpId = distinctScpIds[0];
                                }

                                if (scpId.HasValue && scpId != -1)
                                {
                                    short procedureIndex = -1;
                                    // If the controller has no free procedure index, nothing is
                                    // changed and the procedure stays cross controller.
                                    if (IsValidProcedureIndex(context, scpId.Value, procedure.GlobalProcedure_ID, out procedureIndex))
                                    {
                                        procedureChanged = true;
                                        procedure.IsCrossController = false;
                                        procedure.SCP_ID = scpId;
                                        procedure.SCP_Procedure_Index = procedureIndex;
                                        // This is saved at once because IsValidProcedureIndex
                                        // reads taken indexes from the database. Without it, the
                                        // next procedure moved to the same controller could get
                                        // the same index.
                                        context.SubmitChanges();
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // These rules mirror the branch above: more than four groups, any
                    // cross-controller group, or groups on two or more distinct controllers each
                    // force the procedure to be cross controller with no SCP assignment.
                    if (procedure.GlobalProcedureActionGroups.Count > 4)
                    {
                        procedureChanged = true;
                        procedure.IsCrossController = true;
                        procedure.SCP_ID = -1;
                        procedure.SCP_Procedure_Index = -1;
                    }
                    else
                    {
                        bool crossController = procedure.GlobalProcedureActionGroups.Where(ags => ags.GlobalActionGroup.IsCrossController).Any();

                        if (crossController)
                        {
                            procedureChanged = true;
                            procedure.IsCrossController = true;
                            procedure.SCP_ID = -1;
                            procedure.SCP_Procedure_Index = -1;
                        }
                        else
                        {
                            //There are only two cases here: 
                            //1. The procedure is assigned the Global Controller
                            //2. The procedure is not assigned a Global Controller, but there are multiple
                            //   possible controllers to be valid.
                            //Check to see if any of the assosiated action groups contain the same assignment
                            IEnumerable<short?> distinct = (from ags in procedure.GlobalProcedureActionGroups
                                                            where ags.GlobalActionGroup.ScpId != -1
                                                            select ags.GlobalActionGroup.ScpId).Distinct();

                            if (distinct.Count() > 1)
                            {
                                procedureChanged = true;
                                procedure.IsCrossController = true;
                                procedure.SCP_ID = -1;
                                procedure.SCP_Procedure_Index = -1;
                            }
                        }
                    }
                }

                if (procedureChanged)
                {
                    changed = true;

                    //Add Triggers to groups that need to be processed
                    if (procedure.GlobalTriggers != null)
                    {
                        foreach (GlobalTrigger trigger in procedure.GlobalTriggers)
                        {
                            // A trigger shared by several changed procedures is processed only
                            // once.
                            if (!touchedTriggerPoints.Contains(trigger))
                            {
                                touchedTriggerPoints.Add(trigger);
                            }
                        }
                    }
                }
            }

            //Submit changes on the context if the action group had values changed
            if (changed)
            {
                // This is saved before the triggers are processed, because each trigger is
                // refreshed from the database and reads its procedure's SCP_ID.
                context.SubmitChanges();
            }

            //Only update remote host if there are group actions that need to be updated
            if (touchedTriggerPoints.Count > 0)
            {
                UpdateRemoteHostRequired(context, touchedTriggerPoints);
            }
        }

        /// <summary>
        /// Determines if the Global Triggers are cross controller.  If the IsCrossController flag
        /// changes the Global Procedure then IsCrossController flag will be updated and SubmitChanges
        /// will be called.  This method will go through each Global Action to determine if Cross Controller
        /// is set correctly.
        /// </summary>
        /// <param name="triggers">Global Triggers that will be checked</param>
        internal static void UpdateRemoteHostRequired(PremisysDataContext context,
            List<GlobalTrigger> triggers)
        {
            foreach (GlobalTrigger trigger in triggers)
            {
                // This reloads the trigger from the database, discarding unsaved edits, the same
                // as for groups and procedures.
                context.Refresh(RefreshMode.OverwriteCurrentValues, trigger);
                bool isTriggerPointGlobal = false;
                var possibleScpIds = new List<short>();

                if (trigger.SourceNamespace_ID != null)
                {
                    if ((trigger.SourceItem_ID != null))
                    {
                        // This assumes SourceType_ID is set whenever the namespace and item are
                        // set. Calling .Value on a null SourceType_ID throws
                        // InvalidOperationException.
                        MercurySCPTransSrcType sourceType = (MercurySCPTransSrcType)trigger.SourceType_ID.Value;
                        if (sourceType == MercurySCPTransSrcType.Manual)
                        {
                            // For triggers, a null selection flag counts as a manual assignment.
                            // For actions, null does not.
                            bool useTriggerControllerAssignment = (trigger.IsControllerSelectionAutomatic == null) || !trigger.IsControllerSelectionAutomatic.Value;
                            if (useTriggerControllerAssignment)
                            {
                                if (trigger.GlobalTriggerControllers != null)
                                {
                                    foreach (GlobalTriggerController triggerController in trigger.GlobalTriggerControllers)
                                    {
                                        if (!possibleScpIds.Contains(triggerController.Controller_ID))
                                        {
                                            possibleScpIds.Add(triggerController.Controller_ID);
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            short srcNameSpace = trigger.SourceNamespace_ID.Value;
                            short srcNodeID = trigger.SourceItem_ID.Value;

                            //Check whether the selected source device is a global device or not on the database.
                            isTriggerPointGlobal = IsGlobal(context, srcNameSpace, srcNodeID);

                            if (!isTriggerPointGlobal)
                            {
                                // This replaces the list rather than adding to it, although it is
                                // still empty at this point.
                                possibleScpIds = GetTriggeringPointControllerIds(context, isTriggerPointGlobal, trigger.SourceType_ID.Value, srcNameSpace, srcNodeID);
                            }
                        }
                    }
                }

                if (trigger.GlobalProcedure != null)
                {
                    // The procedure's SCP_ID is added even when it is -1. For example, a source on
                    // controller 3 with a cross-controller procedure gives {3, -1}. That makes the
                    // trigger cross controller.
                    if (trigger.GlobalProcedure.SCP_ID != null)
                    {
                        if (!possibleScpIds.Contains(trigger.GlobalProcedure.SCP_ID.Value))
                        {
                            possibleScpIds.Add(trigger.GlobalProcedure.SCP_ID.Value);
                        }
                    }
                }

                if (trigger.IsCrossController)
                {
                    // The flag is cleared only when exactly one real controller remains and the
                    // source is not global.
                    if (possibleScpIds.Count <= 1 && !isTriggerPointGlobal)
                    {
                        short scpIdValue = -1;
                        if (possibleScpIds.Count == 1)
                        {
                            scpIdValue = possibleScpIds[0];
                        }

                        if (scpIdValue != -1)
                        {
                            short triggerIndex = -1;
                            // If the controller has no free trigger index, the trigger stays cross
                            // controller.
                            if (IsValidTriggerIndex(context, scpIdValue, trigger.GlobalTrigger_ID, out triggerIndex))
                            {
                                trigger.IsCrossController = false;
                                trigger.SCP_ID = scpIdValue;
                                trigger.SCP_Trigger_Index = triggerIndex;
                                // This is saved per trigger so that the next index lookup on the
                                // same controller sees this index as taken.
                                context.SubmitChanges();
                            }
                        }
                    }
                }
                else
                {
                    // A trigger is made cross controller when it has two or more candidate
                    // controllers or a global source. It then loses its SCP assignment and index.
                    if (possibleScpIds.Count > 1 || isTriggerPointGlobal)
                    {
                        trigger.IsCrossController = true;
                        trigger.SCP_ID = -1;
                        trigger.SCP_Trigger_Index = -1;
                        context.SubmitChanges();
                    }
                }
            }
        }

        /// <summary>
        /// Determines if the Global Trigger Index is unique to the value of the mercury index on the node.  If
        /// the Global Trigger Index is invalid then out value is set to -1.
        /// </summary>
        /// <param name="controllerId">The mercury controller id</param>
        /// <param name="triggerId">The global trigger id</param>
        /// <param name="mercuryIndex">Mercury index of trigger</param>
        /// <returns>True if value is valid, false otherwise</returns>
        internal static bool IsValidTriggerIndex(PremisysDataContext context, short controllerId, short triggerId, out short mercuryIndex)
        {
            // This looks only at triggers already assigned to controllerId. The trigger being
            // placed is found here only if it is already stored on that controller.
            bool validValue = true;
            var controllerTriggers = context.GlobalTriggers.Where(triggers => triggers.SCP_ID != null && triggers.SCP_ID == controllerId);
            var dictionary
                = controllerTriggers.Select(
                    triggers => new { TriggerId = triggers.GlobalTrigger_ID, TriggerIndex = triggers.SCP_Trigger_Index })
                    .ToDictionary(returnValues => returnValues.TriggerId);

            bool requiresNewValue = true;
            // An existing non-negative index on this controller is kept, so a trigger that is
            // already placed does not move.
            if (dictionary.ContainsKey(triggerId))
            {
                if (dictionary[triggerId].TriggerIndex != null)
                {
                    if (dictionary[triggerId].TriggerIndex >= 0)
                    {
                        requiresNewValue = false;
                    }
                }
            }

            if (requiresNewValue)
            {
                // These are the indexes already taken on the controller. Null and negative values
                // are treated as free.
                List<short> indexes
                    = dictionary.Where(
                           pair => pair.Value.TriggerIndex != null && pair.Value.TriggerIndex > -1)
                        .Select(pair => pair.Value.TriggerIndex.Value)
                        .ToList();

                short index = -1;
                // The free index is searched for between 0 and LinkNodeManager.MaxTriggers. When
                // none is free, the method returns false with -1.
                if (Sequence.FindGap(0, (short)LinkNodeManager.MaxTriggers, indexes, out index))
                {
                    mercuryIndex = index;
                }
                else
                {
                    mercuryIndex = -1;
                    validValue = false;
                }
            }
            else
            {
                mercuryIndex = dictionary[triggerId].TriggerIndex.Value;
            }

            return validValue;
        }

        /// <summary>
        /// Determines if the Global Procedure Index is unique to the value of the mercury index on the node.  If
        /// the Global Procedure Index is invalid then out value is set to -1.
        /// </summary>
        /// <param name="controllerId">The mercury controller id</param>
        /// <param name="procedureId">The global procedure id</param>
        /// <param name="mercuryIndex">Mercury index of procedure</param>
        /// <returns>True if value is valid, false otherwise</returns>
        internal static bool IsValidProcedureIndex(PremisysDataContext context, short controllerId, short procedureId, out short mercuryIndex)
        {
            // This is the same scheme as IsValidTriggerIndex, applied to procedure indexes and
            // bounded by LinkNodeManager.MaxProcedures.
            bool validValue = true;
            var controllerProcedures = context.GlobalProcedures.Where(procedures => procedures.SCP_ID != null && procedures.SCP_ID == controllerId);
            var dictionary
                = controllerProcedures.Select(
                    procedures => new { ProcedureId = procedures.GlobalProcedure_ID, ProcedureIndex = procedures.SCP_Procedure_Index })
                    .ToDictionary(returnValues => returnValues.ProcedureId);

            bool requiresNewValue = true;
            // A procedure already on this controller with an index of 0 or more keeps that index.
            if (dictionary.ContainsKey(procedureId))
            {
                if (dictionary[procedureId].ProcedureIndex != null)
                {
                    if (dictionary[procedureId].ProcedureIndex >= 0)
                    {
                        requiresNewValue = false;
                    }
                }
            }

            if (requiresNewValue)
            {
                // These are the indexes taken by other procedures on the controller. Null and
                // negative values count as free.
                List<short> indexes
                    = dictionary.Where(
                           pair => pair.Value.ProcedureIndex != null && pair.Value.ProcedureIndex > -1)
                        .Select(pair => pair.Value.ProcedureIndex.Value)
                        .ToList();

                short index = -1;
                if (Sequence.FindGap(0, (short)LinkNodeManager.MaxProcedures, indexes, out index))
                {
                    mercuryIndex = index;
                }
                else
                {
                    // When the controller is full, the out value is -1 and the caller leaves the
                    // procedure cross controller.
                    mercuryIndex = -1;
                    validValue = false;
                }
            }
            else
            {
                mercuryIndex = dictionary[procedureId].ProcedureIndex.Value;
            }

            return validValue;
        }

        #endregion

    }
}
