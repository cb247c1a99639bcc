/*
 * WPF wrapper around a hosted Windows Forms NumericUpDown that exposes its number as a bindable
 * decimal Value. Changes flow both ways: setting Value pushes into the inner control, and the
 * inner control's ValueChanged event writes back into Value.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using FormsNumericUpDown = System.Windows.Forms.NumericUpDown;

namespace TorviTra.UI.WpfControls
{
	public partial class NumericUpDown : UserControl
	{
		/// <summary>
		/// Value Dependency Property
		/// </summary>
		public static readonly DependencyProperty ValueProperty =
			DependencyProperty.Register
				(
					"Value",
					typeof(decimal),
					typeof(NumericUpDown),
					new UIPropertyMetadata
					(
						decimal.Zero,
						new PropertyChangedCallback(SelectedDateChanged)
					)
				);

		/// <summary>
		/// Gets or sets the Value.
		/// </summary>
		public decimal Value
		{
			get { return (decimal)GetValue(ValueProperty); }
			set { SetValue(ValueProperty, value); }
		}

		public NumericUpDown()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Handles changes to the Value property.
		/// </summary>
		private static void SelectedDateChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			var ctrl = (NumericUpDown)d;
			var dateTime = (decimal)e.NewValue;

			// The equality check stops the two change handlers from echoing each other in a loop.
			if (!ctrl.NumericPreRecordTime.Value.Equals(dateTime))
			{
				// The Windows Forms control throws if this value lies outside its Minimum–Maximum
				// range.
				ctrl.NumericPreRecordTime.Value = dateTime;
			}
		}

		private void NumericPreRecordTime_ValueChanged(object sender, EventArgs e)
		{
			// Events from anything other than the Windows Forms control are ignored.
			var ctrl = sender as FormsNumericUpDown;

			if (ctrl == null)
				return;

			if (!Value.Equals(ctrl.Value))
			{
				Value = ctrl.Value;
			}
		}
	}
}
