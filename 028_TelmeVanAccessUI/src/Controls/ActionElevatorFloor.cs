/*
 * Maps a four-way radio choice to a numeric command code and back; the turn-on option starts
 * checked.
 */
using System;
using System.Windows.Forms;


namespace TelmeVan.AccessUI.Controls
{
	public partial class ActionElevatorFloor : ActionControlBase
	{
		public const Int16 COMMAND_RTN = 4;
		public const Int16 COMMAND_PULSE = 3;
		public const Int16 COMMAND_ON = 2;
		public const Int16 COMMAND_OFF = 1;

		public ActionElevatorFloor()
		{
			InitializeComponent();
		}

		public Int16 Command
		{
			get
			{
				if (_radioTurnOff.Checked) return COMMAND_OFF;
				if (_radioTurnOn.Checked) return COMMAND_ON;
				if (_radioPulse.Checked) return COMMAND_PULSE;
				return COMMAND_RTN;
			}
			// Any value other than 1, 2 or 3, such as 0 or 99, checks return-to-normal, so the
			// getter then reads back 4.
			set
			{
				if (value == COMMAND_OFF)
				{
					_radioTurnOff.Checked = true;
				}
				else if (value == COMMAND_ON)
				{
					_radioTurnOn.Checked = true;
				}
				else if (value == COMMAND_PULSE)
				{
					_radioPulse.Checked = true;
				}
				else
				{
					_radioReturnToNormal.Checked = true;
				}
			}
		}
	}
}
