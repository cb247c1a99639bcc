/*
 * Holds one row of an action-group list: a selection flag, a controller id and name, a sequence
 * number, and the action group either as database records or as a TriggerActionGroup. The first
 * constructor stores the database group and node as given. The second keeps the TriggerActionGroup
 * and fills the database records by querying with its ActionGroupId. SequenceText is the string
 * form of SequenceNumber, and values below zero show as empty text.
 */
using System.Diagnostics.CodeAnalysis;
using System.Linq;

using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class ActionGroupListItem
    {
        public Node DatabaseNode { get; set; }
        public GlobalActionGroup DatabaseActionGroup { get; set; }
        public TriggerActionGroup ActionGroup { get; set; }
        public short ControllerId { get; set; }
        public string Controller { get; set; }
        public bool IsSelected { get; set; }
        public short SequenceNumber { get; set; }

        /// <summary>
        /// The getter gives empty text for any SequenceNumber below zero, so -1 and -5 both show
        /// blank; 0 and up show as digits, e.g. 3 gives "3".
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
                // Text that parses as a short is stored as is, negatives included; anything else,
                // such as "abc", null, empty text or "40000" (beyond short range), stores -1,
                // which the getter then shows as blank.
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

        public ActionGroupListItem(bool isSelected,
                                   short controllerId,
                                   string controller,
                                   short sequenceNumber,
                                   GlobalActionGroup actionGroup,
                                   Node node)
        {
            IsSelected = isSelected;
            DatabaseActionGroup = actionGroup;
            DatabaseNode = node;
            ControllerId = controllerId;
            Controller = controller;
            SequenceNumber = sequenceNumber;
        }


        public ActionGroupListItem(PremisysDataContext context,
                                   bool isSelected,
                                   short controllerId,
                                   string controller,
                                   short sequenceNumber,
                                   TriggerActionGroup actionGroup)
        {
            IsSelected = isSelected;
            ActionGroup = actionGroup;
            ControllerId = controllerId;
            Controller = controller;
            SequenceNumber = sequenceNumber;

            // Runs the database lookup at once, so ActionGroup must be non-null here;
            // DatabaseActionGroup and DatabaseNode stay null until this returns.
            UpdateInfoFromActionGroup();
        }

        /// <summary>
        /// Loads the database action group and node whose Node_ID equals ActionGroup.ActionGroupId
        /// and whose UI_ID is the TriggerActionGroup type name. With no match, both are set to
        /// null.
        /// </summary>
        internal void UpdateInfoFromActionGroup()
        {
            // Opens its own context from the configured system connection string, and the using
            // block disposes it when the lookup ends.
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The join makes group and node share one id (GlobalActionGroup_ID equals
                // Node_ID), and the UI_ID filter keeps only nodes tagged with the
                // TriggerActionGroup type's full name.
                var query = from actionGroups in context.GlobalActionGroups
                            join node in context.Nodes on
                                actionGroups.GlobalActionGroup_ID equals node.Node_ID
                            where node.UI_ID == typeof(TriggerActionGroup).FullName &&
                            node.Node_ID == ActionGroup.ActionGroupId
                            select new
                            {
                                ActionGroup = actionGroups,
                                Node = node,
                            };

                // If several rows match, only the first is kept.
                var actionGroup = query.FirstOrDefault();

                DatabaseActionGroup = actionGroup != null ? actionGroup.ActionGroup : null;
                DatabaseNode = actionGroup != null ? actionGroup.Node : null;
            }
        }
    }
}
