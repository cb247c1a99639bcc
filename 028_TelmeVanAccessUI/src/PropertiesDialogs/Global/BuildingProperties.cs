/*
 * Edits a building's name and description and which doors, locks and time zones belong to it. The
 * two grids are bound to sortable binding lists that are filled when the form loads. Adding
 * through a selection dialog or deleting checked rows changes both the bound list and the
 * building's BuildingMembers collection, matched on namespace id and node id, and marks the
 * building as needing a download. The Delete button is enabled only while a row on the current tab
 * is checked. On close, DownloadRequired survives only if the dialog result is OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Models;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Utilities;
using Building = TelmeVan.AccessUI.Objects.Global.Building;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public partial class BuildingProperties : PropertiesBase
    {
        /// <summary>
        /// Same object as _AccessObject. Edits are written straight onto it rather than onto a
        /// copy.
        /// </summary>
        private readonly Building _building;
        /// <summary>
        /// Holds both the linked Engage devices and the Mercury doors. Its items are the rows of
        /// the doors grid.
        /// </summary>
        private readonly SortableBindingList<BuildingDoorModel> _doorMembershipList = new SortableBindingList<BuildingDoorModel>();
        private readonly SortableBindingList<BuildingTimeZoneModel> _timeZoneMembershipList = new SortableBindingList<BuildingTimeZoneModel>();

        public BuildingProperties(Building building)
        {
            // Must run first, because the grid and column fields below are created here.
            InitializeComponent();
            // Double buffer the DataGridView to help prevent rendering errors
            SetDataGridViewDoubleBuffered(_dataGridViewDoors);

            var column = _dataGridViewDoors.Columns["_columnMode"];
            if (column != null)
            {
                // With NullValue cleared, a lockout cell whose value is null gets no substitute
                // value for display.
                column.DefaultCellStyle.NullValue = null;
            }

            // With column generation off, only the designer columns appear, each bound through its
            // DataPropertyName.
            _dataGridViewDoors.AutoGenerateColumns = false;
            _dataGridViewDoors.DataSource = _doorMembershipList;

            _dataGridViewTimeZones.AutoGenerateColumns = false;
            _dataGridViewTimeZones.DataSource = _timeZoneMembershipList;

            _AccessObject = building;
            _building = building;
        }

        public BuildingProperties(Building building, bool isEditMode)
            : this(building)
        {
            // Chains to the main constructor, so all grid setup is done before the edit mode is
            // set.
            IsEditMode = isEditMode;
        }

        protected override void GetControls()
        {
            // Copies the trimmed text boxes onto the building. On failure the error is traced and
            // wrapped, and it is rethrown only when the exception handler returns true.
            try
            {
                _building.Name = _TextBoxName.Text.Trim();
                _building.Description = _TextBoxDescription.Text.Trim();
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                var ae = new Data.AccessUIException(Constant.ExceptionFailAccessBoPropertySave, e);
                if (AppContext.One.ExHandler.Handle(ae))
                {
                    throw ae;
                }
            }
        }

        private static void SetDataGridViewDoubleBuffered(DataGridView dataGridView)
        {
            var dgvType = dataGridView.GetType();
            // DoubleBuffered is not public, so reflection is needed. If the property is not found,
            // nothing changes.
            var doubleBufferPropertyInfo = dgvType.GetProperty("DoubleBuffered", BindingFlags.Instance | BindingFlags.NonPublic);
            if (doubleBufferPropertyInfo != null)
            {
                doubleBufferPropertyInfo.SetValue(dataGridView, true, null);
            }
        }

        private void PopulateDoorDataGridView()
        {
            // The value-changed handler is attached only here, not in the designer, so it first
            // starts listening after the initial fill. On a first call this removal does nothing.
            _dataGridViewDoors.CellValueChanged -= _dataGridViewDoors_CellValueChanged;
            // Queries linked devices for a fixed list of short codes within this building.
            var allEngageDevices = BuildingDoorModel.GetLinkedEngageDevices(new List<short>
            {
                182,
                186,
                210,
                212
            },
                _building.BuildingId);

            var mercuryDoors = BuildingDoorModel.GetMercuryDoors(_building.BuildingId, false);

            _doorMembershipList.AddRange(allEngageDevices);
            _doorMembershipList.AddRange(mercuryDoors);
            _dataGridViewDoors.CellValueChanged += _dataGridViewDoors_CellValueChanged;
        }

        private void PopulateTimeZoneDataGridView()
        {
            var timeZones = BuildingTimeZoneModel.GetTimeZones(_building.BuildingId);

            _timeZoneMembershipList.AddRange(timeZones);
        }

        private void AddToMemberListAndDataGridView<T>(IEnumerable<T> membersToAdd, ICollection<T> bindingList) where T : BuildingMemberModel
        {
            foreach (var member in membersToAdd)
            {
                // Each added row also gets a matching BuildingMember. IsLockout is not set there,
                // so it keeps its default until the lockout cell is changed.
                bindingList.Add(member);
                _building.BuildingMembers.Add(new BuildingMember
                {
                    Building_Id = _building.BuildingId,
                    Namespace_Id = member.NamespaceId,
                    Node_Id = member.NodeId
                });
            }
        }

        private void RemoveFromMemberListAndDataGridView<T>(IEnumerable<T> membersToRemove, ICollection<T> bindingList) where T : BuildingMemberModel
        {
            // The ToList snapshot is required because callers pass a lazy Where over the same
            // binding list that is being changed. Removing items while that query is enumerated
            // would throw. RemoveAll drops every member with the same namespace and node pair,
            // duplicates included.
            foreach (var member in membersToRemove.ToList())
            {
                bindingList.Remove(member);
                _building.BuildingMembers.RemoveAll(bm => bm.Namespace_Id == member.NamespaceId && bm.Node_Id == member.NodeId);
            }
        }

        private void _buttonAddDoor_Click(object sender, EventArgs e)
        {
            var doorSelectionForm = new BuildingDoorSelection(_doorMembershipList.ToList(), _building.BuildingId);
            var result = doorSelectionForm.ShowDialog();
            if (result == DialogResult.OK)
            {
                // Except drops models already in the grid, compared by the model's equality, so a
                // dialog that returns the current rows adds nothing.
                var membersToAdd = doorSelectionForm.ReturnList.Except(_doorMembershipList).ToList();
                AddToMemberListAndDataGridView(membersToAdd, _doorMembershipList);
                // Set whenever the dialog returns OK, even if nothing new was added.
                _building.DownloadRequired = true;
            }
        }

        private void _buttonAddTimeZone_Click(object sender, EventArgs e)
        {
            var timeZoneSelectionForm = new BuildingTimeZoneSelection(_timeZoneMembershipList.ToList());
            var result = timeZoneSelectionForm.ShowDialog();
            if (result == DialogResult.OK)
            {
                var membersToAdd = timeZoneSelectionForm.ReturnList.Except(_timeZoneMembershipList).ToList();
                AddToMemberListAndDataGridView(membersToAdd, _timeZoneMembershipList);
                _building.DownloadRequired = true;
            }
        }

        private void _buttonDelete_Click(object sender, EventArgs e)
        {
            var messageResult = MessageBox.Show(Resources.BuildingProperties__buttonDelete_Click_Are_you_sure_you_want_to_delete_all_selected_items_, Resources.Delete, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
            if (messageResult == DialogResult.Yes)
            {
                // Only the grid on the visible tab is affected. The two tab checks cannot both be
                // true.
                if (_TabControlProperties.SelectedTab == _TabPageMain)
                {
                    var membersToRemove = _doorMembershipList.Where(d => d.Selected);
                    RemoveFromMemberListAndDataGridView(membersToRemove, _doorMembershipList);
                    _buttonDelete.Enabled = _doorMembershipList.Any(d => d.Selected);
                }

                if (_TabControlProperties.SelectedTab == _tabPageTimeZones)
                {
                    var membersToRemove = _timeZoneMembershipList.Where(d => d.Selected);
                    RemoveFromMemberListAndDataGridView(membersToRemove, _timeZoneMembershipList);
                    _buttonDelete.Enabled = _timeZoneMembershipList.Any(tz => tz.Selected);
                }
                // Set after any confirmed delete, even one that removed no rows.
                _building.DownloadRequired = true;
            }
        }

        private void BuildingProperties_Load(object sender, EventArgs e)
        {
            // The permissions tab is taken off before the lists are filled, so it is never shown
            // here.
            _TabControlProperties.TabPages.Remove(_tabPagePermissions);
            PopulateDoorDataGridView();
            PopulateTimeZoneDataGridView();
        }

        private void _dataGridViewDoors_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Runs for every column. A change to the Selected check refreshes the button; only the
            // lockout column goes further.
            _buttonDelete.Enabled = _doorMembershipList.Any(d => d.Selected);
            if (e.ColumnIndex == _columnMode.Index)
            {
                var doorModel = (BuildingDoorModel)_dataGridViewDoors.Rows[e.RowIndex].DataBoundItem;
                // Single throws unless exactly one member has this namespace and node pair. Rows
                // added through the dialog get one in AddToMemberListAndDataGridView; loaded rows
                // rely on BuildingMembers already holding theirs.
                var member = _building.BuildingMembers.Single(bm => bm.Namespace_Id == doorModel.NamespaceId && bm.Node_Id == doorModel.NodeId);
                member.IsLockout = doorModel.IsLockout;
                _building.DownloadRequired = true;
            }
        }

        private void _dataGridViewDoors_MouseUp(object sender, MouseEventArgs e)
        {
            // A checkbox edit is not committed until the cell is left. Ending the edit here makes
            // CellValueChanged fire on the click itself, so the button state and lockout flag
            // update at once.
            _dataGridViewDoors.EndEdit();
        }

        private void _dataGridViewTimeZones_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            _buttonDelete.Enabled = _timeZoneMembershipList.Any(tz => tz.Selected);
        }

        private void _dataGridViewTimeZones_MouseUp(object sender, MouseEventArgs e)
        {
            _dataGridViewTimeZones.EndEdit();
        }

        private void _TabControlProperties_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The Delete button is shared by both tabs, so its state is recomputed for whichever
            // tab is now shown.
            if (_TabControlProperties.SelectedTab == _TabPageMain)
            {
                _buttonDelete.Enabled = _doorMembershipList.Any(d => d.Selected);
            }

            if (_TabControlProperties.SelectedTab == _tabPageTimeZones)
            {
                _buttonDelete.Enabled = _timeZoneMembershipList.Any(tz => tz.Selected);
            }
        }

        // Hide the lockout checkbox for device types that do not support lockout
        private void _dataGridViewDoors_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // RowIndex is -1 for the header cell, which is excluded so the header text still
            // paints.
            if (e.ColumnIndex == _columnMode.Index && e.RowIndex >= 0)
            {
                if (((BuildingDoorModel) _dataGridViewDoors.Rows[e.RowIndex].DataBoundItem).NamespaceId == NameSpaceIdEnum.LinkedNdeLock ||
                    ((BuildingDoorModel) _dataGridViewDoors.Rows[e.RowIndex].DataBoundItem).NamespaceId == NameSpaceIdEnum.LinkedLELock ||
                    ((BuildingDoorModel) _dataGridViewDoors.Rows[e.RowIndex].DataBoundItem).NamespaceId == NameSpaceIdEnum.LinkedCteLock)
                {
                    // The cell content is left out of the paint parts, so no checkbox is drawn.
                    // The bound value itself is unchanged.
                    e.Paint(e.CellBounds, DataGridViewPaintParts.Background | DataGridViewPaintParts.Border | DataGridViewPaintParts.Focus | DataGridViewPaintParts.SelectionBackground);
                    e.Handled = true;
                }
            }
        }

        private void BuildingProperties_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A logical AND: true with OK stays true, true with Cancel becomes false, and false
            // stays false whatever the result.
            _building.DownloadRequired &= DialogResult == DialogResult.OK;
        }
    }
}
