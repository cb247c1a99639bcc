/*
 * Reads one card template from the binary CardOpns.cfg on the active server's share, whose root
 * GMSMonitor supplies. The header is read first to get the record count, then the stream seeks
 * straight to the wanted record. FromBytes copies the raw bytes into the marshaled layout.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using Solrovia.GMS_API.AccessControl;

namespace Solrovia.GMS_API.GMS_Legacy
{
	public partial class CardTemplates
	{
		/// <summary>
		/// Reads record templateIndex of Customer\CardOpns.cfg on the GMS share: a ConfigHeader
		/// followed by CardTemplate records of the header's entry size.
		/// </summary>
		private static CardTemplate ReadCardOpnsFile(int templateIndex)
		{
			string path = GMSMonitor.GetInstance().ActiveServerSharePath + @"\Customer\CardOpns.cfg";
			using (FileStream fileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
			{
				BinaryReader reader = new BinaryReader(fileStream);
				ConfigHeader header = (ConfigHeader)FromBytes(reader.ReadBytes(Marshal.SizeOf(typeof(ConfigHeader))), new ConfigHeader());
				CardTemplate template = new CardTemplate();
				int size = Marshal.SizeOf(template);
				if (templateIndex < 0 || templateIndex >= header.NumberOfEntries)
					throw new ArgumentOutOfRangeException("templateIndex");
				// Record i starts after the header plus i records: with a 16-byte header and
				// 100-byte records, index 2 starts at byte 216. The long cast stops large indexes
				// from overflowing int.
				fileStream.Seek(Marshal.SizeOf(header) + (long)templateIndex * size, SeekOrigin.Begin);
				byte[] record = reader.ReadBytes(size);
				if (record.Length < size)
					throw new ApplicationException("CardOpns.cfg file corrupted");
				return (CardTemplate)FromBytes(record, template);
			}
		}

		private static object FromBytes(byte[] bytes, object target)
		{
			// Pinning keeps the array from moving while PtrToStructure reads through its address;
			// the finally block frees the handle even if marshaling throws.
			GCHandle handle = GCHandle.Alloc(bytes, GCHandleType.Pinned);
			try { Marshal.PtrToStructure(handle.AddrOfPinnedObject(), target); }
			finally { handle.Free(); }
			return target;
		}
	}
}
