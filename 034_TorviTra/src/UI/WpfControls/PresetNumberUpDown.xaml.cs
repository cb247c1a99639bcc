/*
 * WPF wrapper around a hosted Windows Forms NumericUpDown used for preset numbers, with a bindable
 * decimal Value and a Visible flag. Value is synced both ways between the dependency property and
 * the inner control. Visible hides the control by setting the host's width to zero and restores it
 * to a fixed width.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using FormsNumericUpDown = System.Windows.Forms.NumericUpDown;

namespace TorviTra.UI.WpfControls
{
	public partial class PresetNumberUpDown : UserControl
	{
		/// <summary>
		/// Width given back to the host when Visible turns true from a zero width.
		/// </summary>
		private const double DefaultWidth = 60;

		/// <summary>
		/// Value Dependency Property
		/// </summary>
		public static readonly DependencyProperty ValueProperty =
			DependencyProperty.Register
				(
					"Value",
					typeof(decimal),
					typeof(PresetNumberUpDown),
					new UIPropertyMetadata
					(
						decimal.Zero,
						new PropertyChangedCallback(SelectedValueChanged)
					)
				);

		/// <summary>
		/// Hiding changes the host's width rather than WPF Visibility; see VisibleChanged.
		/// </summary>
		public static readonly DependencyProperty VisibleProperty =
			DependencyProperty.Register
				(
					"Visible",
					typeof(bool),
					typeof(PresetNumberUpDown),
					new UIPropertyMetadata
					(
						true,
						new PropertyChangedCallback(VisibleChanged)
					)
				);

		/// <summary>
		/// Gets or sets the Selected Value.
		/// </summary>
		public decimal Value
		{
			get { return (decimal) GetValue(ValueProperty); }
			set { SetValue(ValueProperty, value); }
		}

		/// <summary>
		/// Gets or sets the Is Visible Property.
		/// </summary>
		public bool Visible
		{
			get { return (bool) GetValue(VisibleProperty); }
			set { SetValue(VisibleProperty, value); }
		}

		public PresetNumberUpDown()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Handles changes to the Value property.
		/// </summary>
		private static void SelectedValueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			var ctrl = (PresetNumberUpDown) d;
			var dateTime = (decimal) e.NewValue;

			// Skips the assignment when the value already matches, so the inner control's change
			// event does not echo back.
			if (!ctrl.PresetNumber.Value.Equals(dateTime))
			{
				ctrl.PresetNumber.Value = dateTime;
			}
		}


		/// <summary>
		/// Handles changes to the Visible property.
		/// </summary>
		private static void VisibleChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			var ctrl = (PresetNumberUpDown)d;
			var isVisible = (bool)e.NewValue;

			// Width changes only from 0 to 60 on show or from positive to 0 on hide. A width that
			// is neither zero nor positive, such as an unset NaN, is left unchanged.
			if (ctrl.Wfh.Width == 0 & isVisible)
			{
				ctrl.Wfh.Width = DefaultWidth;
			}
			else if (ctrl.Wfh.Width > 0 & !isVisible)
			{
				ctrl.Wfh.Width = 0;
			}
		}

		private void PresetNumber_ValueChanged(object sender, EventArgs e)
		{
			var ctrl = sender as FormsNumericUpDown;

			if (ctrl == null)
				return;

			// Same echo guard in the other direction: Value is written only when it differs.
			if (!Value.Equals(ctrl.Value))
			{
				Value = ctrl.Value;
			}
		}
	}
}
