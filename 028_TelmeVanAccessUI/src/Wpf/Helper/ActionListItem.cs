/*
 * Holds one row of an action list: a selection flag, a controller id and name, a sequence number,
 * and the action either as database records (action, node, action type) or as a TriggerAction. Two
 * constructors take the database action and node directly, together with either a ready action
 * type or an SCPActionType whose wrapper is looked up. The third keeps the TriggerAction and loads
 * the rest through UpdateInfoFromAction. Every action-type lookup goes through
 * RetrieveActionTypeWrapper, which picks from ActionTypeWrapper's full list by namespace and type
 * id.
 */
using System.Diagnostics.CodeAnalysis;
using System.Linq;

using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public partial class ActionListItem
    {
        public Node DatabaseNode { get; set; }
        public GlobalAction DatabaseAction { get; set; }
        public ActionTypeWrapper DatabaseActionType { get; set; }
        public TriggerAction Action { get; set; }
        public short ControllerId { get; set; }
        public string Controller { get; set; }
        public bool IsSelected { get; set; }
        public short SequenceNumber { get; set; }

        /// <summary>
        /// The same rule applies in both directions: negatives show blank, and unparsable text
        /// stores -1; e.g. "12" stores 12, while "x" stores -1 and reads back as empty.
        /// </summary>
        public string SequenceText
        {
            get
            {
                string sequenceText = string.Empty;

                if (SequenceNumber > -1)
                {
                    sequenceText = SequenceNumber.ToString();
                }

                return sequenceText;
            }

            [SuppressMessage("Microsoft.Usage", "CA1806:DoNotIgnoreMethodResults", MessageId = "System.Int16.TryParse(System.String,System.Int16@)", Justification = "Need only one-based, non-zero values.  This handles user entering invalid number.")]
            set
            {
                var sequenceNumber = (short)-1;

                if (short.TryParse(value, out sequenceNumber))
                {
                    SequenceNumber = sequenceNumber;
                }
                else
                {
                    SequenceNumber = -1;
                }
            }
        }

        public ActionListItem(bool isSelected,
                              short controllerId,
                              string controller,
                              short sequenceNumber,
                              GlobalAction action,
                              Node node,
                              ActionTypeWrapper wrapper)
        {
            IsSelected = isSelected;
            ControllerId = controllerId;
            Controller = controller;
            DatabaseAction = action;
            DatabaseNode = node;
            DatabaseActionType = wrapper;
            SequenceNumber = sequenceNumber;
        }

        public ActionListItem(bool isSelected,
                              short controllerId,
                              string controller,
                              short sequenceNumber,
                              GlobalAction action,
                              Node node,
                              SCPActionType actionType)
        {
            IsSelected = isSelected;
            ControllerId = controllerId;
            Controller = controller;
            DatabaseAction = action;
            DatabaseNode = node;
            // Needs action.Namespace_ID to hold a value, since .Value on an empty nullable throws
            // InvalidOperationException; the wrapper comes out null when no type matches.
            DatabaseActionType = RetrieveActionTypeWrapper(context: new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr),
                                                           namespaceId: action.Namespace_ID.Value,
                                                           actionTypeId: actionType.SCPActionType_ID);
            SequenceNumber = sequenceNumber;
        }


        public ActionListItem(PremisysDataContext context,
                              bool isSelected,
                              short controllerId,
                              string controller,
                              short sequenceNumber,
                              TriggerAction action)
        {
            IsSelected = isSelected;
            Action = action;
            ControllerId = controllerId;
            Controller = controller;
            SequenceNumber = sequenceNumber;

            // Action must be non-null before this call, because every lookup in it reads from
            // Action.
            UpdateInfoFromAction();
        }

        /// <summary>
        /// Takes the row's database action, node and action type from Action, after the action was
        /// created or edited.
        /// </summary>
        public void UpdateInfoFromAction()
        {
            // If Read yields null, the ?. on the next line leaves DatabaseNode null instead of
            // throwing.
            DatabaseAction = GlobalAction.Read(Action.ActionId);
            DatabaseNode = DatabaseAction?.Node;
            // Uses the TriggerAction's own namespace and type ids rather than DatabaseAction's, so
            // the type lookup does not depend on the database read succeeding.
            DatabaseActionType = RetrieveActionTypeWrapper(new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr),
                                                           Action.SourceNamespaceId, Action.ActionType);
        }

        internal static ActionTypeWrapper RetrieveActionTypeWrapper(PremisysDataContext context, short namespaceId, short actionTypeId)
        {
            ActionTypeWrapper actionTypeWrapper = null;

            // This is the all-types list from ActionTypeWrapper, holding both table (non-plugin)
            // and plugin entries, so the filter below decides which kind may match.
            var actionTypeWrappers = ActionTypeWrapper.LoadActionTypes(context);

            // Namespace ids of 1024 and up select plugin types, which must also list that
            // namespace in their map; e.g. namespace 1030 with type 7 matches only a plugin
            // wrapper with Id 7 whose map has key 1030, while namespace 5 with type 7 matches a
            // non-plugin wrapper with Id 7.
            if (namespaceId >= 1024)
            {
                // This is a plug-in, so only search for plug-in Ids.
                actionTypeWrapper =
                    (from actions in actionTypeWrappers
                        where actions.IsPlugin &&
                            actions.MapNamespaceIdToUiId.ContainsKey(namespaceId) &&
                            actions.Id == actionTypeId
                        select actions).FirstOrDefault<ActionTypeWrapper>();
            }
            else
            {
                // This must be a Mercury controller, so only search for Mercury action Ids.
                actionTypeWrapper =
                    (from actions in actionTypeWrappers
                        where !actions.IsPlugin &&
                            actions.Id == actionTypeId
                        select actions).FirstOrDefault<ActionTypeWrapper>();
            }

            // Null when nothing matched; with duplicate Ids the first in list order wins.
            return actionTypeWrapper;
        }
    }
}
