/*
 * Exception for errors raised while deleting data, caught by any handler for IDDataException. Each
 * constructor passes its arguments unchanged to the base class. The parameterless form uses the
 * message "Delete Data Error".
 */
using System;
using System.Runtime.Serialization;

using System.ComponentModel;
namespace TelmeVan.Data
{
	[Serializable]
	public class DeleteDataException : IDDataException
	{
		public DeleteDataException()
			: base("Delete Data Error")
		{
		}

		public DeleteDataException(string message)
			: base(message)
		{
		}

		public DeleteDataException(
			[Localizable(false)] string format, params object[] args)
			: base(format, args)
		{
		}

		public DeleteDataException(
			[Localizable(false)] string message, Exception ex)
			: base(message, ex)
		{
		}

		public DeleteDataException(Exception innerException, string format, params object[] args)
			: base(innerException, format, args)
		{
		}

		/// <summary>
		/// Needed so the [Serializable] exception can be deserialized.
		/// </summary>
		protected DeleteDataException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
