/*
 * Exception for errors raised while creating data. It derives from IDDataException, so a handler
 * for that type also catches it. Every constructor only forwards its arguments to the matching
 * base constructor. The parameterless one supplies the fixed message "Create Data Error".
 */
using System;
using System.Runtime.Serialization;

using System.ComponentModel;
namespace TelmeVan.Data
{
	[Serializable]
	public class CreateDataException : IDDataException
	{
		public CreateDataException()
			: base("Create Data Error")
		{
		}

		public CreateDataException(string message)
			: base(message)
		{
		}

		public CreateDataException(string format, params object[] args)
			: base(format, args)
		{
		}

		public CreateDataException(
			[Localizable(false)] string message, Exception ex)
			: base(message, ex)
		{
		}

		public CreateDataException(Exception innerException, string format, params object[] args)
			: base(innerException, format, args)
		{
		}

		/// <summary>
		/// Deserialization constructor, which lets the [Serializable] exception be rebuilt from a
		/// serialized stream.
		/// </summary>
		protected CreateDataException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
