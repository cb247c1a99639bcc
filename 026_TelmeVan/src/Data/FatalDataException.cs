/*
 * Exception for data errors treated as fatal, derived from IDDataException. Each constructor only
 * forwards to the matching base constructor. The parameterless form uses the message "Fatal Data
 * Error".
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.Data
{
	[Serializable]
	public class FatalDataException : IDDataException
	{
		public FatalDataException()
			: base("Fatal Data Error")
		{
		}

		public FatalDataException(string message)
			: base(message)
		{
		}

		public FatalDataException(string format, params object[] args)
			: base(format, args)
		{
		}

		public FatalDataException(string message, Exception ex)
			: base(message, ex)
		{
		}

		public FatalDataException(Exception innerException, string format, params object[] args)
			: base(innerException, format, args)
		{
		}

		/// <summary>
		/// Deserialization constructor for the [Serializable] type.
		/// </summary>
		protected FatalDataException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
