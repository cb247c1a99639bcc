/*
 * Lets the user pick doors to add to a building. On Load it fetches two sets of door models,
 * merges them, drops any already in the caller's uncommitted changes, and appends the rest to a
 * sortable list bound to the grid, where a check box column drives each model's Selected flag. The
 * search box hides the rows whose door, site and controller/gateway text do not contain the typed
 * text, and leaving the box shows every row again. Add hands the checked models back through
 * ReturnList with an OK result, and Cancel closes with a Cancel result.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.AccessUI.Models;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI.OtherDialogs
{
    public partial class BuildingDoorSelection : Form
    {
        /// <summary>
        /// Caller's list, kept by reference; it is only read, to exclude doors from the choices.
        /// </summary>
        private readonly List<BuildingDoorModel> _uncommittedDoorChanges;
        private readonly short _buildingId;
        /// <summary>
        /// Grid source. Filtering hides rows but never removes items, so Add still returns checked
        /// doors that are hidden by the current search.
        /// </summary>
        private readonly SortableBindingList<BuildingDoorModel> _doorList = new SortableBindingList<BuildingDoorModel>();

        public BuildingDoorSelection(List<BuildingDoorModel> uncommittedDoorChanges, short buildingId)
        {
            InitializeComponent();
            InitializeSearchControl();

            // Turned off so the grid keeps only the designer's four columns, bound by their
            // DataPropertyName.
            _dataGridView.AutoGenerateColumns = false;
            _dataGridView.DataSource = _doorList;

            _uncommittedDoorChanges = uncommittedDoorChanges;
            _buildingId = buildingId;
        }

        /// <summary>
        /// Set only by the Add handler; Cancel and error closes leave it as it was.
        /// </summary>
        public List<BuildingDoorModel> ReturnList { get; set; }

        private void InitializeSearchControl()
        {
            _ucFilterSearch.ForeColor = System.Drawing.Color.DarkGray;
            _ucFilterSearch.BackColor = System.Drawing.Color.White;
            _ucFilterSearch.FontStyle = System.Drawing.FontStyle.Italic;
            _ucFilterSearch.InitControl();
            _ucFilterSearch.CtrlTextChanged += _ucFilterSearch_CtrlTextChanged;
            _ucFilterSearch.CtrlLeave += _ucFilterSearch_CtrlLeave;
        }

        private void PopulateDataGridView()
        {
            var doorList = BuildingDoorModel.GetLinkedEngageDevices(new List<short>()
            {
                182,
                186,
                210,
                212
            }, null);
            // Appended items are also checked, on Add, against the Selected flag.
            var doorList2 = BuildingDoorModel.GetMercuryDoors(_buildingId, true);

            // Combine both so we can show them in the same list.
            var combinedDoorList = doorList.Union(doorList2).ToList();

            // Filter out any doors that are already in the uncommittedDoorChanges.
            IEnumerable<BuildingDoorModel> toAdd = BuildingMemberModel.FilterMemberLists(combinedDoorList, _uncommittedDoorChanges);

            _doorList.AddRange(toAdd);
        }

        private void _buttonAdd_Click(object sender, EventArgs e)
        {
            // The returned models are the same objects the grid showed, so clearing Selected below
            // also clears it on the caller's copies.
            ReturnList = _doorList.Where(d => d.Selected).ToList();

            foreach (var item in ReturnList)
            {
                item.Selected = false;
            }

            DialogResult = DialogResult.OK;
            Close();
        }

        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void BuildingDoorSelection_Load(object sender, EventArgs e)
        {
            PopulateDataGridView();
        }

        private void _ucFilterSearch_CtrlLeave(object sender, EventArgs e)
        {
            // An always-true predicate makes every row visible.
            FilterDataGridView(_ => true); // Reset any filtering
        }

        private void _ucFilterSearch_CtrlTextChanged(object sender, EventArgs e)
        {
            FilterDataGridView(vm =>
                CaseInsensitiveContains(vm.Name, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.Site, _ucFilterSearch.ControlText) ||
                CaseInsensitiveContains(vm.ControllerOrGateway, _ucFilterSearch.ControlText));
        }

        private static bool CaseInsensitiveContains(string source, string toCheck)
        {
            // An empty search string matches every row, because IndexOf of an empty string returns
            // 0.
            return source.IndexOf(toCheck, StringComparison.CurrentCultureIgnoreCase) >= 0;
        }

        private void FilterDataGridView(Predicate<BuildingDoorModel> filter)
        {
            try
            {
                var currencyManager = (CurrencyManager)BindingContext[_dataGridView.DataSource];
                // Binding is suspended because the grid throws if the row at the currency
                // manager's current position is made invisible while bound.
                currencyManager.SuspendBinding();

                foreach (DataGridViewRow row in _dataGridView.Rows)
                {
                    row.Visible = filter((BuildingDoorModel)row.DataBoundItem);
                }

                currencyManager.ResumeBinding();
            }
            catch (Exception ex)
            {
                // Any failure is logged, then the dialog reports it and closes with Cancel.
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        protected void HandlePropertiesDialogError()
        {
            MessageBox.Show(Access.Common.Constant.ExceptionFailUIProcessing,
                Access.Common.Constant.HeaderProcessingError, MessageBoxButtons.OK, MessageBoxIcon.Error);

            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void _dataGridView_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Add is enabled only while at least one model, hidden or visible, is checked.
            _buttonAdd.Enabled = _doorList.Any(d => d.Selected);
        }

        private void _dataGridView_MouseUp(object sender, MouseEventArgs e)
        {
            // Force the CellValueChanged event to fire when the check box is clicked.
            _dataGridView.EndEdit();
        }
    }
}
