using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using TelmeVan;

namespace TelmeVan.AccessUI.Wpf.Controls
{
	/// <summary>
	/// Interaction logic for ActionLookupControl.xaml
	/// </summary>
	[Localizable(false)]
	public partial class ActionLookupControl : UserControl
	{
		/// <summary>
		/// The owner type is FrameworkElement, not this class, so registering another property with
		/// the same name on FrameworkElement would throw at type load.
		/// </summary>
		public static readonly DependencyProperty DisplayMemberProperty =
			DependencyProperty.Register("DisplayMember", typeof(String), typeof(FrameworkElement));
		public static readonly DependencyProperty ValueMemberProperty =
			DependencyProperty.Register("ValueMember", typeof(String), typeof(FrameworkElement));
		
		/// <summary>
		/// The default constructor leaves this list empty and the combo box unbound, so it has no
		/// items until ItemsSource is set elsewhere.
		/// </summary>
		private List<LookupItem> _lookupItems = new List<LookupItem>();
		
		#region PROPERTIES

		/// <summary>
		/// Gets and Sets the _comboBoxLookup.DisplayMember for ActionLookupComboControl object
		/// </summary>
		[Localizable(false)]
		public string DisplayMember {
			get { return (string)GetValue(DisplayMemberProperty); }
			set { SetValue(DisplayMemberProperty, value); }
		}

		/// <summary>
		/// Gets and Sets the _comboBoxLookup.ValueMember for ActionLookupComboControl object
		/// </summary>
		[Localizable(false)]
		public string ValueMember {
			get { return (string)GetValue(ValueMemberProperty); }
			set { SetValue(ValueMemberProperty, value); }
		}

		/// <summary>
		/// Gets and Sets lookup label object for ActionLookupComboControl object
		/// </summary>
		public Label LookupLabel {
			get { return _labelLookup; }
			// Replacing the label only changes this field. The label already placed in the visual
			// tree stays where it is.
			set { _labelLookup = value; }
		}

		/// <summary>
		/// Sets the _comboBoxLookup.SelectedIndex value
		/// </summary>
		public int SelectedIndex {
			set { _comboBoxLookup.SelectedIndex = value; }
		}

		/// <summary>
		/// Sets the _comboBoxLookup.SelectedValue value
		/// </summary>
		public Object SelectedValue {
			get { return _comboBoxLookup.SelectedValue; }
			// Null clears the selection through index -1, rather than assigning null as the
			// SelectedValue.
			set {
				if (value == null)
					_comboBoxLookup.SelectedIndex = -1;
				else
					_comboBoxLookup.SelectedValue = value;
			}
		}

		#endregion

		#region INITIALIZATION

		/// <summary>
		/// Default constructor
		/// </summary>
		public ActionLookupControl() {
			InitializeComponent();
		}

		/// <summary>
		/// Overloaded constructor
		/// </summary>
		/// <param name="lookupItems">Dataset to be bound to package data with this control</param>
		[Localizable(false)]
		public ActionLookupControl(List<LookupItem> lookupItems) {
			InitializeComponent();

			this._lookupItems = lookupItems;
			this._comboBoxLookup.ItemsSource = this._lookupItems;
			this._comboBoxLookup.DisplayMemberPath = "Name";
			// The path is "Id" here, while the other action controls use "ID", so SelectedValue
			// reads LookupItem's Id member.
			this._comboBoxLookup.SelectedValuePath = "Id";
		}

		#endregion


		#region EVENTS

		/// <summary>
		/// Responds to changes in the combo box item selected
		/// </summary>
		private void _comboBoxLookup_SelectionChanged(object sender, SelectionChangedEventArgs e) {
			// When the selection is cleared, the previous tooltip is left in place.
			if (this._comboBoxLookup.SelectedIndex != -1) {
				LookupItem li = (LookupItem)this._comboBoxLookup.SelectedItem;
				this._comboBoxLookup.ToolTip = li.Description;
			}
		}

		#endregion
	}
}
