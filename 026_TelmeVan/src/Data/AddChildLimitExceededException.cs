using System;

namespace TelmeVan.Data
{
	/// <summary>
	/// Raised when a collection refuses a new child because it holds as many as its limit allows;
	/// the message says which limit.
	/// </summary>
	[Serializable]
	public class AddChildLimitExceededException : IDDataException
	{
		public AddChildLimitExceededException(string message)
			: base(message)
		{
		}
	}
}
