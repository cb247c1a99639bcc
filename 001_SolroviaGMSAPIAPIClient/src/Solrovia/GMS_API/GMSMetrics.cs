/*
 * Static pass-throughs that read or write a named metric value for an ID through the GMS_Gate
 * instance.
 */
using Solrovia.GMS_API.Web2GMS;


namespace Solrovia.GMS_API
{
	public class GMSMetrics
	{
		public static string GetMetrics(string name, string ID)
		{
			return GMS_Gate.GetInstance().GetMetrics(name, ID);
		}

		public static bool SetMetrics(string name, string ID, string value)
		{
			return GMS_Gate.GetInstance().SetMetrics(name, ID, value);
		}
	}
}
