using System;
using System.ComponentModel;

namespace TelmeVan.Licensing
{
	/// <summary>
	/// Custom exception class thrown if there are Data File access problems.
	/// </summary>
	[Serializable]
	public class LicensingDataFileAccessException : LicensingException
	{
		#region Constructors and Destructor
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingDataFileAccessException() {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingDataFileAccessException(string message) : base(message) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingDataFileAccessException([Localizable(false)] string format, params object[] args)
            : base(format, args) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingDataFileAccessException(string message, Exception ex) : base(message, ex) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingDataFileAccessException(Exception innerException, string format, params object[] args)
			: base(innerException, format, args) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected LicensingDataFileAccessException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base(info, context) {}

		#endregion
	}
}
