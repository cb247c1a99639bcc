using System;

namespace TelmeVan.Data
{
	/// <summary>
	/// Thrown when a collection already holds as many children as its limit allows; the message
	/// tells the user which limit was met.
	/// </summary>
	[Serializable]
	public class AddChildLimitExceededException : TelmeVanException
	{
		public AddChildLimitExceededException(string message)
			: base(message) { }

		protected AddChildLimitExceededException(System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context) { }
	}
}
