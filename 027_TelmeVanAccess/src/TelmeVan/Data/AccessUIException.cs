//===========================================================================
// MODULE:  AccessUIException.cs
// NOTES: Base exception class User Interface class exceptions
//===========================================================================
using System;
using System.ComponentModel;

namespace TelmeVan.Data
{
	/// <summary>
	/// Serializable exception for User Interface Errors
	/// </summary>
	[Serializable]
	public class AccessUIException : TelmeVanException
	{
		/// <summary>
		/// Constructs a new exception with a default message.
		/// </summary>
		public AccessUIException()
			: base("User Interface Error") { }
		
		/// <summary>
		/// Constructs a new exception with given message.
		/// </summary>
		public AccessUIException(string message)
			: base(message) { }

		/// <summary>
		/// Constructs a new exception with a formatted message.
		/// </summary>
		public AccessUIException(string format, params object[] args)
			: base(format, args) { }

		#region Constructor with Exception
		/// <summary>
		/// Constructs a new exception with given message.
		/// </summary>		
		public AccessUIException([Localizable(false)] string message, Exception ex)
			: base(message, ex) { }

		/// <summary>
		/// Constructs a new exception with a formatted message.
		/// </summary>
		public AccessUIException(Exception innerException, string format, params object[] args)
			: base(innerException, format, args) { }
		#endregion

		#region Constructor for Serialization

		/// <summary>
		/// Constructs an AccessUIException with de-serialization data.
		/// </summary>
		protected AccessUIException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context) { }
		#endregion
	}
}
