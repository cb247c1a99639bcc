/*
 * Holds the state properties that the input and output decoders share, along with the status-word
 * layout they both decode; derived constructors fill the properties through the protected setters.
 */
using System;

namespace TelmeVan.APIClient.Status
{
	public abstract class ChangeOfStateStatusBase
	{
		public bool IsActive { get; protected set; }

		public bool IsInactive { get; protected set; }

		public bool IsOffline { get; protected set; }

		public bool IsDisconnected { get; protected set; }

		internal ChangeOfStateStatusBase()
		{
		}

		/// <summary>
		/// Values 0 to 7 are codes within the low three bits rather than bit flags, and from 0x0008
		/// upward each value is a single bit.
		/// </summary>
		[Flags]
		protected enum ChangeStatuses
		{
			Inactive = 0x0000,
			Active = 0x0001,
			GroundFault = 0x0002,
			Short = 0x0003,
			OpenCircuit = 0x0004,
			ForeignVoltage = 0x0005,
			NonSettlingError = 0x0006,
			SupervisoryFault = 0x0007,
			Offline = 0x0008,
			Mask = 0x0010,
			EntryExitDelay = 0x0020,
			EntryDelay = 0x0040,
			NotAttached = 0x0080
		}
	}
}
