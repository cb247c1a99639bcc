/*
 * Lets the user check exactly one door or door group in a searchable, sortable grid and enter a
 * card number, and checks that card against the database when the dialog closes with OK. OnLoad
 * fills the bound list from nodes of namespaces 203 and 207. Checkbox edits keep at most one item
 * selected and decide whether Block is enabled, while the search control drives
 * DoorAndGroupFilter. After an OK close, callers read Card, ItemId and ItemType.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Models;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Utilities;

namespace TelmeVan.AccessUI.CredentialCommands
{
    public partial class BlockCredentialDialog : Form
    {
        /// <summary>
        /// Each read opens its own data context and returns null when nothing is selected or no
        /// matching row exists. A namespace 203 node is matched to an AccessControlReaders row by
        /// ACR_ID and yields its DoorId. Any other node is matched to a ResidentDoorGroups row and
        /// yields ResidentDoorGroupNoTourId.
        /// </summary>
        public int? ItemId
        {
            get
            {
                using (var datacontext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // SingleOrDefault throws if two items are selected, so this depends on
                    // OnCellValueChanged clearing all but one.
                    var selectedItem = _items.SingleOrDefault(i => i.Selected);
                    if (selectedItem == null) return null;

                    const short doorNamespace = 203;
                    if (selectedItem.Node.NameSpace_ID == doorNamespace)
                    {
                        var door = datacontext.AccessControlReaders.SingleOrDefault(x => x.ACR_ID == selectedItem.Node.Node_ID);
                        return door?.DoorId;
                    }

                    var group = datacontext.ResidentDoorGroups.SingleOrDefault(x => x.ResidentDoorGroupId == selectedItem.Node.Node_ID);
                    return group?.ResidentDoorGroupNoTourId;
                }
            }
        }

        /// <summary>
        /// Returns 1 when the selected node is in namespace 203 and 2 in every other case,
        /// including when nothing is selected.
        /// </summary>
        public short ItemType
        {
            get
            {
                var selectedItem = _items.SingleOrDefault(i => i.Selected);

                const short doorNamespace = 203;
                if (selectedItem != null && selectedItem.Node.NameSpace_ID == doorNamespace)
                {
                    return 1;
                }

                return 2;
            }
        }
        
        private readonly SortableBindingList<ResidentItemModel> _items = new SortableBindingList<ResidentItemModel>();

        private readonly DoorAndGroupFilter _filter;

        /// <summary>
        /// Starts as an empty Card, so it is never null. It is replaced only when the OK-close
        /// lookup finds a matching card.
        /// </summary>
        public Card Card { get; private set; } = new Card();

        public BlockCredentialDialog()
        {
            InitializeComponent();

            // Stays disabled until OnCellValueChanged sees exactly one checked item.
            _buttonAdd.Enabled = false;

            _filter = new DoorAndGroupFilter(this, _dataGridViewDoors);

            _ucFilterSearch.ForeColor = System.Drawing.Color.DarkGray;
            _ucFilterSearch.BackColor = System.Drawing.Color.White;
            _ucFilterSearch.FontStyle = System.Drawing.FontStyle.Italic;
            _ucFilterSearch.InitControl();
            _ucFilterSearch.CtrlTextChanged += OnCtrlTextChanged;
            _ucFilterSearch.CtrlLeave += OnCtrlLeave;
            
            // With auto-generation off, only the designer's three columns appear, bound through
            // their DataPropertyName.
            _dataGridViewDoors.AutoGenerateColumns = false;
            _dataGridViewDoors.DataSource = _items;
        }

        private void OnLoad(object sender, EventArgs e)
        {
            using (var datacontext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                const short doorNamespace = 203;
                _items.AddRange(datacontext.Nodes.Where(x => x.NameSpace_ID == doorNamespace).Select(x => new ResidentItemModel(x)).ToList());

                const short doorGroupNamespace = 207;
                _items.AddRange(datacontext.Nodes.Where(x => x.NameSpace_ID == doorGroupNamespace).Select(x => new ResidentItemModel(x)).ToList());
            }

            // Attached only after the list is filled, so the handler reacts to user edits rather
            // than to loading.
            _dataGridViewDoors.CellValueChanged += OnCellValueChanged;
        }

        private void OnCellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Checking one row unchecks all others, which makes the checkboxes behave like radio
            // buttons. Unchecking the only checked row leaves a count of zero, which disables
            // Block.
            if (e.ColumnIndex == _columnCheckbox.Index)
            {
                var row = (ResidentItemModel) _dataGridViewDoors.Rows[e.RowIndex].DataBoundItem;
                foreach (var item in _items)
                {
                    if (!Equals(item, row))
                    {
                        item.Selected = false;
                    }
                }
            }

            _buttonAdd.Enabled = _items.Count(i => i.Selected) == 1;
        }

        private void OnCtrlLeave(object sender, EventArgs e)
        {
            // When the search control loses focus, every row is shown again, whatever text it
            // holds.
            _filter.FilterDataGridView(_ => true);
        }

        private void OnCtrlTextChanged(object sender, EventArgs e)
        {
            _filter.FilterOnSearchTerms(_ucFilterSearch.ControlText);
        }

        private void _dataGridViewDoors_MouseUp(object sender, MouseEventArgs e)
        {
            // A checkbox cell keeps its new value pending until the edit ends. Committing it on
            // mouse-up makes CellValueChanged fire on the click itself.
            _dataGridViewDoors.EndEdit();
        }

        private void _dataGridViewDoors_Sorted(object sender, EventArgs e)
        {
            // Re-applies the current search after a sort so that row visibility still matches the
            // terms.
            _filter.FilterOnSearchTerms(_ucFilterSearch.ControlText);
        }

        private void BlockCredentialDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only an OK close is checked. Each failure sets e.Cancel, which keeps the dialog open
            // for correction.
            if (DialogResult == DialogResult.OK)
            {
                if (string.IsNullOrEmpty(_textBoxCardNumber.Text))
                {
                    MessageBox.Show(ResUI.NoCardNumberMessage, ResUI.NoCardNumber);
                    e.Cancel = true;
                    return;
                }

                using (var datacontext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))  
                {
                    try
                    {
                        // For example, "12a" throws FormatException, and "9999999999999999999"
                        // fits the 19-character limit but exceeds long.MaxValue, so it throws
                        // OverflowException. Both are caught below. Any other exception, such as a
                        // database error, propagates.
                        var cardNumber = long.Parse(_textBoxCardNumber.Text);
                        var card = datacontext.Cards.SingleOrDefault(x => x.Card_Number == cardNumber);
                        if (card != null)
                        {
                            Card = card;
                        }
                        else
                        {
                            MessageBox.Show(ResUI.CardNotFoundMessage, ResUI.CardNotFound);
                            e.Cancel = true;
                        }

                        return;
                    }
                    catch (Exception ex) when (ex is FormatException || ex is OverflowException)
                    {
                        MessageBox.Show(ResUI.InvalidFormatMessage, ResUI.InvalidFormat);
                        e.Cancel = true;
                        return;
                    }
                }
            }
        }
    }
}
