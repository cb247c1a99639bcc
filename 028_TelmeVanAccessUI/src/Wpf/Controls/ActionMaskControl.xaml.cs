using System;
using System.Windows;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.Controls
{
	/// <summary>
	/// Interaction logic for ActionMaskControl.xaml
	/// </summary>
	public partial class ActionMaskControl : UserControl
	{
		internal const Int16 MASK_SET = 1;
		internal const Int16 MASK_CLEAR = 0;

		public static readonly DependencyProperty MaskSetTextProperty =
			DependencyProperty.Register("MaskSetText", typeof(String), typeof(FrameworkElement));
		public static readonly DependencyProperty MaskClearTextProperty =
			DependencyProperty.Register("MaskClearText", typeof(String), typeof(FrameworkElement));


		#region PROPERTIES

		/// <summary>
		/// Gets or sets the _radioButtonMaskSet.Content
		/// </summary>
		public String MaskSetText {
			get { return (string)GetValue(MaskSetTextProperty); }
			set { SetValue(MaskSetTextProperty, value); }
		}

		/// <summary>
		/// Gets or sets the _radioButtonMaskClear.Content
		/// </summary>
		public String MaskClearText {
			get { return (string)GetValue(MaskClearTextProperty); }
			set { SetValue(MaskClearTextProperty, value); }
		}

		/// <summary>
		/// Gets or sets the Mask setting
		/// </summary>
		public Int16 Mask {
			// When neither button is checked, or IsChecked is null, the result is MASK_CLEAR.
			get {
				Int16 value = MASK_CLEAR;
				if(_radioButtonMaskSet.IsChecked.HasValue)
					if (_radioButtonMaskSet.IsChecked.Value)
						value = MASK_SET;
				return value;
			}
			set {
				// Any non-zero value counts as set. For example, 5 checks the set button, and 0
				// checks the clear button.
				bool tempValue = Convert.ToBoolean(value);
				if (tempValue)
					_radioButtonMaskSet.IsChecked = true;
				else
					_radioButtonMaskClear.IsChecked = true;
			}
		}

		#endregion


		#region INITIALIZATION

		/// <summary>
		/// Default constructor
		/// </summary>
		public ActionMaskControl() {
			InitializeComponent();
		}

		#endregion
	}
}
