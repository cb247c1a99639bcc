/*
 * Carries the new and old ServicesState of a services state change to event handlers; both are
 * fixed at construction and exposed read-only. The constructor takes the new state first, then the
 * old one.
 */
using System;


namespace TelmeVan.Services
{
	/// <summary>
	/// Summary description for ServicesStateChangedEventArgs.
	/// </summary>
	[Serializable]
	public class ServicesStateChangedEventArgs : System.EventArgs
	{
		#region Data

		private ServicesState _newState;

		private ServicesState _oldState;

		#endregion

		#region Ctors

		public ServicesStateChangedEventArgs( ServicesState newState, ServicesState oldState )
		{
			_newState = newState;
			_oldState = oldState;
		}

		#endregion

		#region Properties

		public ServicesState NewState
		{
			get{ return _newState; }
        }

		public ServicesState OldState
		{
			get{ return _oldState; }
		}

		#endregion
    }
}
