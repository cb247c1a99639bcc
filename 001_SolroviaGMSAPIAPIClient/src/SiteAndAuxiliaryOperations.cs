/*
 * Gives one operator's client access to site-mode, key-holder, staff and controller-command
 * operations by forwarding to SiteOperationsManager. The read calls GetSiteMode, GetKeyHolderInfo
 * and GetStaffInfo forward directly, with no license or privilege check. Each method that changes
 * data or runs a command first calls License.CheckGmsLicence and throws unless it returns Valid.
 * It then checks the matching privilege and, if that is missing, returns a refusal value instead
 * of calling the manager. The SourceOfAction given at construction is passed to each manager call
 * that takes one.
 */
using System;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;

namespace Solrovia.GMS_API.APIClient
{
	public class SiteAndAuxiliaryOperations
	{
		private SourceOfAction							m_sourceOfAction;
		/// <summary>
		/// Read on every privileged call rather than once at construction.
		/// </summary>
		private Solrovia.GMS_API.Operators.GMSOperatorPrivileges			m_operatorPrivs;

		internal SiteAndAuxiliaryOperations ( Solrovia.GMS_API.Operators.GMSOperatorPrivileges operatorPrivs, SourceOfAction sourceOfAction )
		{
			m_operatorPrivs		= operatorPrivs;
			m_sourceOfAction	= sourceOfAction;
		}

		public string GetSiteMode ( Data.SiteRef siteRef )
		{
			return SiteOperationsManager.GetSiteMode ( siteRef );
		}

		public 
		KeyHolderInfo	GetKeyHolderInfo		( KeyHolderUniqueID	keyholderId	)
		{
			KeyHolderInfo		keyholderInfo	= SiteOperationsManager.GetKeyHolderInfo ( keyholderId );
			return keyholderInfo;
		}

		public
		eKeyHolderOperationResult
						ModifyKeyHolder			( KeyHolderInfo		newInfo	)
		{
			// The license is rechecked on each call. An Expired license, which the
			// APIClientContext constructor accepts, therefore makes this and every other mutating
			// method throw. Each call also reads the license file again unless the caller's
			// signature check succeeds.
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			// A missing privilege is reported through the result enum, not as an exception.
			if ( !m_operatorPrivs.CanEditSiteContacts () )
			{
				return eKeyHolderOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			return SiteOperationsManager.ModifyKeyHolderInfo ( newInfo, m_sourceOfAction );
		}

		public
		eKeyHolderOperationResult
						DeleteKeyHolder			( KeyHolderUniqueID	KeyHolderId	)
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			if ( !m_operatorPrivs.CanEditSiteContacts () )
			{
				return eKeyHolderOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			return SiteOperationsManager.DeleteKeyHolder ( KeyHolderId, m_sourceOfAction );

		}

		/// <summary>
		/// Lets a caller test the site-contact privilege in advance; unlike ModifyKeyHolder, it
		/// does not check the license.
		/// </summary>
		public 
		eKeyHolderOperationResult
						CanEditSiteContacts		(  )
		{
			if ( !m_operatorPrivs.CanEditSiteContacts () )
			{
				return eKeyHolderOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			return eKeyHolderOperationResult.GMS_RESULT__SUCCESS;
		}


		public
		StaffInfo		GetStaffInfo					(  ushort	staffID	)
		{
			// Unlike the key-holder read, the staff lookup also passes the SourceOfAction.
			StaffInfo		staffInfo	= SiteOperationsManager.GetStaffInfo ( staffID, m_sourceOfAction );
			return staffInfo;
		}

		public
		eStaffOperationResult
						ModifyStaffMember				(  StaffInfo newInfo	)
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			if ( !m_operatorPrivs.CanEditStaff () )
			{
				return eStaffOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}
			return SiteOperationsManager.ModifyStaffMember ( newInfo, m_sourceOfAction );
		}

		public
		ushort			AddStaffMember				( StaffInfo	Info		)
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			// Without the staff privilege the method returns 0 in place of a staff ID.
			if ( !m_operatorPrivs.CanEditStaff () )
			{
				return 0;
			}
			return SiteOperationsManager.AddStaffMember ( Info, m_sourceOfAction );
		}

		public 
		eStaffOperationResult				
						DeleteStaffMember		( ushort staffID, bool bDeleteWhereUsed )
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			if ( !m_operatorPrivs.CanEditStaff () )
			{
				return eStaffOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}
			return SiteOperationsManager.DeleteStaffMember ( staffID, bDeleteWhereUsed, m_sourceOfAction );
		}

		public
		StaffUsedIn		StaffMemberUsed			( ushort staffID )
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			// A caller without the staff privilege gets null, so the result must be null-checked.
			if ( !m_operatorPrivs.CanEditStaff () )
			{
				return null;
			}

			return SiteOperationsManager.StaffMemberUsed ( staffID );
		}

		public 
		eStaffOperationResult
						CanEditStaff			(  )
		{
			if ( !m_operatorPrivs.CanEditStaff () )
			{
				return eStaffOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			return eStaffOperationResult.GMS_RESULT__SUCCESS;
		}

		public
		eCommonOperationResult			ExecSitemapCmdShortcut				( SiteRef	site, string shortcutName )
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			if ( ! m_operatorPrivs.CanExecControllerCommands () )
			{
				return eCommonOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			// The manager's bool result is mapped to SUCCESS or FAILURE; this method,
			// NoActionEvent and RunSystemTask all require CanExecControllerCommands.
			return SiteOperationsManager.ExecSitemapCmdShortcut ( site, shortcutName, m_sourceOfAction ) ?
				eCommonOperationResult.GMS_RESULT__SUCCESS : eCommonOperationResult.GMS_RESULT__FAILURE;
		}

		public
		eCommonOperationResult			NoActionEvent						(  uint		eventNo )
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			if ( !m_operatorPrivs.CanExecControllerCommands () )
			{
				return eCommonOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			return SiteOperationsManager.NoActionEvent ( eventNo, m_sourceOfAction ) ?
				eCommonOperationResult.GMS_RESULT__SUCCESS : eCommonOperationResult.GMS_RESULT__FAILURE;
		}

		public
		eCommonOperationResult			RunSystemTask				(  string	taskName )
		{
			if( License.CheckGmsLicence () != License.tGmsLicenseValidity.GmsLicenseValid )
				throw new Exception("APIClientContext: expired or invalid GMS license");

			if ( !m_operatorPrivs.CanExecControllerCommands () )
			{
				return eCommonOperationResult.GMS_RESULT__PERMISSION_DENIED;
			}

			return SiteOperationsManager.ExecSystemTask ( taskName, m_sourceOfAction ) ?
				eCommonOperationResult.GMS_RESULT__SUCCESS : eCommonOperationResult.GMS_RESULT__FAILURE;
		}

	}
}
