    /*
     * Shows building time zones in a checkbox grid and returns the ticked ones to the caller. On
     * Load it fetches all time zones, narrows them using the uncommitted changes passed to the
     * constructor, and binds the result to the grid. Each row's checkbox is bound to its model's
     * Selected flag. Typing in the search box hides rows whose name does not contain the text, and
     * leaving the box shows every row again. Add stores the ticked models in ReturnList and closes
     * with OK; Cancel or an error closes with Cancel.
     */
    using TelmeVan.AccessUI.Models;
    using TelmeVan.Common;
    using TelmeVan.Utilities;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    namespace TelmeVan.AccessUI.OtherDialogs
    {
        public class BuildingTimeZoneSelection : Form
        {
            public List<BuildingTimeZoneModel> ReturnList { get; set; }

            private readonly SortableBindingList<BuildingTimeZoneModel> _timeZoneList = new SortableBindingList<BuildingTimeZoneModel>();
            /// <summary>
            /// The caller's list is kept by reference and read only when the form loads.
            /// </summary>
            private readonly List<BuildingTimeZoneModel> _uncommittedTimeZoneChanges;

            private IContainer components;
            private Label _labelInstructions;
            private ucFilterSearch _ucFilterSearch;
            private DataGridView _dataGridView;
            private Button _buttonCancel;
            private Button _buttonAdd;
            private DataGridViewCheckBoxColumn _columnSelected;
            private DataGridViewTextBoxColumn _columnTimeZone;

            public BuildingTimeZoneSelection(List<BuildingTimeZoneModel> uncommittedTimeZoneChanges)
            {
                InitializeComponent();
                InitializeSearchControl();

                // Turning off auto-generation leaves only the two designer columns, bound through
                // DataPropertyName to Selected and Name.
                _dataGridView.AutoGenerateColumns = false;
                _dataGridView.DataSource = _timeZoneList;
                _uncommittedTimeZoneChanges = uncommittedTimeZoneChanges;
            }
            private void InitializeSearchControl()
            {
                _ucFilterSearch.ForeColor = Color.DarkGray;
                _ucFilterSearch.BackColor = Color.White;
                _ucFilterSearch.FontStyle = FontStyle.Italic;
                _ucFilterSearch.InitControl();
                _ucFilterSearch.CtrlTextChanged += _ucFilterSearch_CtrlTextChanged;
                _ucFilterSearch.CtrlLeave += _ucFilterSearch_CtrlLeave;
            }
            private void PopulateDataGridView()
            {
                var timeZones = BuildingTimeZoneModel.GetTimeZones(null).ToList();
                // Narrows the full time zone list using the caller's uncommitted changes before
                // anything is shown.
                var availabletimezones = BuildingMemberModel.FilterMemberLists(timeZones, _uncommittedTimeZoneChanges);
                _timeZoneList.AddRange(availabletimezones);
            }
            private void BuildingTimeZoneSelection_Load(object sender, EventArgs e)
            {
                PopulateDataGridView();
            }
            private void _ucFilterSearch_CtrlLeave(object sender, EventArgs e)
            {
                // Leaving the search box clears the filter whatever text remains in it.
                FilterDataGridView(_ => true);
            }
            private void _ucFilterSearch_CtrlTextChanged(object sender, EventArgs e)
            {
                FilterDataGridView(vm => CaseInsensitiveContains(vm.Name, _ucFilterSearch.ControlText));
            }

            private static bool CaseInsensitiveContains(string source, string toCheck)
            {
                // An empty search text matches every name, since IndexOf returns 0 for an empty
                // value.
                return (source.IndexOf(toCheck, StringComparison.CurrentCultureIgnoreCase) >= 0);
            }

            private void FilterDataGridView(Predicate<BuildingTimeZoneModel> filter)
            {
                try
                {
                    var cm = (CurrencyManager)BindingContext[_dataGridView.DataSource];
                    // Binding is suspended because WinForms throws if the current row is hidden
                    // while the currency manager is active.
                    cm.SuspendBinding();
                    foreach (var row in _dataGridView.Rows.OfType<DataGridViewRow>())
                    {
                        row.Visible = filter((BuildingTimeZoneModel)row.DataBoundItem);
                    }
                    cm.ResumeBinding();
                }
                catch (Exception ex)
                {
                    // Any failure while filtering is reported, then the dialog closes as
                    // cancelled.
                    AppContext.One.ExHandler.Handle(ex);
                    HandlePropertiesDialogError();
                }
            }

            protected void HandlePropertiesDialogError()
            {
                System.Windows.Forms.MessageBox.Show(Access.Common.Constant.ExceptionFailUIProcessing,
                                                     Access.Common.Constant.HeaderProcessingError,
                                                     MessageBoxButtons.OK,
                                                     MessageBoxIcon.Error);

                DialogResult = DialogResult.Cancel;
                this.Close();
            }

            private void _buttonCancel_Click(object sender, EventArgs e)
            {
                DialogResult = DialogResult.Cancel;
                Close();
            }

            private void _buttonAdd_Click(object sender, EventArgs e)
            {
                // The flags are cleared after the list is built, so the returned models are the
                // same instances with Selected reset to false.
                ReturnList = _timeZoneList.Where(d => d.Selected).ToList();                                   

                foreach (var timeZone in ReturnList)
                {
                    timeZone.Selected = false;
                }

                DialogResult = DialogResult.OK;
                Close();
            }

            private void _dataGridView_CellValueChanged(object sender, DataGridViewCellEventArgs e)
            {
                // Runs each time a cell value is committed, so Add stays enabled only while at
                // least one row is ticked.
                _buttonAdd.Enabled = _timeZoneList.Any(tz => tz.Selected);
            }

            private void _dataGridView_MouseUp(object sender, MouseEventArgs e)
            {
                // A checkbox click stays uncommitted until editing ends, so ending the edit on
                // mouse up raises CellValueChanged right away.
                _dataGridView.EndEdit();
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
                base.Dispose(disposing);
            }

            /// <summary>
            /// Fill weights of 7 and 93 give the checkbox column about 7 percent of the grid width.
            /// </summary>
            private void InitializeComponent()
            {
                var resources = new ComponentResourceManager(typeof(BuildingTimeZoneSelection));
                _labelInstructions = new Label();
                _ucFilterSearch = new ucFilterSearch();
                _dataGridView = new DataGridView();
                _columnSelected = new DataGridViewCheckBoxColumn();
                _columnTimeZone = new DataGridViewTextBoxColumn();
                _buttonCancel = new Button();
                _buttonAdd = new Button();
                ((ISupportInitialize)_dataGridView).BeginInit();
                this.SuspendLayout();

                resources.ApplyResources(_labelInstructions, "_labelInstructions");
                _labelInstructions.Name = "_labelInstructions";

                resources.ApplyResources(_ucFilterSearch, "_ucFilterSearch");
                _ucFilterSearch.DefaultText = "  Search";
                _ucFilterSearch.FontStyle = FontStyle.Regular;
                _ucFilterSearch.Name = "_ucFilterSearch";

                _dataGridView.AllowUserToAddRows = false;
                _dataGridView.AllowUserToDeleteRows = false;
                _dataGridView.AllowUserToResizeRows = false;
                resources.ApplyResources(_dataGridView, "_dataGridView");
                _dataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
                _dataGridView.Columns.AddRange(new DataGridViewColumn[] { _columnSelected, _columnTimeZone });
                _dataGridView.Name = "_dataGridView";
                _dataGridView.RowHeadersVisible = false;
                _dataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                _dataGridView.CellValueChanged += _dataGridView_CellValueChanged;
                _dataGridView.MouseUp += _dataGridView_MouseUp;

                _columnSelected.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                _columnSelected.DataPropertyName = "Selected";
                _columnSelected.FillWeight = 7f;
                resources.ApplyResources(_columnSelected, "_columnSelected");
                _columnSelected.Name = "_columnSelected";

                _columnTimeZone.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                _columnTimeZone.DataPropertyName = "Name";
                _columnTimeZone.FillWeight = 93f;
                resources.ApplyResources(_columnTimeZone, "_columnTimeZone");
                _columnTimeZone.Name = "_columnTimeZone";

                resources.ApplyResources(_buttonCancel, "_buttonCancel");
                _buttonCancel.Name = "_buttonCancel";
                _buttonCancel.UseVisualStyleBackColor = true;
                _buttonCancel.Click += _buttonCancel_Click;

                resources.ApplyResources(_buttonAdd, "_buttonAdd");
                _buttonAdd.Name = "_buttonAdd";
                _buttonAdd.UseVisualStyleBackColor = true;
                _buttonAdd.Click += _buttonAdd_Click;

                resources.ApplyResources(this, "$this");
                this.AutoScaleMode = AutoScaleMode.Font;
                this.Controls.Add(_buttonAdd);
                this.Controls.Add(_buttonCancel);
                this.Controls.Add(_dataGridView);
                this.Controls.Add(_ucFilterSearch);
                this.Controls.Add(_labelInstructions);
                this.Name = "BuildingTimeZoneSelection";
                this.ShowIcon = false;
                this.Load += BuildingTimeZoneSelection_Load;
                ((ISupportInitialize)_dataGridView).EndInit();
                this.ResumeLayout(false);
            }
        }
    }
