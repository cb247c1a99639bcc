using System;
using System.IO;
using System.Runtime.InteropServices;
using Solrovia.GMS_API;
using Solrovia.GMS_API.Data;

namespace Solrovia.GMS_API.Tests
{
	/// <summary>
	/// What the host program hands in: the active GMS server is the stand-in on 127.0.0.1, its share
	/// a temporary folder. Set up once, as GMS_Gate reads the API port once.
	/// </summary>
	public sealed class GmsShare : IGmsEnvironmentInfoProvider
	{
		public static readonly GmsShare Instance = new GmsShare();

		public readonly string Root = Path.Combine(Path.GetTempPath(), "gms-share-" + Guid.NewGuid().ToString("N"));
		public readonly GmsServer.GmsServer Server = new GmsServer.GmsServer(0);

		private GmsShare()
		{
			Directory.CreateDirectory(Path.Combine(Root, "Customer", "Updatable"));
			Directory.CreateDirectory(Path.Combine(Root, "Customer", "CardAcc", "CDFs"));
			Server.AddOperator("alice", "secret", 2);
			Server.Start();
			File.WriteAllText(Path.Combine(Root, "Customer", "Updatable", "GMS32_common.ini"),
				"[SYSTEM PARAMETERS]\nGMS API Port=" + Server.Port + "\n");
			API_AppServices.SetGmsEnvironmentInfoProvider(this);
		}

		public GMS_DB_ServerAndDatabaseNames GetServerAndDatabaseNames() { return new GMS_DB_ServerAndDatabaseNames("127.0.0.1", "GMS"); }
		public string GetActivationUrlOfActiveGmsServer() { return "127.0.0.1"; }
		public string GetGmsFolderName() { return Root; }

		public string PathOf(params string[] parts)
		{
			string[] all = new string[parts.Length + 1];
			all[0] = Root;
			parts.CopyTo(all, 1);
			return Path.Combine(all);
		}

		/// <summary>The bytes of a packed structure, as the GMS server writes its files.</summary>
		public static byte[] Bytes(object structure)
		{
			byte[] bytes = new byte[Marshal.SizeOf(structure)];
			GCHandle handle = GCHandle.Alloc(bytes, GCHandleType.Pinned);
			try { Marshal.StructureToPtr(structure, handle.AddrOfPinnedObject(), false); }
			finally { handle.Free(); }
			return bytes;
		}
	}
}
