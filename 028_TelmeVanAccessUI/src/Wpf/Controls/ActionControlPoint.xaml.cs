/*
 * Edits a control point command and its pulse timing. Each change in the command combo box runs
 * the selection handler. The handler sets the tooltip and shows only the on-time, off-time and
 * repeat fields that the command uses, writing "0" into the fields it hides. The properties
 * convert between those text boxes and 16-bit numbers, so hidden fields still parse.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI.Wpf.Controls
{
	/// <summary>
	/// Interaction logic for ActionControlPoint.xaml
	/// </summary>
	public partial class ActionControlPoint : UserControl
	{
		private const string MAX_ON_TIME_SINGLE_PULSE = "32767";
		private const string MAX_ON_TIME_REPEAT_PULSE = "255";
		private const string MAX_OFF_TIME_REPEAT_PULSE = "255";
		private const string MASK_THREE_DIGIT = "000";
		private const string MASK_FIVE_DIGIT = "00000";
		private const string DEFAULT_VALUE = "0";
		public const Int16 COMMAND_UNKNOWN = 0;
		public const Int16 COMMAND_ON = 2;
		public const Int16 COMMAND_OFF = 1;
		public const Int16 COMMAND_SINGLE_PULSE = 3;
		public const Int16 COMMAND_REPEAT_PULSE = 4;

		#region PROPERTIES

		/// <summary>
		/// Gets or sets the _comboBoxCommand.SelectedValue
		/// </summary>
		public short Command {
			get {
				// Convert.ToInt16 turns a null SelectedValue into 0, the same value as
				// COMMAND_UNKNOWN.
				return Convert.ToInt16(_comboBoxCommand.SelectedValue);
			}
			set {
				_comboBoxCommand.SelectedValue = value; 
				// An ID missing from the list leaves SelectedValue null. The first item is then
				// chosen, or no item when the list is empty.
				if (_comboBoxCommand.SelectedValue == null) {
					if (_comboBoxCommand.Items.Count > 0)
						_comboBoxCommand.SelectedIndex = 0;
					else
						_comboBoxCommand.SelectedIndex = -1;
				}
			}
		}

		/// <summary>
		/// Gets or sets the _textBoxOnTime.Text
		/// </summary>
		public short OnTime {
			// Non-numeric text throws FormatException, and values above 32767 throw
			// OverflowException. OffTime and Repeat parse the same way.
			get { return Convert.ToInt16(_textBoxOnTime.Text); }
			set { _textBoxOnTime.Text = Convert.ToString(value); }
		}

		/// <summary>
		/// Gets or sets the _textBoxOffTime.Text
		/// </summary>
		public short OffTime {
			get { return Convert.ToInt16(_textBoxOffTime.Text); }
			set { _textBoxOffTime.Text = Convert.ToString(value); }
		}

		/// <summary>
		/// Gets or sets the _textBoxRepeat.Text
		/// </summary>
		public short Repeat {
			get { return Convert.ToInt16(_textBoxRepeat.Text); }
			set { _textBoxRepeat.Text = Convert.ToString(value); }
		}

		#endregion

		#region INITIALIZATION

		/// <summary>
		/// Default constructor
		/// </summary>
		[System.ComponentModel.Localizable(false)]
		public ActionControlPoint() {
			InitializeComponent();
			_comboBoxCommand.ItemsSource = LookupTable.ControlPointCommand;
			_comboBoxCommand.DisplayMemberPath = "Name";
			_comboBoxCommand.SelectedValuePath = "ID";
			// Selecting index 0 after the paths are set fires the selection handler, so the timing
			// fields start in the layout of the first command.
			_comboBoxCommand.SelectedIndex = 0;
		}

		#endregion

		#region EVENTS

		/// <summary>
		/// Responds to command change event
		/// </summary>
		private void _comboBoxCommand_SelectionChanged(object sender, SelectionChangedEventArgs e) {

			if (_comboBoxCommand.SelectedItem != null) {
				IDNameDescriptionLookupTable cpc = (IDNameDescriptionLookupTable)_comboBoxCommand.SelectedItem;
				this._comboBoxCommand.ToolTip = cpc.Description;

				switch (cpc.ID) {
					// Single pulse uses only the on time. Off time and repeat are zeroed so their
					// properties read 0; for example, after a repeat pulse with off time 10,
					// switching here makes OffTime return 0.
					case COMMAND_SINGLE_PULSE:
						this._labelOnTime.Visibility = Visibility.Visible;
						this._textBoxOnTime.Visibility = Visibility.Visible;

						this._labelOffTime.Visibility = Visibility.Hidden;
						this._textBoxOffTime.Text = DEFAULT_VALUE;
						this._textBoxOffTime.Visibility = Visibility.Hidden;

						this._labelRepeat.Visibility = Visibility.Hidden;
						this._textBoxRepeat.Text = DEFAULT_VALUE;
						this._textBoxRepeat.Visibility = Visibility.Hidden;

						this._textBoxOnTime.ToolTip = ResConstants.ValidateControlPointOnTimeSingle;
						break;

					// Repeat pulse shows all three fields but leaves their text as it was, keeping
					// earlier values or the zeros written when they were hidden.
					case COMMAND_REPEAT_PULSE:
						this._labelOnTime.Visibility = Visibility.Visible;
						this._textBoxOnTime.Visibility = Visibility.Visible;

						this._labelOffTime.Visibility = Visibility.Visible;
						this._textBoxOffTime.Visibility = Visibility.Visible;

						this._labelRepeat.Visibility = Visibility.Visible;
						this._textBoxRepeat.Visibility = Visibility.Visible;

						this._textBoxOnTime.ToolTip = ResConstants.ValidateControlPointOnTimeRepeat;
						break;

					// Off, on, unknown and any other ID hide and zero all three timing fields.
					default:
						this._labelOnTime.Visibility = Visibility.Hidden;
						this._textBoxOnTime.Text = DEFAULT_VALUE;
						this._textBoxOnTime.Visibility = Visibility.Hidden;

						this._labelOffTime.Visibility = Visibility.Hidden;
						this._textBoxOffTime.Text = DEFAULT_VALUE;
						this._textBoxOffTime.Visibility = Visibility.Hidden;

						this._labelRepeat.Visibility = Visibility.Hidden;
						this._textBoxRepeat.Text = DEFAULT_VALUE;
						this._textBoxRepeat.Visibility = Visibility.Hidden;
						break;
				}
			}
			else
				this._comboBoxCommand.ToolTip = null;
		}

		#endregion
	}
}
