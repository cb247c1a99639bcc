using System;

namespace TelmeVan.Licensing
{
	/// <summary>
	/// Custom exception class thrown if the license is not allowing
	/// adding any more items.
	/// </summary>
	[Serializable]
	public class LicenseLimitExceededException : LicenseFileException
	{
		#region Default Constructors
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseLimitExceededException() {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseLimitExceededException(string message): base(message) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseLimitExceededException(string message, Exception inner): base(message, inner) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected LicenseLimitExceededException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base(info, context) {}
		
		#endregion

	}
}
