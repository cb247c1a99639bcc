/*
 * Lets the user pick an area set command from a filtered lookup list and, for occupancy commands,
 * enter a count. Choosing an entry runs the selection handler, which sets the tooltip and shows or
 * hides the count fields. The public properties read that state back from the combo box and text
 * box.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using TelmeVan;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI.Wpf.Controls
{
	/// <summary>
	/// Interaction logic for ActionAccessAreaControl.xaml
	/// </summary>
	public partial class ActionAccessAreaControl : UserControl
	{
		// AreaSetCommand lookups
		internal const short SET_OCCUPANCY = 3;
		internal const short SET_OCCUPANCY_SPECIAL = 4;

		/// <summary>
		/// Gets or sets AccessAreaCommand value
		/// </summary>
		public int AccessAreaCommand {
			// Returns -1 when nothing is selected, so HasOccupancyCount then reports false.
			get {
				if (_comboBoxCommand.SelectedValue != null)
					return Convert.ToInt32(_comboBoxCommand.SelectedValue);
				else
					return -1;
			}
			set {
				// With an empty list the assignment is skipped. An ID that is not in the list
				// leaves SelectedValue null, so the first entry is chosen instead; for example,
				// setting 9 selects index 0.
				if (_comboBoxCommand.Items.Count > 0) {
					_comboBoxCommand.SelectedValue = value;
					if (_comboBoxCommand.SelectedValue == null)
						_comboBoxCommand.SelectedIndex = 0;
				}
					
			}
		}

		/// <summary>
		/// Gets or sets the _textBoxOccupancyCount.Text
		/// </summary>
		public int OccupancyCount {
			get { return Convert.ToInt32(_textBoxOccupancyCount.Text); }
			set { _textBoxOccupancyCount.Text = Convert.ToString(value).Trim(); }
		}

		/// <summary>
		/// Get OccupancyTextBox Visablity
		/// </summary>
		public bool HasOccupancyCount {
			get {
				bool value = false;
				switch (AccessAreaCommand) {
					case SET_OCCUPANCY:
					case SET_OCCUPANCY_SPECIAL:
						value = true;
						break;
				}
				return value;
			}
		}

		/// <summary>
		/// Default constructor
		/// </summary>
		public ActionAccessAreaControl() {
			InitializeComponent();

			// Only entries with an ID below 4 are offered. Selecting index 0 fires the selection
			// handler, which sets the count fields' starting visibility.
			_comboBoxCommand.ItemsSource = LookupTable.AreaSetCommand.Where(asc => asc.ID < 4);
			_comboBoxCommand.DisplayMemberPath = "Name";
			_comboBoxCommand.SelectedValuePath = "ID";
			_comboBoxCommand.SelectedIndex = 0;
		}

		/// <summary>
		/// Responds to command change event
		/// </summary>
		[Localizable(false)]
		private void _comboBoxCommand_SelectionChanged(object sender, SelectionChangedEventArgs e) {

			if (_comboBoxCommand.SelectedItem != null) {
				IDNameDescriptionLookupTable auc = (IDNameDescriptionLookupTable)_comboBoxCommand.SelectedItem;
				this._comboBoxCommand.ToolTip = auc.Description;

				switch (auc.ID) {
					case SET_OCCUPANCY:
					case SET_OCCUPANCY_SPECIAL:
						// Show occupancy count textbox
						if(_textBoxOccupancyCount.Visibility != Visibility.Visible) {
							this._textBoxOccupancyCount.Visibility = Visibility.Visible;
							this._labelOccupancyCount.Visibility = Visibility.Visible;
							this._textBoxOccupancyCount.Text = "0";
						}
						break;

					default:
						// Hide occupancy count textbox
						this._textBoxOccupancyCount.Visibility = Visibility.Hidden;
						this._labelOccupancyCount.Visibility = Visibility.Hidden;
						break;
				}
			}
		}
	}
}
