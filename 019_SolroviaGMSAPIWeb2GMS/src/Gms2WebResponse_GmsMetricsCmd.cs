using System.Xml.Serialization;


using Solrovia.GMS_API.Data.OperationResults;

namespace Solrovia.GMS_API.Web2GMS
{
	/// <summary>
	/// Represents a response from a WebToGMS request for a 
	/// Gms metrics operation.
	/// </summary>
	internal class Gms2WebResponse_GmsMetricsCmd : Gms2WebResponse
	{
		/// <summary>
		/// Passed to the base together with -1 as the operator ID, as this command takes none.
		/// </summary>
		private const int operationTimeout = 10;

		private WEB_2_GMS_XSD.GmsToWebResponseGmsMetricsResult m_operationResult;
		private eGmsMetricsRequestResult   m_ResultCode;

		/// <summary>
		/// Represents a WebToGMS metrics response.
		/// </summary>
		/// <param name="timestamp">Time at which the operation was originated.</param> 
		public Gms2WebResponse_GmsMetricsCmd( string timestamp )
			: base(-1, timestamp, operationTimeout )
		{
		}
		
		/// <summary>
		/// Returns the operation result.
		/// </summary>
		/// <returns>An eGmsMetricsRequestResult value.</returns>
		public eGmsMetricsRequestResult GetOperationResult()
		{
			// Must run first: the checks below read m_XmlResultCode and m_Item, which this call
			// leaves in place.
			GetResult();

			// "Unknown" maps to a code of its own here; any other text keeps the earlier code.
			if( m_XmlResultCode == "Success" )
				m_ResultCode = eGmsMetricsRequestResult.GmsMetricsRequestResult_Success;
			else 
				if( m_XmlResultCode == "Unknown" )
				m_ResultCode = eGmsMetricsRequestResult.GmsMetricsRequestResult_Unknown;
			else 
				if( m_XmlResultCode == "GeneralFailure" )
				m_ResultCode = eGmsMetricsRequestResult.GmsMetricsRequestResult_GeneralFailure;

			if( m_ResultCode == eGmsMetricsRequestResult.GmsMetricsRequestResult_Success )
			{
				m_operationResult = (WEB_2_GMS_XSD.GmsToWebResponseGmsMetricsResult)m_Item;
			}

			return m_ResultCode;
		}

		/// <summary>
		/// Returns the operation result code.
		/// </summary>
		public eGmsMetricsRequestResult ResultCode
		{
			get{ return m_ResultCode; }
		}

		/// <summary>
		/// Returns the Gms metrics log.
		/// </summary>
		public string Value
		{
			// Valid only after GetOperationResult has returned Success; until then
			// m_operationResult is unset.
			get{ return m_operationResult.Value; }
		}
	}
}
