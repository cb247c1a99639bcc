/*
 * A Windows Forms dialog that collects a lost card number and one door or door group for the
 * replacement card. On load, nodes from two namespaces fill a bound list shown in the grid.
 * Ticking a row unticks every other row, and Replace is enabled only while exactly one row is
 * ticked. Closing with OK parses the lost card number and looks it up, and a blank, malformed or
 * unknown number cancels the close. Callers then read Card, ItemId and ItemType, and the last two
 * resolve the ticked node at read time.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;

using TelmeVan.AccessUI.Models;
using TelmeVan.Utilities;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.CredentialCommands
{
    public class ReplaceCredentialDialog : Form
    {
        /// <summary>
        /// Node namespace ids: they choose which nodes OnLoad loads and which table ItemId resolves
        /// against.
        /// </summary>
        private const Int32 AccessReaderNameSpace = 203;
        private const Int32 AccessGroupNameSpace = 207;
        /// <summary>
        /// ItemType returns one of these two codes.
        /// </summary>
        private const Int16 DoorObjectType = 1;
        private const Int16 DoorGroupType = 2;

        /// <summary>
        /// Built in the constructor after InitializeComponent, because it needs the grid to exist.
        /// </summary>
        private readonly DoorAndGroupFilter _filter;
        private IContainer components;

        /// <summary>
        /// Opens a new data context on each read. A reader node maps to its reader's DoorId, and
        /// any other ticked node is looked up as a door group. It returns null when nothing is
        /// ticked or the lookup finds no row. SingleOrDefault throws if more than one row is
        /// ticked, so it relies on OnCellValueChanged keeping at most one.
        /// </summary>
        public Int32? ItemId
        {
            get
            {
                using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var selectedItem = _items.SingleOrDefault(i => i.Selected);

                    if (selectedItem == null)
                    {
                        return null;
                    }

                    var nameSpaceId = selectedItem.Node.NameSpace_ID;

                    if (nameSpaceId == AccessReaderNameSpace)
                    {
                        var reader = db.AccessControlReaders.SingleOrDefault(x => x.ACR_ID == selectedItem.Node.Node_ID);
                        return reader?.DoorId;
                    }

                    var group = db.ResidentDoorGroups.SingleOrDefault(x => x.ResidentDoorGroupId == selectedItem.Node.Node_ID);
                    return group?.ResidentDoorGroupNoTourId;
                }
            }
        }

        /// <summary>
        /// The door code is returned only for a ticked reader node, so an empty selection also
        /// yields the group code.
        /// </summary>
        public Int16 ItemType
        {
            get
            {
                var selectedItem = _items.SingleOrDefault(i => i.Selected);
                if (selectedItem != null && selectedItem.Node.NameSpace_ID == AccessReaderNameSpace)
                {
                    return DoorObjectType;
                }
                return DoorGroupType;
            }
        }

        /// <summary>
        /// Sortable list bound to the grid; the checkbox column writes each item's Selected through
        /// DataPropertyName.
        /// </summary>
        private readonly SortableBindingList<ResidentItemModel> _items = new SortableBindingList<ResidentItemModel>();

        /// <summary>
        /// Starts as an empty Card and is replaced only when OK finds the lost card in the
        /// database.
        /// </summary>
        public Card Card { get; private set; } = new Card();

        public ReplaceCredentialDialog(Int64 cardNumber)
        {
            InitializeComponent();

            // -1 stands for no new card and leaves the box blank; 12345 would show "12345".
            _textBoxNewCard.Text = cardNumber == -1 ? string.Empty : cardNumber.ToString();
            _buttonAdd.Enabled = false;

            _filter = new DoorAndGroupFilter(this, _dataGridViewDoors);

            _ucFilterSearch.ForeColor = System.Drawing.Color.DarkGray;
            _ucFilterSearch.BackColor = System.Drawing.Color.White;
            _ucFilterSearch.FontStyle = System.Drawing.FontStyle.Italic;
            _ucFilterSearch.InitControl();
            _ucFilterSearch.CtrlTextChanged += OnCtrlTextChanged;
            _ucFilterSearch.CtrlLeave += OnCtrlLeave;
            // Only the designer columns, bound by DataPropertyName, appear in the grid.
            _dataGridViewDoors.AutoGenerateColumns = false;
            _dataGridViewDoors.DataSource = _items;
        }

        private void OnLoad(Object sender, EventArgs e)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Readers are added before groups, so the initial row order lists readers first.
                _items.AddRange(db.Nodes
                    .Where(x => x.NameSpace_ID == AccessReaderNameSpace)
                    .Select(x => new ResidentItemModel(x)));

                _items.AddRange(db.Nodes
                    .Where(x => x.NameSpace_ID == AccessGroupNameSpace)
                    .Select(x => new ResidentItemModel(x)));
            }

            _dataGridViewDoors.CellValueChanged += OnCellValueChanged;
        }

        private void OnCellValueChanged(Object sender, DataGridViewCellEventArgs e)
        {
            // Makes the checkboxes act like radio buttons: the item on the edited row keeps its
            // state and every other item is unticked.
            if (e.ColumnIndex == _columnCheckbox.Index)
            {
                var item = (ResidentItemModel)_dataGridViewDoors.Rows[e.RowIndex].DataBoundItem;
                foreach (var i in _items)
                {
                    if (!Equals(i, item))
                    {
                        i.Selected = false;
                    }
                }
            }

            // Ticking one row gives a count of 1 and enables Replace; unticking it gives 0 and
            // disables it again.
            _buttonAdd.Enabled = _items.Count(i => i.Selected) == 1;
        }

        private void OnCtrlLeave(Object sender, EventArgs e)
        {
            // Leaving the search box shows every row again.
            _filter.FilterDataGridView(_ => true);
        }

        private void OnCtrlTextChanged(Object sender, EventArgs e)
        {
            _filter.FilterOnSearchTerms(_ucFilterSearch.ControlText);
        }

        private void _dataGridViewDoors_MouseUp(Object sender, MouseEventArgs e)
        {
            // Commits the checkbox edit on mouse up; otherwise the grid holds the change until the
            // cell loses focus, and CellValueChanged fires late.
            _dataGridViewDoors.EndEdit();
        }

        private void _dataGridViewDoors_Sorted(Object sender, EventArgs e)
        {
            // Sorting re-lays the rows, so the current search terms are applied again.
            _filter.FilterOnSearchTerms(_ucFilterSearch.ControlText);
        }

        private void OnFormClosing(Object sender, FormClosingEventArgs e)
        {
            // Cancel or a plain close skips all validation.
            if (DialogResult != DialogResult.OK)
            {
                return;
            }

            if (string.IsNullOrEmpty(_textBoxCardNumber.Text))
            {
                MessageBox.Show(ResUI.NoCardNumberMessage, ResUI.NoCardNumber);
                e.Cancel = true;
                return;
            }

            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                try
                {
                    // Non-digits throw FormatException. A 19-digit value above Int64.MaxValue,
                    // such as 9999999999999999999, fits MaxLength but throws OverflowException;
                    // both are caught below.
                    var cardNumber = Int64.Parse(_textBoxCardNumber.Text);
                    var card = db.Cards.SingleOrDefault(x => x.Card_Number == cardNumber);
                    if (card != null)
                    {
                        Card = card;
                    }
                    else
                    {
                        MessageBox.Show(ResUI.CardNotFoundMessage, ResUI.CardNotFound);
                        e.Cancel = true;
                    }
                }
                catch (Exception ex) when (ex is FormatException || ex is OverflowException)
                {
                    MessageBox.Show(ResUI.InvalidFormatMessage, ResUI.InvalidFormat);
                    e.Cancel = true;
                }
            }
        }

        protected override void Dispose(Boolean disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this._ucFilterSearch = new TelmeVan.Common.ucFilterSearch();
            this._dataGridViewDoors = new System.Windows.Forms.DataGridView();
            this._columnCheckbox = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this._columnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._buttonAdd = new System.Windows.Forms.Button();
            this._lostCardLabel = new TelmeVan.BusinessObject.Designer.Label();
            this._textBoxCardNumber = new System.Windows.Forms.TextBox();
            this._textBoxNewCard = new System.Windows.Forms.TextBox();
            this._newCardLabel = new TelmeVan.BusinessObject.Designer.Label();
            this._labelInfo = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewDoors)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // _ucFilterSearch
            // 
            this._ucFilterSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._ucFilterSearch.DefaultText = "  Search";
            this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
            this._ucFilterSearch.Location = new System.Drawing.Point(382, 91);
            this._ucFilterSearch.Name = "_ucFilterSearch";
            this._ucFilterSearch.Size = new System.Drawing.Size(190, 20);
            this._ucFilterSearch.TabIndex = 5;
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
            this._dataGridViewDoors.Location = new System.Drawing.Point(12, 117);
            this._dataGridViewDoors.Name = "_dataGridViewDoors";
            this._dataGridViewDoors.RowHeadersVisible = false;
            this._dataGridViewDoors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._dataGridViewDoors.Size = new System.Drawing.Size(560, 378);
            this._dataGridViewDoors.TabIndex = 0;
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
            // _buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Location = new System.Drawing.Point(497, 501);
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
            this._buttonAdd.Location = new System.Drawing.Point(416, 501);
            this._buttonAdd.Name = "_buttonAdd";
            this._buttonAdd.Size = new System.Drawing.Size(75, 23);
            this._buttonAdd.TabIndex = 1;
            this._buttonAdd.Text = "Replace";
            this._buttonAdd.UseVisualStyleBackColor = true;
            // 
            // _lostCardLabel
            // 
            this._lostCardLabel.FontColor = System.Drawing.SystemColors.ControlText;
            this._lostCardLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this._lostCardLabel.Image = null;
            this._lostCardLabel.IsBindable = true;
            this._lostCardLabel.IsBounded = false;
            this._lostCardLabel.IsDirty = false;
            this._lostCardLabel.Location = new System.Drawing.Point(9, 91);
            this._lostCardLabel.MaskType = TelmeVan.BusinessObject.Utilities.Masking.MaskType.None;
            this._lostCardLabel.Name = "_lostCardLabel";
            this._lostCardLabel.Relation = "?";
            this._lostCardLabel.RelTreeNode = null;
            this._lostCardLabel.Size = new System.Drawing.Size(65, 20);
            this._lostCardLabel.TabIndex = 11;
            this._lostCardLabel.Text = "Lost Card:";
            this._lostCardLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _textBoxCardNumber
            // 
            this._textBoxCardNumber.Location = new System.Drawing.Point(80, 91);
            this._textBoxCardNumber.MaxLength = 19;
            this._textBoxCardNumber.Name = "_textBoxCardNumber";
            this._textBoxCardNumber.Size = new System.Drawing.Size(192, 20);
            this._textBoxCardNumber.TabIndex = 4;
            // 
            // _textBoxNewCard
            // 
            this._textBoxNewCard.Enabled = false;
            this._textBoxNewCard.Location = new System.Drawing.Point(80, 65);
            this._textBoxNewCard.MaxLength = 19;
            this._textBoxNewCard.Name = "_textBoxNewCard";
            this._textBoxNewCard.Size = new System.Drawing.Size(192, 20);
            this._textBoxNewCard.TabIndex = 3;
            // 
            // _newCardLabel
            // 
            this._newCardLabel.FontColor = System.Drawing.SystemColors.ControlText;
            this._newCardLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this._newCardLabel.Image = null;
            this._newCardLabel.IsBindable = true;
            this._newCardLabel.IsBounded = false;
            this._newCardLabel.IsDirty = false;
            this._newCardLabel.Location = new System.Drawing.Point(9, 65);
            this._newCardLabel.MaskType = TelmeVan.BusinessObject.Utilities.Masking.MaskType.None;
            this._newCardLabel.Name = "_newCardLabel";
            this._newCardLabel.Relation = "?";
            this._newCardLabel.RelTreeNode = null;
            this._newCardLabel.Size = new System.Drawing.Size(65, 20);
            this._newCardLabel.TabIndex = 14;
            this._newCardLabel.Text = "New Card:";
            this._newCardLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _labelInfo
            // 
            this._labelInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this._labelInfo.Location = new System.Drawing.Point(0, 0);
            this._labelInfo.Name = "_labelInfo";
            this._labelInfo.Size = new System.Drawing.Size(560, 47);
            this._labelInfo.TabIndex = 15;
            this._labelInfo.Text = "To replace a resident card, enter lost card number to block access. Select approp" +
    "riate door or group for access with new card.";
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.Controls.Add(this._labelInfo);
            this.panel1.Location = new System.Drawing.Point(12, 15);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(560, 47);
            this.panel1.TabIndex = 16;
            // 
            // ReplaceCredentialDialog
            // 
            this.AcceptButton = this._buttonAdd;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(584, 536);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this._newCardLabel);
            this.Controls.Add(this._textBoxNewCard);
            this.Controls.Add(this._textBoxCardNumber);
            this.Controls.Add(this._lostCardLabel);
            this.Controls.Add(this._buttonAdd);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._dataGridViewDoors);
            this.Controls.Add(this._ucFilterSearch);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MinimumSize = new System.Drawing.Size(600, 575);
            this.Name = "ReplaceCredentialDialog";
            this.Text = "Replace Resident Card";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.OnFormClosing);
            this.Load += new System.EventHandler(this.OnLoad);
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewDoors)).EndInit();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// Designer-created controls, assigned in InitializeComponent.
        /// </summary>
        private TelmeVan.Common.ucFilterSearch _ucFilterSearch;
        private System.Windows.Forms.DataGridView _dataGridViewDoors;
        private System.Windows.Forms.DataGridViewCheckBoxColumn _columnCheckbox;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnName;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnType;
        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.Button _buttonAdd;
        private TelmeVan.BusinessObject.Designer.Label _lostCardLabel;
        /// <summary>
        /// Holds the lost card number that OnFormClosing parses and looks up.
        /// </summary>
        private System.Windows.Forms.TextBox _textBoxCardNumber;
        /// <summary>
        /// Disabled in the designer, so it only displays the new card number passed to the
        /// constructor.
        /// </summary>
        private System.Windows.Forms.TextBox _textBoxNewCard;
        private TelmeVan.BusinessObject.Designer.Label _newCardLabel;
        private System.Windows.Forms.Label _labelInfo;
        private System.Windows.Forms.Panel panel1;
    }
}
