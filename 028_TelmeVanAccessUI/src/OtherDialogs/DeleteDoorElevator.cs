/*
 * Lists every door and elevator node by name and removes the checked ones from door and elevator
 * groups. Load fills the checked list from the database, and Remove then reads the checked nodes
 * back out of that list. Each step opens its own data context and disposes of it when done. A
 * successful removal closes the dialog with OK; Cancel closes it without touching the database.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// "Remove Door(s)/Elevator(s) From All Groups": lists the doors and elevators; the checked
    /// ones are taken out of every door group and elevator group they belong to.
    /// </summary>
    public class DeleteDoorElevator : Form
    {
        /// <summary>
        /// Deletion is limited to rows in these two namespaces, so memberships of any other kind
        /// are kept.
        /// </summary>
        private static readonly short[] GroupNamespaces =
            { NameSpace.TelmeVan_AccessUI_Objects_Global_DoorGroup, NameSpace.TelmeVan_AccessUI_Objects_Global_ElevatorGroup };

        private readonly CheckedListBox _checkedListBoxDoors;
        private readonly Button _buttonRemove;
        private readonly Button _buttonCancel;

        public DeleteDoorElevator()
        {
            Text = TelmeVan.Access.Common.ResUI.Remove_Door_s__Elevator_s__From_All_Groups;
            ClientSize = new Size(360, 400);
            _checkedListBoxDoors = new CheckedListBox { Name = "_checkedListBoxDoors", Location = new Point(12, 12), Size = new Size(336, 340), Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right, CheckOnClick = true, DisplayMember = "Name" };
            _buttonRemove = new Button { Name = "_buttonRemove", Text = TelmeVan.Access.Common.ResUI.Remove, Location = new Point(192, 365), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            _buttonCancel = new Button { Name = "_buttonCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(273, 365), Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
            _buttonRemove.Click += (sender, e) => RemoveCheckedFromAllGroups();
            CancelButton = _buttonCancel;
            Controls.AddRange(new Control[] { _checkedListBoxDoors, _buttonRemove, _buttonCancel });
            Load += (sender, e) => LoadDoorsAndElevators();
        }

        private void LoadDoorsAndElevators()
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var doors = from node in context.Nodes
                            where node.NameSpace_ID == NameSpace.TelmeVan_AccessUI_Door || node.NameSpace_ID == NameSpace.TelmeVan_AccessUI_Elevator
                            orderby node.Name
                            select node;
                // ToArray runs the query before the context is disposed. The items are Node
                // objects, which DisplayMember shows by Name.
                _checkedListBoxDoors.Items.AddRange(doors.ToArray());
            }
        }

        private void RemoveCheckedFromAllGroups()
        {
            // The cast holds because LoadDoorsAndElevators adds only Node objects.
            List<short> ids = _checkedListBoxDoors.CheckedItems.Cast<Node>().Select(node => node.Node_ID).ToList();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // A row is queued for deletion when its GlobalGroupPoint_ID is a checked node id
                // and its namespace is a group namespace. With checked ids 5 and 9, only
                // door-group or elevator-group rows with id 5 or 9 go. Nothing is written until
                // SubmitChanges.
                context.GlobalGroupPoints.DeleteAllOnSubmit(context.GlobalGroupPoints.Where(
                    point => ids.Contains(point.GlobalGroupPoint_ID) && GroupNamespaces.Contains(point.NameSpace_ID)));
                context.SubmitChanges();
            }
            // With nothing checked, ids is empty and no row is deleted, yet the dialog still
            // closes with OK.
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
