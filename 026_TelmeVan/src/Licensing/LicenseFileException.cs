using System;

namespace TelmeVan.Licensing
{
	/// <summary>
	/// Custom exception class for licensing use.  This class should not be instantiated as-is, but lays
	/// the basic foundation for derived classes to use.
	/// </summary>
	[Serializable]
	public class LicenseFileException : Exception
	{
		#region Default Constructors
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFileException() {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFileException(string message): base(message) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFileException(string message, Exception inner): base(message, inner) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected LicenseFileException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base(info, context) {}
		
		#endregion

	}
}
