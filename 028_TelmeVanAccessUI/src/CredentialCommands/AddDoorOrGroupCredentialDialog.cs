/*
 * Shows a dialog that lists elevator-floor and door-group nodes from the system database in a grid
 * bound to one shared item list, where the user ticks a single row. OnLoad fills that list,
 * checkbox edits are committed at once, and OnCellValueChanged keeps at most one tick and enables
 * Add only when exactly one row is ticked. Callers read ItemId and ItemType afterwards, both
 * derived from the ticked item. The search control drives filtering through a DoorAndGroupFilter.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.AccessUI.Models;
using TelmeVan.Premisys;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI.CredentialCommands
{
	public class AddDoorOrGroupCredentialDialog : Form
	{
		/// <summary>
		/// Namespace IDs pick which nodes are listed; the item type codes are what ItemType reports
		/// to the caller.
		/// </summary>
		private const int NamespaceElevatorFloor = 203;
		private const int NamespaceDoorGroup = 207;
		private const short ItemTypeDoor = 1;
		private const short ItemTypeGroup = 2;

		public int? ItemId
		{
			get
			{
				int? value;

				// Yields null when nothing is ticked or the looked-up row is missing. An
				// elevator-floor node's ID is matched against reader IDs to give that reader's
				// door ID; any other namespace is treated as a door group. SingleOrDefault throws
				// if more than one item is ticked.
				using (PremisysDataContext premisysContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					ResidentItemModel selectedItem = _items.SingleOrDefault(i => i.Selected);

					if (selectedItem != null)
					{
						if (selectedItem.Node.NameSpace_ID == NamespaceElevatorFloor)
						{
							AccessControlReader elevatorFloor = premisysContext.AccessControlReaders.SingleOrDefault(x => x.ACR_ID == selectedItem.Node.Node_ID);
							value = elevatorFloor?.DoorId;
						}
						else
						{
							ResidentDoorGroup group = premisysContext.ResidentDoorGroups.SingleOrDefault(x => x.ResidentDoorGroupId == selectedItem.Node.Node_ID);
							value = group?.ResidentDoorGroupNoTourId;
						}
					}
					else
					{
						value = null;
					}
				}

				return value;
			}
		}

		/// <summary>
		/// An elevator-floor selection maps to the door type; anything else, including no
		/// selection, yields the group type.
		/// </summary>
		public short ItemType
		{
			get
			{
				ResidentItemModel item = _items.SingleOrDefault(i => i.Selected);
				return item != null && item.Node.NameSpace_ID == NamespaceElevatorFloor
					? ItemTypeDoor
					: ItemTypeGroup;
			}
		}

		private readonly SortableBindingList<ResidentItemModel> _items =
			new SortableBindingList<ResidentItemModel>();

		private System.ComponentModel.IContainer components;
		private Button _buttonCancel;
		private Button _buttonAdd;
		private DataGridView _dataGridViewDoors;
		private Common.ucFilterSearch _ucFilterSearch;

		private readonly DoorAndGroupFilter _filter;
		private DataGridViewCheckBoxColumn _columnCheckbox;
		private DataGridViewTextBoxColumn _columnName;
		private DataGridViewTextBoxColumn _columnType;
		private Label label1;

		public AddDoorOrGroupCredentialDialog()
		{
			InitializeComponent();
			// Add stays disabled until OnCellValueChanged finds exactly one ticked row.
			_buttonAdd.Enabled = false;

			_filter = new DoorAndGroupFilter(this, _dataGridViewDoors);
			_ucFilterSearch.ForeColor = System.Drawing.Color.DarkGray;
			_ucFilterSearch.BackColor = System.Drawing.Color.White;
			_ucFilterSearch.FontStyle = System.Drawing.FontStyle.Italic;
			_ucFilterSearch.InitControl();
			_ucFilterSearch.CtrlTextChanged += OnCtrlTextChanged;
			_ucFilterSearch.CtrlLeave += OnCtrlLeave;

			_dataGridViewDoors.AutoGenerateColumns = false;
			_dataGridViewDoors.DataSource = _items;
		}

		private void OnLoad(object sender, EventArgs e)
		{
			using (PremisysDataContext premisysContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				_items.AddRange(
					premisysContext.Nodes
					.Where(x=>x.NameSpace_ID == NamespaceElevatorFloor)
					.Select(x=>new ResidentItemModel(x)));

				_items.AddRange(
					premisysContext.Nodes
						.Where(x => x.NameSpace_ID == NamespaceDoorGroup)
						.Select(x => new ResidentItemModel(x)));
			}

			_dataGridViewDoors.CellValueChanged += OnCellValueChanged;
		}

		private void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			// Ticking a row unticks every other row, so at most one stays selected. For example,
			// unticking the only ticked row leaves zero ticked and disables Add.
			if (e.ColumnIndex == _columnCheckbox.Index)
			{
				ResidentItemModel itemModel = (ResidentItemModel)_dataGridViewDoors.Rows[e.RowIndex].DataBoundItem;
				foreach (ResidentItemModel item in _items)
				{
					if (!Equals(item, itemModel))
					{
						item.Selected = false;
					}
				}
			}

			_buttonAdd.Enabled = _items.Count(i => i.Selected) == 1;
		}

		private void OnCurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			// Commits the checkbox edit at once; otherwise the grid raises CellValueChanged only
			// when the cell is left.
			if (_dataGridViewDoors.IsCurrentCellDirty && _dataGridViewDoors.CurrentCell is DataGridViewCheckBoxCell)
			{
				_dataGridViewDoors.EndEdit();
			}
		}

		private void OnCtrlLeave(object sender, EventArgs e)
		{
			// Passes a predicate that accepts every row, so no search filter is applied.
			_filter.FilterDataGridView(_ => true);
		}

		private void OnCtrlTextChanged(object sender, EventArgs e)
		{
			_filter.FilterOnSearchTerms(_ucFilterSearch.ControlText);
		}

		private void _dataGridViewDoors_MouseUp(object sender, MouseEventArgs e)
		{
			_dataGridViewDoors.EndEdit();
		}

		private void _dataGridViewDoors_Sorted(object sender, EventArgs e)
		{
			// The current search terms are applied again after each sort.
			_filter.FilterOnSearchTerms(_ucFilterSearch.ControlText);
		}

		#region Windows Form Designer generated code

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this._buttonCancel = new System.Windows.Forms.Button();
			this._buttonAdd = new System.Windows.Forms.Button();
			this._dataGridViewDoors = new System.Windows.Forms.DataGridView();
			this._columnCheckbox = new System.Windows.Forms.DataGridViewCheckBoxColumn();
			this._columnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this._columnType = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this._ucFilterSearch = new TelmeVan.Common.ucFilterSearch();
			this.label1 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this._dataGridViewDoors)).BeginInit();
			this.SuspendLayout();
			// 
			// _buttonCancel
			// 
			this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this._buttonCancel.Location = new System.Drawing.Point(497, 426);
			this._buttonCancel.Name = "_buttonCancel";
			this._buttonCancel.Size = new System.Drawing.Size(75, 23);
			this._buttonCancel.TabIndex = 2;
			this._buttonCancel.Text = "Cancel";
			this._buttonCancel.UseVisualStyleBackColor = true;
			// 
			// _buttonAdd
			// 
			this._buttonAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this._buttonAdd.DialogResult = System.Windows.Forms.DialogResult.OK;
			this._buttonAdd.Location = new System.Drawing.Point(416, 426);
			this._buttonAdd.Name = "_buttonAdd";
			this._buttonAdd.Size = new System.Drawing.Size(75, 23);
			this._buttonAdd.TabIndex = 1;
			this._buttonAdd.Text = "Add";
			this._buttonAdd.UseVisualStyleBackColor = true;
			// 
			// _dataGridViewDoors
			// 
			this._dataGridViewDoors.AllowUserToAddRows = false;
			this._dataGridViewDoors.AllowUserToDeleteRows = false;
			this._dataGridViewDoors.AllowUserToResizeRows = false;
			this._dataGridViewDoors.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this._dataGridViewDoors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this._dataGridViewDoors.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._columnCheckbox,
            this._columnName,
            this._columnType});
			this._dataGridViewDoors.Location = new System.Drawing.Point(12, 42);
			this._dataGridViewDoors.Name = "_dataGridViewDoors";
			this._dataGridViewDoors.RowHeadersVisible = false;
			this._dataGridViewDoors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this._dataGridViewDoors.Size = new System.Drawing.Size(560, 378);
			this._dataGridViewDoors.TabIndex = 0;
			this._dataGridViewDoors.CurrentCellDirtyStateChanged += new System.EventHandler(this.OnCurrentCellDirtyStateChanged);
			this._dataGridViewDoors.Sorted += new System.EventHandler(this._dataGridViewDoors_Sorted);
			this._dataGridViewDoors.MouseUp += new System.Windows.Forms.MouseEventHandler(this._dataGridViewDoors_MouseUp);
			// 
			// _columnCheckbox
			// 
			this._columnCheckbox.DataPropertyName = "Selected";
			this._columnCheckbox.HeaderText = "";
			this._columnCheckbox.Name = "_columnCheckbox";
			this._columnCheckbox.Width = 30;
			// 
			// _columnName
			// 
			this._columnName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			this._columnName.DataPropertyName = "Name";
			this._columnName.HeaderText = "Name";
			this._columnName.Name = "_columnName";
			this._columnName.ReadOnly = true;
			// 
			// _columnType
			// 
			this._columnType.DataPropertyName = "Type";
			this._columnType.HeaderText = "Type";
			this._columnType.Name = "_columnType";
			this._columnType.ReadOnly = true;
			// 
			// _ucFilterSearch
			// 
			this._ucFilterSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this._ucFilterSearch.DefaultText = "  Search";
			this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
			this._ucFilterSearch.Location = new System.Drawing.Point(382, 16);
			this._ucFilterSearch.Name = "_ucFilterSearch";
			this._ucFilterSearch.Size = new System.Drawing.Size(190, 20);
			this._ucFilterSearch.TabIndex = 3;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(12, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(336, 20);
			this.label1.TabIndex = 4;
			this.label1.Text = "To add resident access select the appropriate door or group.";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// AddDoorOrGroupCredentialDialog
			// 
			this.AcceptButton = this._buttonAdd;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(584, 461);
			this.Controls.Add(this.label1);
			this.Controls.Add(this._ucFilterSearch);
			this.Controls.Add(this._dataGridViewDoors);
			this.Controls.Add(this._buttonAdd);
			this.Controls.Add(this._buttonCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
			this.MinimumSize = new System.Drawing.Size(600, 500);
			this.Name = "AddDoorOrGroupCredentialDialog";
			this.Text = "Add Resident Access";
			this.Load += new System.EventHandler(this.OnLoad);
			((System.ComponentModel.ISupportInitialize)(this._dataGridViewDoors)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion
	}
}
