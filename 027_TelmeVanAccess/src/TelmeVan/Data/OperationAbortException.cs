using System;

namespace TelmeVan.Data
{
	/// <summary>
	/// Stands for an operation given up after an error already reported to the user, so the
	/// exception handler tells of the abort instead of repeating the first error.
	/// </summary>
	[Serializable]
	public class OperationAbortException : TelmeVanException
	{
		public OperationAbortException()
			: base("The operation was aborted.") { }

		protected OperationAbortException(System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context) { }
	}
}
