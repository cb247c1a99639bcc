/*
 * Fetches one operator record from Operator.cfg on the active share. GetOperatorInfo checks that
 * the file holds a header plus at least one record, then seeks to the requested record. It reads
 * the record with the native ReadFile on the stream's handle through Read and marshals the bytes
 * into a GmsOperatorInfo. Any failure surfaces as an ApplicationException.
 */
using System;
using Solrovia.Peripherals.Common;
using Solrovia.GMS_API.Operators;
using System.Runtime.InteropServices;
using System.IO;

namespace Solrovia.GMS_API.Operators
{
	public class OperatorRegister
	{
		/// <summary>
		/// Bit masks for an operator status word: 0x0080 is bit 7 and 0x0100 is bit 8.
		/// </summary>
		private enum OperatorStatusBits
		{
			UF_LOGGED = 0x0080,		// Operator flagged as logged on
			UF_FAILED = 0x0100		// Operator has failed logon
		}
		
		#region Private Native regions
		
		[DllImport("kernel32", SetLastError=true)]
		private static extern unsafe bool ReadFile(
			IntPtr hFile,
			void* pBuffer,
			int NumberOfBytesToRead,
			int* pNumberOfBytesRead,
			int Overlapped);

		#endregion
		
		#region Public Native exports

		/// <summary>
		/// Returns the byte count ReadFile reported, or 0 if the call fails, so a failure and end
		/// of file look the same. Passing 0 as the last argument gives no OVERLAPPED structure, so
		/// the read is synchronous. count must not exceed the buffer's length.
		/// </summary>
		public static unsafe int Read(IntPtr hFile, byte []buffer, int count)
		{
			int br=0 ;
			fixed( byte *bPTR = buffer)
			{
				// Call ReadFile to read the records.
				if (!ReadFile (hFile, bPTR, count, &br,0))
					return 0;  
			}
			return br;
		}

		#endregion

		public static unsafe GmsOperatorInfo GetOperatorInfo(int operatorInd)
		{
			GmsOperatorInfo gmsOperatorInfo=new GmsOperatorInfo();
			string path = GMSMonitor.GetInstance().ActiveServerSharePath + 
				@"\Customer\Operator.cfg";

			FileStream fileStream=null;
			try
			{
				int length=0;
				int offsetBeginInd=0;
				int nItemSize=0;
				int headerSize=0;

				fileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
				length=(int)fileStream.Length;

				ConfigHeader configHeader=new ConfigHeader();
				nItemSize = Marshal.SizeOf(gmsOperatorInfo);
				headerSize = Marshal.SizeOf(configHeader);

				if((length == 0L) || (length < headerSize + nItemSize))
				{
					fileStream.Close();
					throw new ApplicationException("OPERATOR.CFG file corrupted");
				}

				// Records follow the 16-byte header back to back, so index 2 starts at 16 + 2 ×
				// record size. An index past the end gives a short read and the error below. A
				// negative index makes Seek throw, and the outer handler catches and wraps that.
				offsetBeginInd= headerSize + (operatorInd * nItemSize);
				
				byte [] localBuffer=new byte[nItemSize];
				fileStream.Seek(offsetBeginInd, SeekOrigin.Begin);
				int nBytesRead = 0;
				try
				{
					nBytesRead = Read(fileStream.Handle, localBuffer, nItemSize);
				}
				catch(Exception e)
				{
					System.Diagnostics.Trace.WriteLine(string.Format("Failed in GetCurrentOperator: {0}", e.Message));
					string message = string.Format("Failed in GetCurrentOperator: {0}", e.Message);
					throw new ApplicationException(message);
				}
				if(nBytesRead != nItemSize)
				{
					throw new ApplicationException("OPERATOR.CFG record could not be read");
				}
				// Pinning holds the buffer in place while PtrToStructure copies its bytes into the
				// fields of the existing object.
				fixed(void * buf = localBuffer) Marshal.PtrToStructure((IntPtr)buf, gmsOperatorInfo);
			}
			catch(Exception e)
			{
				System.Diagnostics.Trace.WriteLine(string.Format("Failed in GetCurrentOperator: {0}", e.Message));
				string message = string.Format("Failed in GetCurrentOperator: {0}", e.Message);
				throw new ApplicationException(message);
			}
			finally
			{
				// Finish. Close the file..
				if(fileStream!=null) fileStream.Close();
			}

			return gmsOperatorInfo;
		}
	}
}
