using System;
using Solrovia.GMS_API.ServerEnvironment;
using System.Runtime.InteropServices;
using System.IO;
using System.Configuration;
using System.Collections.Specialized;

namespace Solrovia.GMS_API.GMS_Legacy
{
	/// <summary>
	/// Reads the system parameters block from the GMS header file.
	/// </summary>
	public class SystemParametersReader
	{
		private static int m_ramdomiserCnt=0;
		private static object m_lock=new Object();

		// This function may be called from outside this class
		public static SystemParameters GetSystemParametersBlock()
		{  
			return new SystemParameters(ReadGMSHeaderFile());
		}
		

		private static GmsSystemParameters ReadGMSHeaderFile()
		{  
			GmsSystemParameters gmsSysParams = null;
			string path = GMSMonitor.GetInstance().ActiveServerSharePath + 
				@"\Customer\HEADER.DAT";

			NameValueCollection compConfs = 
				(NameValueCollection)ConfigurationManager.GetSection(
				"GMS_COMPONENTS/TEMP_FOLDER");
			string tempFolder = compConfs["path"];

			// A "$" in the configured path means the setting still holds its placeholder, so the
			// read is refused.
			if(tempFolder.Contains("$"))		
				throw new ApplicationException("GMS_COMPONENTS/TEMP_FOLDER not configured");

			int ramTime=0;
			// The counter is shared by all threads, so it is bumped under the lock to give each
			// call its own value.
			lock(m_lock)
		    {
				ramTime=m_ramdomiserCnt++;
			}

			// The hash of the current time plus the counter names the temp copy, so overlapping
			// calls do not pick the same file name.
			ulong ticks=(ulong)(DateTime.Now.GetHashCode()+ramTime);

			string tempfileName = tempFolder + "\\" + ticks.ToString();
			// The copy is read instead of the share file, so the server's own file is never held
			// open by this read.
			File.Copy(path,tempfileName);

			FileStream fileStream = new FileStream(tempfileName, 
				FileMode.Open, FileAccess.Read,FileShare.ReadWrite);
			BinaryReader binReader = new BinaryReader(fileStream);
			try
			{
				GmsSystemParameters gSysParams = new GmsSystemParameters();
				// Only one structure's worth of bytes is read; anything after the block is
				// ignored.
				byte [] buffer = binReader.ReadBytes(
					Marshal.SizeOf(gSysParams));

				// Decrypt each byte in the buffer ... 
				// Windows Solrovia BEDDE algorithm:
				//		encr = (EXOR (decr, 0xb5))
				int ind;
				for(ind=0; ind<buffer.Length; ind++)
					buffer[ind]= (byte) ( ( (int) buffer[ind] ) ^ 0xb5 );

				// Retrieve the SYSTEM_PARAMETERS data block from the read byte array
				unsafe
				{
					fixed(byte * bPTR = buffer)
					{
						System.IntPtr pbuffer= (System.IntPtr) bPTR;
						Marshal.PtrToStructure(pbuffer, gSysParams);
					}
				} // unsafe{}

				gmsSysParams =  gSysParams;
			}
			catch(Exception e)
			{
				string message = string.Format("Failed in " +
					"ReadGMSHeaderFile(): {0}", e.Message);
				throw new Exception(message);
			}
			finally
			{
				// Finish. Close the file..
				fileStream.Close();
				// The temp copy is removed on both success and failure.
				File.Delete(tempfileName);
			}

			// ******** RETURN ********
			return gmsSysParams;
		}
	}
}
