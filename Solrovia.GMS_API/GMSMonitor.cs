using System;
using Solrovia.GMS_API.Data;

namespace Solrovia.GMS_API
{
	/// <summary>
	/// Knows which GMS server is active: its host name, its share folder and its database. It asks
	/// the IGmsEnvironmentInfoProvider that the host program hands to
	/// API_AppServices.SetGmsEnvironmentInfoProvider; until one is set no server is known.
	/// </summary>
	public class GMSMonitor
	{
		private static readonly object s_lock = new object();
		private static GMSMonitor s_instance;
		private static IGmsEnvironmentInfoProvider s_provider;

		public static GMSMonitor GetInstance()
		{
			lock (s_lock)
			{
				if (s_instance == null)
				{
					s_instance = new GMSMonitor();
					s_instance.Refresh();
				}
				return s_instance;
			}
		}

		public static void Release()
		{
			lock (s_lock) s_instance = null;
		}

		public static void SetGmsEnvironmentInfoProvider(IGmsEnvironmentInfoProvider provider)
		{
			lock (s_lock)
			{
				s_provider = provider;
				if (s_instance != null) s_instance.Refresh();
			}
		}

		/// <summary>Host name of the active server; null while none is known.</summary>
		public string ActiveServerHostName { get; private set; }

		/// <summary>Root of the active server's GMS share (e.g. \\server\GMS).</summary>
		public string ActiveServerSharePath { get; private set; }

		public GMS_DB_ServerAndDatabaseNames ServerAndDatabaseNames { get; private set; }

		/// <summary>Asks the provider again; false when no active server is known.</summary>
		public bool Refresh()
		{
			IGmsEnvironmentInfoProvider provider = s_provider;
			if (provider == null)
			{
				ActiveServerHostName = null;
				return false;
			}
			string url = provider.GetActivationUrlOfActiveGmsServer();
			Uri uri;
			ActiveServerHostName = Uri.TryCreate(url, UriKind.Absolute, out uri) && uri.Host != "" ? uri.Host : url;
			ActiveServerSharePath = provider.GetGmsFolderName();
			ServerAndDatabaseNames = provider.GetServerAndDatabaseNames();
			return !string.IsNullOrEmpty(ActiveServerHostName);
		}
	}
}
