using System;
using System.ComponentModel;

namespace TelmeVan.Licensing
{
	/// <summary>
	/// Custom exception class for use in licensing.  This class should
	/// not be used directly, but should be used as the basis to custom licensing exceptions.
	/// </summary>
	[Serializable]
	public class LicensingException : TelmeVanException
	{
		#region Constructors and Destructor
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingException() {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingException([Localizable(false)] string message) : base(message) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingException(string format, params object[] args) 
            : base(format, args) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingException([Localizable(false)] string message, Exception ex) : base(message, ex) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		public LicensingException(Exception innerException, [Localizable(false)] string format, params object[] args) 
			: base(innerException, format, args) {}
		
		/// <summary>
		/// Constructor
		/// </summary>
		protected LicensingException(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base(info, context) {}

		#endregion
	}
}
