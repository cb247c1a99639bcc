/*
 * Parses a raw memory-read reply buffer into a block type, base address, record size and a
 * 256-character ASCII string. Any parse error is written to trace and then rethrown to the caller.
 */
using System;
using System.ComponentModel;
using System.Text;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
	[Serializable]
	public class SCPReplyMemoryRead
	{
		private MemoryBlockType _blockType;

		private int _baseAddress;

		private short _dataRecordSize;

		private string _rawDataString;

		public MemoryBlockType BlockType
		{
			get
			{
				return _blockType;
			}
			set
			{
				_blockType = value;
			}
		}

		public int BaseAddress
		{
			get
			{
				return _baseAddress;
			}
			set
			{
				_baseAddress = value;
			}
		}

		public short DataRecordSize
		{
			get
			{
				return _dataRecordSize;
			}
			set
			{
				_dataRecordSize = value;
			}
		}

		public string RawDataString
		{
			get
			{
				return _rawDataString;
			}
			set
			{
				_rawDataString = value;
			}
		}

		/// <summary>
		/// The 272-byte buffer of zeros is longer than the 266 bytes the parser reads, so the
		/// parameterless constructor does not throw.
		/// </summary>
		public SCPReplyMemoryRead()
			: this(new byte[272])
		{
		}

		[Localizable(false)]
		public SCPReplyMemoryRead(byte[] baRawData)
		{
			try
			{
				ASCIIEncoding aSCIIEncoding = new ASCIIEncoding();
				// Layout read in the machine's byte order: Int16 at offset 0, Int32 at 4, Int16 at
				// 8, text in bytes 10 to 265, with bytes 2 and 3 skipped. A null buffer or one
				// shorter than 266 bytes throws.
				BlockType = (MemoryBlockType)BitConverter.ToInt16(baRawData, 0);
				BaseAddress = BitConverter.ToInt32(baRawData, 4);
				DataRecordSize = BitConverter.ToInt16(baRawData, 8);
				RawDataString = aSCIIEncoding.GetString(baRawData, 10, 256);
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				// A bare throw keeps the original stack trace.
				throw;
			}
		}
	}
}
