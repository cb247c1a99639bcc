/*
 * Maps a numeric file kind and a caller-supplied name to a path under the active server share,
 * then reads, overwrites or lists files there. Reading and saving use the same dispatch.
 * Folder-bound kinds go through GetPathInFolder, which rejects names that resolve outside their
 * folder. The licence, servers config and INI kinds use fixed file names and ignore FileName.
 * Reading compares the source's last write time with the caller's copy date so an unchanged file
 * is not sent, and saving reports the new write time that can serve as that copy date.
 */
using System;
using System.IO;
using Solrovia.GMS_API.Data.OperationResults;
using System.Configuration;
using System.Collections.Specialized;
using System.Collections;

namespace Solrovia.GMS_API.GMS_Legacy.Files
{
	/// <summary>
	/// GetGmsFile and SaveGmsFile cast their integer argument to this enum, so the order of the
	/// first eight members fixes their values at 0 to 7.
	/// </summary>
	public enum GMS_FILE_TYPE
	{
		CrystalReportTemplate,
		CardholderPhoto,
		CardholderSignature,

		/// <summary>
		/// This file is located at the \\<customer>\\ folder
		/// </summary>
		GMSLicence,

		/// <summary>
		/// This file is located at the \\<customer>\\Updatable\\ folder
		/// </summary>
		GMSServersConfig,

		/// <summary>
		/// This file is located at the \\<customer>\\Updatable\\ folder
		/// </summary>
		GMSCommonIni,

		/// <summary>
		/// This file is located at the \\<customer>\\CardAcc\\CDFs\\ folder
		/// </summary>
		CDFTemplate,

		/// <summary>
		/// This file may be located anywhere on the GMS server's share
		/// subfolder has to be specifed in the FileName
		/// </summary>
		AnyFile,
	    // Other spellings used by the callers, and the outcomes they add.
        GFT_CRYSTAL_REPORT_TEMPLATE = CrystalReportTemplate,
        GFT_PHOTO = CardholderPhoto,
        GFT_SIGNATURE = CardholderSignature,
        GFT_LICENSE_FILE = GMSLicence,
        GFT_GMS_SERVERS_CONFIG = GMSServersConfig,
        GFT_GMS_COMMON_INI = GMSCommonIni,
        /// <summary>
        /// These aliases share values with the members above, so a switch case on either name
        /// matches the same input; this one equals CDFTemplate, 6.
        /// </summary>
        GFT_GENERIC_DATA = CDFTemplate,
        GFT_ANY_FILE = AnyFile
    }

	/// <summary>
	/// Reads, saves and lists files on the GMS server's share.
	/// </summary>
	public class GMSFilesAgent
	{
		protected const string CrystalReportsTemplatesFolder = "CrTempl";
		protected const string CardholderPhotosFolder = @"Customer\CardAcc\Photo";
		protected const string CardholderSignatureFolder = @"Customer\CardAcc\Sign";
		protected const string GmsLicenseFolder = "Customer";
		protected const string GmsCdfFolder = @"Customer\CardAcc\CDFs";
		protected const string GmsIniFolder = @"Customer\Updatable";
		

		/// <summary>
		/// Empty, so the AnyFile kind resolves names against the share root itself.
		/// </summary>
		protected const string GmsRoot = "";

		/// <summary>
		/// Resolves fileName inside folder and throws ArgumentException if the normalised result
		/// leaves it. For folder S:\share\CrTempl, a.rpt gives S:\share\CrTempl\a.rpt, while
		/// ..\x.dat normalises to S:\share\x.dat and is refused. The trailing backslash on basePath
		/// stops a sibling such as S:\share\CrTemplOld\a.rpt from passing the prefix test.
		/// </summary>
		private static string GetPathInFolder(string folder, string fileName)
		{
			string basePath = Path.GetFullPath(folder).TrimEnd('\\') + "\\";
			string fullPath = Path.GetFullPath(folder + "\\" + fileName);
			if(!fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
				throw new ArgumentException("invalid file requested:" + fileName);
			return fullPath;
		}

	

		public static eGmsFileOperationResult GetGmsFile(
			int iFileType, 
			string FileName, 
			DateTime destFileDate, 
			out DateTime sourceFileLastWriteDate, 
			out byte [] fileBytes)
		{
			// A value not covered by the cases below leaves path null, and the FileInfo
			// constructor then throws ArgumentNullException.
			GMS_FILE_TYPE fileType = (GMS_FILE_TYPE) iFileType;
			string path=null;
			switch(fileType)
			{
				case GMS_FILE_TYPE.CrystalReportTemplate:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
								CrystalReportsTemplatesFolder, FileName);
					break;

				case GMS_FILE_TYPE.CardholderPhoto:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						CardholderPhotosFolder, FileName);
					break;

				case GMS_FILE_TYPE.CardholderSignature:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						CardholderSignatureFolder, FileName);
					break;

				case GMS_FILE_TYPE.GMSLicence:
					path=GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						GmsLicenseFolder + "\\" + "License.dat";
					break;
				case GMS_FILE_TYPE.GMSServersConfig:
					path=GMSMonitor.GetInstance().ActiveServerSharePath + 
						"\\" + GmsIniFolder +
						"\\" + "GMS32_servers.config";
					break;
				case GMS_FILE_TYPE.GMSCommonIni:
					NameValueCollection miscConfs = 
						(NameValueCollection)ConfigurationManager.GetSection(
						"GMS_COMPONENTS/MISC");

					// If the USE_GMS32.INI key is absent, the file is GMS32_common.ini. GMS32.INI
					// is chosen only when the value contains the lowercase text true, so True
					// still selects GMS32_common.ini.
					string tmp=miscConfs["USE_GMS32.INI"];
					if(tmp==null) tmp="false";
					
					string iniName="GMS32.INI";

					if(!tmp.Contains("true"))
						iniName="GMS32_common.ini";

					path=GMSMonitor.GetInstance().ActiveServerSharePath + 
						"\\" + GmsIniFolder +
						"\\" + iniName;
					break;
				case GMS_FILE_TYPE.CDFTemplate:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						GmsCdfFolder, FileName);
					break;
				case GMS_FILE_TYPE.AnyFile:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + GmsRoot, FileName);
					break;
			}

			FileInfo fileInfo = new FileInfo(path);
			// A missing source returns at once with null bytes and a MinValue date, before any
			// date comparison.
			if(!fileInfo.Exists) 
			{
				sourceFileLastWriteDate=DateTime.MinValue;
				fileBytes=null;
				return eGmsFileOperationResult.Destination_file_not_found;
			}

			
			// Check if the destination file (if any) is earier than the source one
			// If it is, the whole file content must be copied 
			// into the destination location... 
			// otherwise, the operation should be aborted
			sourceFileLastWriteDate=fileInfo.LastWriteTime;
			// MinValue means the caller holds no copy, so the file is always read. A source
			// written at 10:00 against a copy dated 10:00 returns Destination_file_is_actual with
			// no bytes, while a source from 10:05 is read in full.
			if(destFileDate != DateTime.MinValue)
				if(sourceFileLastWriteDate<= destFileDate)
				{
					fileBytes=null;
					return eGmsFileOperationResult.Destination_file_is_actual;
				}
	

			// ... continue reading the file
			FileStream fileStream = new FileStream(path, FileMode.Open, FileAccess.Read);
			if(fileStream==null)
				throw new ArgumentException("invalid file requested:" + path);

			BinaryReader binReader = new BinaryReader(fileStream);

			// The length comes from the FileInfo taken before opening, and ReadBytes returns fewer
			// bytes if the file is shorter by the time it is read.
			fileBytes= binReader.ReadBytes((int)fileInfo.Length);
			fileStream.Close();

			return eGmsFileOperationResult.FileOperationOk;
		}

		/// <summary>
		/// Writes fileBytes to a path chosen as in GetGmsFile, creating the file or truncating an
		/// existing one. Here the GMSCommonIni kind always targets GMS32_common.ini, whatever
		/// USE_GMS32.INI says. A null fileBytes throws when its Length is read, after the file has
		/// already been created or emptied.
		/// </summary>
		public static  eGmsFileOperationResult SaveGmsFile(
			int iFileType, 
			string FileName, 
			byte [] fileBytes, 
			out DateTime savedWriteDate)
		{
			GMS_FILE_TYPE fileType = (GMS_FILE_TYPE) iFileType;

			string path=null;
			switch(fileType)
			{
				case GMS_FILE_TYPE.CrystalReportTemplate:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						CrystalReportsTemplatesFolder, FileName);
					break;

				case GMS_FILE_TYPE.CardholderPhoto:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						CardholderPhotosFolder, FileName);
					break;

				case GMS_FILE_TYPE.CardholderSignature:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						CardholderSignatureFolder, FileName);
					break;

				case GMS_FILE_TYPE.GMSLicence:
					path=GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						GmsLicenseFolder +
						@"\" + "License.dat";
					break;
				case GMS_FILE_TYPE.GMSServersConfig:
					path=GMSMonitor.GetInstance().ActiveServerSharePath + 
						"\\" + GmsIniFolder +
						"\\" + "GMS32_servers.config";
					break;
				case GMS_FILE_TYPE.GMSCommonIni:
					path=GMSMonitor.GetInstance().ActiveServerSharePath + 
						"\\" + GmsIniFolder +
						"\\" + "GMS32_common.ini";
					break;
				case GMS_FILE_TYPE.CDFTemplate:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						GmsCdfFolder, FileName);
					break;
				case GMS_FILE_TYPE.AnyFile:
					path=GetPathInFolder(GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + GmsRoot, FileName);
					break;
			}

			// Write the source bytes...
			FileStream fileStream = new FileStream(path, FileMode.Create, FileAccess.Write);
			if(fileStream==null)
				throw new ArgumentException("invalid file requested:" + path);

			fileStream.Write(fileBytes,0,fileBytes.Length);
			fileStream.Close();

			// ... prepare the result
			FileInfo fileInfo = new FileInfo(path);
			savedWriteDate = fileInfo.LastWriteTime;

			return eGmsFileOperationResult.FileOperationOk;

		}

		/// <summary>
		/// Only the CDFTemplate kind yields a list. It holds the bare names of *.cdf files directly
		/// in the CDF folder, or an empty array if there are none. Every other kind returns null.
		/// </summary>
		public static string [] GetListOfFilesByExtention(GMS_FILE_TYPE fileType)
		{
			ArrayList resultsList=new ArrayList();

			switch(fileType)
			{
				case GMS_FILE_TYPE.CrystalReportTemplate:
					return null;

				case GMS_FILE_TYPE.CardholderPhoto:
					return null;

				case GMS_FILE_TYPE.CardholderSignature:
					return null;

				case GMS_FILE_TYPE.GMSLicence:
					return null;
				case GMS_FILE_TYPE.CDFTemplate:
					string path=GMSMonitor.GetInstance().ActiveServerSharePath + "\\" + 
						GmsCdfFolder;
					DirectoryInfo dirInfo=new DirectoryInfo(path);
					FileInfo []fileInfos  = dirInfo.GetFiles("*.cdf", SearchOption.TopDirectoryOnly);

					foreach(FileInfo fileInfo in fileInfos)
						resultsList.Add(fileInfo.Name);

					return (string [])resultsList.ToArray(typeof(string));
			}
			return null;
		}

		public static string [] GetListOfCDFs()
		{
			return GetListOfFilesByExtention(GMS_FILE_TYPE.CDFTemplate);
		}

	}
}
