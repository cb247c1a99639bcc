using System.Diagnostics;

namespace Solrovia.GMS_API.Utilities
{
	/// <summary>Trace of the database layer.</summary>
	public static class GmsAppDatabaseTrace
	{
		public static void trace(string message) { Trace.WriteLine("GMS DB: " + message); }
	}

	/// <summary>Trace of the business layer.</summary>
	public static class GmsAppBusinessLayerTrace
	{
		public static void trace(string message) { Trace.WriteLine("GMS BL: " + message); }
	}
}
