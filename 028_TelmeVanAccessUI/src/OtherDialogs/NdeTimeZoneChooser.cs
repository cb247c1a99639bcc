/*
 * Shows the supplied time zones, limited to those the current user holds full-control permission
 * on, and reports the one picked through SelectedTimeZone. On load the grid gets one link cell per
 * permitted zone, and each cell carries its NdeTimeZone in Tag. Selection changes copy that Tag
 * into SelectedTimeZone, and Cancel clears it. Clicking a link opens that zone's properties
 * dialog, saves the zone on OK, and rebuilds the grid with the previously selected zone
 * reselected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI.OtherDialogs
{
    public class NdeTimeZoneChooser : System.Windows.Forms.Form
    {
        #region Properties

        /// <summary>
        /// Null when no cell is selected or after Cancel; closing with OK leaves the last selected
        /// zone here.
        /// </summary>
        public NdeTimeZone SelectedTimeZone;
        private readonly NdeTimeZoneCollection _timeZoneCollection;

        #endregion

        #region Construtors

        public NdeTimeZoneChooser(NdeTimeZoneCollection timeZoneCollection)
        {
            this.InitializeComponent();

            _timeZoneCollection = timeZoneCollection;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Ok button click handler
        /// </summary>
        private void _buttonOk_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        /// <summary>
        /// Cancel button click handler
        /// </summary>
        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            SelectedTimeZone = null;
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        /// <summary>
        /// Data Grid selection handler
        /// </summary>
        private void SelectionChanged(object sender, EventArgs e)
        {
            // An empty selection resets SelectedTimeZone instead of reading SelectedCells[0],
            // which would be out of range.
            if (this._dataGridViewTimeZones.SelectedCells.Count == 0)
            {
                SelectedTimeZone = null;
                return;
            }

            // The grid has a single column, so the selected cell is always a zone cell whose Tag
            // was set in RefreshDataGrid.
            SelectedTimeZone = (NdeTimeZone)this._dataGridViewTimeZones.SelectedCells[0].Tag;
        }

        /// <summary>
        /// Loaded form handler
        /// </summary>
        private void TimeZoneChooser_Load(object sender, EventArgs e)
        {
            // Passing null means no cell is preselected, because no Node_ID compares equal to a
            // null int?.
            RefreshDataGrid(null);
        }

        /// <summary>
        /// Given a collection of time zones, return those that can me modified
        /// </summary>
        private List<NdeTimeZone> FilteredTimeZones()
        {
            // Only zones whose Node_ID grants FullControl on the NdeTimeZone type are kept, so any
            // zone with lesser rights never appears in the grid.
            return _timeZoneCollection
                .Cast<NdeTimeZone>()
                .Where(s => GroupSecurity.UserHasObjectPermission(s.Node_ID, typeof(NdeTimeZone).FullName, AccessPermissionType.FullControl))
                .ToList();
        }

        private void RefreshDataGrid(int? currentSelectedTimeZoneId)
        {
            // Clearing first stops a refresh after an edit from duplicating rows.
            _dataGridViewTimeZones.Rows.Clear();
            foreach(var timeZone in FilteredTimeZones())
            {
                var cell = new System.Windows.Forms.DataGridViewLinkCell
                {
                    Tag = timeZone,
                    Value = timeZone.Name
                };

                var row = new System.Windows.Forms.DataGridViewRow();
                row.Cells.Add(cell);

                _dataGridViewTimeZones.Rows.Add(row);

                // Setting Selected raises SelectionChanged, which puts this zone into
                // SelectedTimeZone.
                if ((timeZone.Node_ID == currentSelectedTimeZoneId))
                    cell.Selected = true;
            }
        }

        private void CellContentClick(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            // Clicks on the column header report RowIndex -1 and are ignored.
            if (e.RowIndex < 0)
                return;

            var cell = _dataGridViewTimeZones.Rows[e.RowIndex].Cells[e.ColumnIndex];

            // The selection before the edit is remembered so RefreshDataGrid can reselect it by
            // Node_ID after rebuilding the rows.
            var currentSelectedtimeZone = (NdeTimeZone) _dataGridViewTimeZones.SelectedCells[0].Tag;

            var selectedTimeZone = (NdeTimeZone) cell.Tag;
            // The dialog edits the clicked zone, which may differ from the selected one.
            PropertiesBase propertiesWindow = selectedTimeZone.GetPropertiesDialog();
            if (propertiesWindow.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // The zone is saved only when its dialog returns OK. The grid is then rebuilt so
                // the edited name shows and the permission filter is applied again.
                selectedTimeZone.Update();

                RefreshDataGrid(currentSelectedtimeZone.Node_ID);
            }
        }
        #endregion

        #region Dispose and InitializeComponent

        /// <summary>
        /// Required field for designer.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">
        /// True if managed resources should be disposed; otherwise, false.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this._buttonOk = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._dataGridViewTimeZones = new System.Windows.Forms.DataGridView();
            this._columnTimeZone = new System.Windows.Forms.DataGridViewLinkColumn();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewTimeZones)).BeginInit();
            this.SuspendLayout();
            // 
            // _buttonOk
            // 
            this._buttonOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonOk.Location = new System.Drawing.Point(185, 624);
            this._buttonOk.Margin = new System.Windows.Forms.Padding(6);
            this._buttonOk.Name = "_buttonOk";
            this._buttonOk.Size = new System.Drawing.Size(138, 42);
            this._buttonOk.TabIndex = 0;
            this._buttonOk.Text = "&OK";
            this._buttonOk.UseVisualStyleBackColor = true;
            this._buttonOk.Click += new System.EventHandler(this._buttonOk_Click);
            // 
            // _buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Location = new System.Drawing.Point(334, 624);
            this._buttonCancel.Margin = new System.Windows.Forms.Padding(6);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(138, 42);
            this._buttonCancel.TabIndex = 1;
            this._buttonCancel.Text = "&Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
            // 
            // _dataGridViewTimeZones
            // 
            this._dataGridViewTimeZones.AllowUserToAddRows = false;
            this._dataGridViewTimeZones.AllowUserToDeleteRows = false;
            this._dataGridViewTimeZones.AllowUserToResizeColumns = false;
            this._dataGridViewTimeZones.AllowUserToResizeRows = false;
            this._dataGridViewTimeZones.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this._dataGridViewTimeZones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dataGridViewTimeZones.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._columnTimeZone});
            this._dataGridViewTimeZones.Location = new System.Drawing.Point(22, 22);
            this._dataGridViewTimeZones.Margin = new System.Windows.Forms.Padding(6);
            this._dataGridViewTimeZones.MultiSelect = false;
            this._dataGridViewTimeZones.Name = "_dataGridViewTimeZones";
            this._dataGridViewTimeZones.RowHeadersVisible = false;
            this._dataGridViewTimeZones.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this._dataGridViewTimeZones.Size = new System.Drawing.Size(449, 572);
            this._dataGridViewTimeZones.TabIndex = 2;
            this._dataGridViewTimeZones.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.CellContentClick);
            this._dataGridViewTimeZones.SelectionChanged += new System.EventHandler(this.SelectionChanged);
            // 
            // _columnTimeZone
            // 
            this._columnTimeZone.HeaderText = "Time Zone";
            this._columnTimeZone.Name = "_columnTimeZone";
            this._columnTimeZone.ReadOnly = true;
            // 
            // NdeTimeZoneChooser
            // 
            this.AcceptButton = this._buttonOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(11F, 24F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._buttonCancel;
            this.ClientSize = new System.Drawing.Size(493, 689);
            this.Controls.Add(this._dataGridViewTimeZones);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._buttonOk);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Margin = new System.Windows.Forms.Padding(6);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "NdeTimeZoneChooser";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Select a Time Zone";
            this.Load += new System.EventHandler(this.TimeZoneChooser_Load);
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewTimeZones)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button _buttonOk;
        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.DataGridView _dataGridViewTimeZones;
        private System.Windows.Forms.DataGridViewLinkColumn _columnTimeZone;
    }
}
