using System.Xml.Serialization;

using Solrovia.GMS_API.Data.OperationResults;

namespace Solrovia.GMS_API.Web2GMS
{
	/// <summary>
	/// Represents a response from a WebToGMS request for a 
	/// site mode request operation.
	/// </summary>
	internal class Gms2WebResponse_SiteModeRequestCmd : Gms2WebResponse
	{
		private const int OPERATION_TIMEOUT = 5;

		/// <summary>
		/// Set only when GetOperationResult sees Success; Mode reads it, so call that method and
		/// check for Success first.
		/// </summary>
		private WEB_2_GMS_XSD.GmsToWebResponseSiteModeResult	m_OperationResult;
		private eSiteModeRequestResult	                        m_ResultCode;

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="operatorID">The id of processing web operator.</param> 
		/// <param name="timestamp">Time at which the operation was originated.</param> 
		public Gms2WebResponse_SiteModeRequestCmd( int operatorID, string timestamp)
			: base(operatorID, timestamp, OPERATION_TIMEOUT )
		{
		}
	    
		/// <summary>
		/// Returns the opreation result.
		/// </summary>
		/// <returns>An eSiteModeRequestResult value.</returns>
		public eSiteModeRequestResult GetOperationResult()
		{
			// Must run first: the checks below read m_XmlResultCode and m_Item, which this call
			// leaves in place.
			GetResult();

			// Any text other than these two leaves m_ResultCode as it was before this call.
			if( m_XmlResultCode == "Success" )
				m_ResultCode = eSiteModeRequestResult.SiteModeRequestResult_Success;
			else 
				if( m_XmlResultCode == "GeneralFailure" )
				m_ResultCode = eSiteModeRequestResult.SiteModeRequestResult_GeneralFailure;

			if( m_ResultCode == eSiteModeRequestResult.SiteModeRequestResult_Success )
			{
				// The cast is made only on Success, so m_Item must then hold a site mode result.
				m_OperationResult = (WEB_2_GMS_XSD.GmsToWebResponseSiteModeResult)m_Item;
			}

			return m_ResultCode;
		}

		/// <summary>
		/// Returns the operation result code.
		/// </summary>
		public eSiteModeRequestResult ResultCode
		{
			get{ return m_ResultCode; }
		}

		/// <summary>
		/// Returns the required mode of operation to be assumed.
		/// </summary>
		/// <returns>Site mode to be used.</returns>
		public string Mode{ get{ return m_OperationResult.Mode.ToString(); } }
	}
}
