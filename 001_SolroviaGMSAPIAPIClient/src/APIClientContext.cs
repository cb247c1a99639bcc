/*
 * Builds the per-client entry point to the API for one logged-in operator. The constructor rejects
 * a logged-out operator or an invalid license, then creates the access-card, access-item,
 * named-ID, RTU and site helpers once and exposes them through read-only properties. A single
 * SourceOfAction, built from the client name, operator ID and workstation ID, goes to every helper
 * that takes one, so actions through any of them share that source. Search objects are not kept;
 * each Init*Search call wraps the criteria it is given in a new object.
 */
using System;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.APIClient.AccessControl;

namespace Solrovia.GMS_API.APIClient
{
	public class APIClientContext 
	{
		readonly GMSOperator		m_operator = null;

		public APIClientContext ( GMSOperator gmsOperator, string	clientName )
		{
			if ( !gmsOperator.IsLoggedIn )
			{
				throw new Exception ( "APIClientContext: Operator must be logged in" );
			}
			// An expired license only writes a trace line and the context is still built. The
			// mutating methods of SiteAndAuxiliaryOperations recheck the license and throw on
			// anything but Valid.
			m_bGmsLicenseStatus = License.CheckGmsLicence();
			if ( m_bGmsLicenseStatus == License.tGmsLicenseValidity.GmsLicenseInvalid )
			{
				System.Diagnostics.Trace.WriteLine("APIClientContext: invalid GMS license");
				throw new Exception("APIClientContext: invalid GMS license");
			}
			if ( m_bGmsLicenseStatus == License.tGmsLicenseValidity.GmsLicenseExpired )
			{
				System.Diagnostics.Trace.WriteLine("APIClientContext: expired GMS license");
			}
			m_operator	= gmsOperator;

			SourceOfAction	sourceOfAction	= new SourceOfAction ( clientName, m_operator.ID, m_operator.WS_Id.ToString () );

			// AccessCards and ReadersFloorsAccessLevelItems each get the result of their own
			// Clone() call, while SiteAndAuxiliaryOperations below is given OperatorPrivileges
			// itself.
			m_accessCards	= new AccessControl.AccessCards ( (GMSOperatorPrivileges) m_operator.OperatorPrivileges.Clone (), sourceOfAction );
			m_accessItems	= new AccessControl.ReadersFloorsAccessLevelItems ( (GMSOperatorPrivileges) m_operator.OperatorPrivileges.Clone (), sourceOfAction );
			m_namedIDs		= new NamedIDs ();
			m_rtu			= new RTU ( m_operator, sourceOfAction );
			m_siteAndAux	= new SiteAndAuxiliaryOperations ( m_operator.OperatorPrivileges, sourceOfAction );
		}

		public GMSOperator Operator
		{
			get
			{
				return m_operator;
			}
		}

		readonly AccessCards	m_accessCards;
		public AccessCards		AccessCards
		{
			get
			{
				return m_accessCards;
			}
		}

		readonly ReadersFloorsAccessLevelItems	m_accessItems;
		public ReadersFloorsAccessLevelItems	AccessItems
		{
			get
			{
				return m_accessItems;
			}
		}

		private License.tGmsLicenseValidity							m_bGmsLicenseStatus;
		private NamedIDs											m_namedIDs;
		private RTU													m_rtu;
		private SiteAndAuxiliaryOperations							m_siteAndAux;

		public NamedIDs 										NamedIDs		{ get { return m_namedIDs; } }
		public RTU 												RTU				{ get { return m_rtu; } }
		public SiteAndAuxiliaryOperations 						SITE_operations	{ get { return m_siteAndAux; } }

		/// <summary>
		/// The CardsSearch constructor is internal, so code outside this assembly gets one here;
		/// that constructor may blank name fields of the criteria passed in.
		/// </summary>
		public CardsSearch InitCardSearch ( Solrovia.GMS_API.Data.CardSearch.CardSearchCriteria criteria )
		{
			return new CardsSearch ( criteria );
		}

		public Site.KeyHolderSearch InitKeyHolderSearch ( Solrovia.GMS_API.Data.KeyHolderSearch.KeyHolderSearchCriteria criteria )
		{
			return new Site.KeyHolderSearch ( criteria );
		}

		public Site.StaffSearch InitStaffSearch ( Solrovia.GMS_API.Data.StaffSearchCriteria criteria )
		{
			return new Site.StaffSearch ( criteria );
		}
	}
}
