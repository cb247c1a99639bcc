using System;

namespace TelmeVan.Licensing
{
	/// <summary>
	/// Custom exception class for use when the license file 
	/// can't be located.
	/// </summary>
	[Serializable]
	public class LicenseFilePathException : LicenseFileException
	{
		#region Default Constructors
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFilePathException() {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFilePathException(string message): base(message) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFilePathException(string message, Exception inner): base(message, inner) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected LicenseFilePathException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base(info, context) {}
		
		#endregion

	}
}
