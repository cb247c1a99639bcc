using System;

using System.Windows.Forms;
using System.Web.Security;

using System.Collections;

using TelmeVan.Common.Security;

namespace TelmeVan.Access.Common
{
	/// <summary>
	/// Members the host application exposes to client components for the logged-in user, image
	/// lists, forms and demo state.
	/// </summary>
	public interface IAccessMethods
	{
        /// <summary>
        /// Returns the RolePrincipal for the Logged In user
        /// </summary>
        RolePrincipal CurrentlyLoggedInUserPrincipal { get; set; }

        /// <summary>
        /// Returns the IDIdentity for the Logged In user of IDC*A
        /// </summary>
        IDIdentity CurrentlyLoggedInUserIdentity { get; set; }
        
        /// <summary>
		///  This method returns the large ImageList that contains the ImageDictionary Images. 
		/// </summary>
		ImageList LargeImageList(); 

		/// <summary>
		///  This method returns the small ImageList that contains the ImageDictionary Images.
		/// </summary>
		ImageList SmallImageList(); 

		/// <summary>
		///  This method refreshes the Large and Small Image Lists with 
		///		the latest full and icon images respectively.
		/// </summary>
		void RefreshImageLists(); 

		/// <summary>
		/// Returns an IAsi object for the work station. 
		/// </summary>
		IAsi GetASI(); 

		IntPtr OpenCardholderInRunner(int screenDesignId, long cardholderId); 

		Boolean IsInDemo(); 

		/// <summary>
		/// Returns whether a form of the given type is open; the matching instances are handed back
		/// in the out list.
		/// </summary>
		Boolean IsFormTypeOpen(Type formType, out ArrayList formInstance); 
	}
}
