/*
 * Loads, saves and deletes a global trigger as one GlobalTrigger row plus GlobalTriggerController
 * rows listing its controllers, and each call opens its own data context. Read turns null columns
 * into -1, or into 0 for CodeMap and TimeId. Update turns -1 back into null only for the
 * controller, trigger index, procedure and action group, and writes the other fields as they are.
 * The static Delete removes a tree node's trigger without a loaded object and reports which
 * controller then needs a download. Editing happens outside WinForms, so the WinForms properties
 * dialog is refused.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Collections.Global;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects.Global
{
    /// <summary>
    /// A global trigger: a transaction from a source point (or any point of a source type) that
    /// runs a procedure or an action group on one controller, or across controllers. Its row is
    /// PremiSys GlobalTrigger; it is edited in the WPF trigger wizard.
    /// </summary>
    public class Trigger : AccessBO
    {
        public Trigger(LinkNode linkNode) : base(linkNode)
        {
            TriggerId = linkNode.Id;
            // Reading straight away fills every property from the row, or leaves the defaults when
            // no row has this id.
            Read();
        }

        /// <summary>
        /// A trigger read from its row alone.
        /// </summary>
        public Trigger(short databaseId) : base(databaseId, null)
        {
            TriggerId = databaseId;
            Read();
        }

        /// <summary>
        /// A new trigger added to the triggers collection.
        /// </summary>
        public Trigger(short databaseId, TriggerCollection parent) : base(databaseId, parent)
        {
            TriggerId = databaseId;
            ReadCreateIfAbsent();
        }

        public short TriggerId { get; set; }
        public bool IsCrossController { get; set; }
        /// <summary>
        /// -1 stands for no controller, here and in the other short ids below; Update stores null
        /// for it.
        /// </summary>
        public short ControllerId { get; set; } = -1;
        /// <summary>
        /// Held in the row's SCP_Trigger_Index column; -1 is stored as null.
        /// </summary>
        public short MercuryIndex { get; set; } = -1;
        /// <summary>
        /// Copied as is, null included, in both Read and Update.
        /// </summary>
        public bool? ExecuteActionGroup { get; set; }
        public short ProcedureId { get; set; } = -1;
        public short ActionGroupId { get; set; } = -1;
        public short SourceTypeId { get; set; } = -1;
        public short SourceNamespaceId { get; set; } = -1;
        public short SourceItemId { get; set; } = -1;
        /// <summary>
        /// 0 when the row's CodeMap is null; TimeId below works the same way.
        /// </summary>
        public long CodeMap { get; set; }
        public short TimeId { get; set; }
        public short TransactionTypeId { get; set; } = -1;
        public short Argument1 { get; set; } = -1;
        public short Argument2 { get; set; } = -1;
        public short Argument3 { get; set; } = -1;
        public short Argument4 { get; set; } = -1;
        public bool? IsControllerSelectionAutomatic { get; set; }

        /// <summary>
        /// The controllers a cross-controller trigger is downloaded to.
        /// </summary>
        public List<short> Controllers { get; set; } = new List<short>();

        public override bool IsWinform
        {
            // Triggers are not WinForms objects, and GetPropertiesDialog below throws for them.
            get { return false; }
        }

        /// <summary>
        /// The controller above the source point in the hardware tree; -1 when it has none.
        /// </summary>
        public short GetControllerIdOfTriggeringPoint()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The first node is found by the source's namespace and item id, and each parent
                // after it by its UI id and node id, as the node row stores them.
                var node = context.Nodes.FirstOrDefault(n => n.NameSpace_ID == SourceNamespaceId && n.Node_ID == SourceItemId);
                while (node != null)
                {
                    // A point whose parent chain reaches a controller node returns that node's id;
                    // a chain that ends at a root with no parent gives -1.
                    if (node.NameSpace_ID == NameSpace.TelmeVan_AccessUI_SCP)
                        return node.Node_ID;
                    if (node.Parent_Node_ID == null)
                        break;
                    var parentUiId = node.Parent_UI_ID;
                    var parentId = node.Parent_Node_ID.Value;
                    node = context.Nodes.FirstOrDefault(n => n.UI_ID == parentUiId && n.Node_ID == parentId);
                }
            }
            return -1;
        }

        [Localizable(false)]
        public override void Create()
        {
            try
            {
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The row is saved first with only its id and IsCrossController false; its
                    // other columns stay null until Update.
                    context.GlobalTriggers.InsertOnSubmit(new GlobalTrigger { GlobalTrigger_ID = TriggerId, IsCrossController = false });
                    context.SubmitChanges();
                }
                // Parent must be a TriggerCollection, whose ChildName builds the name: a ChildName
                // of "Trigger" and an id of 7 give "Trigger(ID: 7)".
                var childName = ((TriggerCollection)Parent).ChildName;
                Name = childName + "(ID: " + TriggerId + ")";
                Description = Constant.Description + childName;
                base.Create();
                AssociateLinkNode(((TriggerCollection)Parent).Link, TreeType.Global);
            }
            catch (Exception e)
            {
                // Any failure here, including one in the base create, goes to the shared create
                // handler rather than out of the method.
                HandleCreateException(e);
            }
        }

        public override void Read()
        {
            try
            {
                GlobalTrigger row;
                using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    row = context.GlobalTriggers.FirstOrDefault(t => t.GlobalTrigger_ID == TriggerId);
                    // With no row the method returns before base.Read, and the properties keep
                    // what they held.
                    if (row == null)
                        return;
                    // Controllers is replaced with the row's controller ids before the context
                    // closes.
                    Controllers = context.GlobalTriggerControllers.Where(c => c.GlobalTrigger_ID == TriggerId).Select(c => c.SCP_ID).ToList();
                }
                IsCrossController = row.IsCrossController;
                ControllerId = row.SCP_ID ?? -1;
                MercuryIndex = row.SCP_Trigger_Index ?? -1;
                ExecuteActionGroup = row.ExecuteActionGroup;
                ProcedureId = row.GlobalProcedure_ID ?? -1;
                ActionGroupId = row.GlobalActionGroup_ID ?? -1;
                SourceTypeId = row.SourceType_ID ?? -1;
                SourceNamespaceId = row.SourceNamespace_ID ?? -1;
                SourceItemId = row.SourceItem_ID ?? -1;
                CodeMap = row.CodeMap ?? 0;
                TimeId = row.TimeZone_ID ?? 0;
                TransactionTypeId = row.TransactionType_ID ?? -1;
                Argument1 = row.TriggerVariableA ?? -1;
                Argument2 = row.TriggerVariableB ?? -1;
                Argument3 = row.TriggerVariableC ?? -1;
                Argument4 = row.TriggerVariableD ?? -1;
                IsControllerSelectionAutomatic = row.IsControllerSelectionAutomatic;
                base.Read();
            }
            catch (Exception e)
            {
                HandleReadException(e);
            }
        }

        public override void Update()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // First throws when the row is gone, so Update needs a trigger that was created
                // and not yet deleted.
                var row = context.GlobalTriggers.First(t => t.GlobalTrigger_ID == TriggerId);
                row.IsCrossController = IsCrossController;
                row.SCP_ID = ControllerId == -1 ? (short?)null : ControllerId;
                row.SCP_Trigger_Index = MercuryIndex == -1 ? (short?)null : MercuryIndex;
                row.ExecuteActionGroup = ExecuteActionGroup;
                row.GlobalProcedure_ID = ProcedureId == -1 ? (short?)null : ProcedureId;
                row.GlobalActionGroup_ID = ActionGroupId == -1 ? (short?)null : ActionGroupId;
                // These columns take the values as they are, so an unset -1 is written as -1
                // rather than null.
                row.SourceType_ID = SourceTypeId;
                row.SourceNamespace_ID = SourceNamespaceId;
                row.SourceItem_ID = SourceItemId;
                row.CodeMap = CodeMap;
                row.TimeZone_ID = TimeId;
                row.TransactionType_ID = TransactionTypeId;
                row.TriggerVariableA = Argument1;
                row.TriggerVariableB = Argument2;
                row.TriggerVariableC = Argument3;
                row.TriggerVariableD = Argument4;
                row.IsControllerSelectionAutomatic = IsControllerSelectionAutomatic;

                // The controller rows are rewritten whole: all old rows go and one row is inserted
                // per distinct id, so duplicates in Controllers add nothing, and both steps happen
                // in the same SubmitChanges.
                context.GlobalTriggerControllers.DeleteAllOnSubmit(context.GlobalTriggerControllers.Where(c => c.GlobalTrigger_ID == TriggerId));
                foreach (var controllerId in Controllers.Distinct())
                    context.GlobalTriggerControllers.InsertOnSubmit(new GlobalTriggerController { GlobalTrigger_ID = TriggerId, SCP_ID = controllerId });
                context.SubmitChanges();
            }
            // base.Update runs only after the rows are saved; an exception above skips it.
            base.Update();
        }

        public override void Delete()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Controller rows are removed with the trigger row in one SubmitChanges before the
                // base delete.
                context.GlobalTriggerControllers.DeleteAllOnSubmit(context.GlobalTriggerControllers.Where(c => c.GlobalTrigger_ID == TriggerId));
                context.GlobalTriggers.DeleteAllOnSubmit(context.GlobalTriggers.Where(t => t.GlobalTrigger_ID == TriggerId));
                context.SubmitChanges();
            }
            base.Delete();
        }

        /// <summary>
        /// Deletes the trigger of a tree node with no loaded object: its rows, its node and the
        /// node's security. A trigger on one controller makes that controller need a download.
        /// </summary>
        internal static Access.Common.DownloadStatus.DownloadChangeResult Delete(LinkNode linkNode)
        {
            var result = new Access.Common.DownloadStatus.DownloadChangeResult();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var trigger = context.GlobalTriggers.FirstOrDefault(t => t.GlobalTrigger_ID == linkNode.Id);
                // Only a single-controller trigger with a real controller id asks for a download;
                // a cross-controller or unassigned trigger leaves the result's default change
                // type.
                if (trigger != null && !trigger.IsCrossController && trigger.SCP_ID.HasValue && trigger.SCP_ID.Value != -1)
                {
                    result.ChangeType = Access.Common.DownloadStatus.DownloadChangeType.DownloadRequired;
                    result.ControllersAffected.Add(trigger.SCP_ID.Value);
                }
                context.GlobalTriggerControllers.DeleteAllOnSubmit(context.GlobalTriggerControllers.Where(c => c.GlobalTrigger_ID == linkNode.Id));
                context.GlobalTriggers.DeleteAllOnSubmit(context.GlobalTriggers.Where(t => t.GlobalTrigger_ID == linkNode.Id));
                context.SubmitChanges();
                // The node and its security are removed only after the trigger rows are submitted,
                // so a failed submit leaves them in place.
                context.ID_NodeDelete(linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username);
                linkNode.DeleteSecurity();
            }
            return result;
        }

        [Localizable(false)]
        public override PropertiesBase GetPropertiesDialog()
        {
            // Triggers are edited in a WPF dialog, so any call here throws.
            throw new NotImplementedException("Global Trigger Objects Use A WPF Properties Dialog And Not A WinForm Properties Dialog.");
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            return Security.SecurityPermissionHelper.UserHasComponentPermissionForGlobalTrigger(_nodeId, permissionType, true, TriggerId);
        }
    }
}
