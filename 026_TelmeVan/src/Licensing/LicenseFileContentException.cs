using System;

namespace TelmeVan.Licensing
{
	/// <summary>
	/// Custom exception class for use when the license file 
	/// is not correct for the intended use or is corrupt.
	/// </summary>
	[Serializable]
	public class LicenseFileContentException : LicenseFileException
	{
		#region Default Constructors
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFileContentException() {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFileContentException(string message): base(message) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicenseFileContentException(string message, Exception inner): base(message, inner) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected LicenseFileContentException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base(info, context) {}
		
		#endregion

	}
}
