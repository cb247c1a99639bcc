//===========================================================================
// MODULE:  AccessAddChildException.cs
// NOTES: Base exception class for Add Child Node class exceptions
//===========================================================================
using System;

namespace TelmeVan.Data
{
	/// <summary>
	/// Serializable exception for Add Child Exception Errors
	/// </summary>
	[Serializable]
	public class AccessAddChildException : IDDataException
	{
		/// <summary>
		/// Constructs a new exception with a default message.
		/// </summary>
		public AccessAddChildException()
			: base("Add Child Node Error") { }
		
		/// <summary>
		/// Constructs a new exception with given message.
		/// </summary>
		public AccessAddChildException(string message)
			: base(message) { }

		/// <summary>
		/// Constructs a new exception with a formatted message.
		/// </summary>
		public AccessAddChildException(string format, params object[] args)
			: base(format, args) { }

		#region Constructor with Exception
		/// <summary>
		/// Constructs a new exception with given message.
		/// </summary>
		public AccessAddChildException(string message, Exception ex)
			: base(message, ex) { }

		/// <summary>
		/// Constructs a new exception with a formatted message.
		/// </summary>
		public AccessAddChildException(Exception innerException, string format, params object[] args)
			: base(innerException, format, args) { }
		#endregion

		#region Constructor for Serialization

		/// <summary>
		/// Constructs an AccessAddChildException with de-serialization data.
		/// </summary>
		protected AccessAddChildException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context) { }
		#endregion
	}
}
