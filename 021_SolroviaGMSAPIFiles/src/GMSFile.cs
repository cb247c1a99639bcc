/*
 * Pairs a file type with a file name and hands both to GMSFilesAgent, which fetches or saves that
 * file's bytes. Each subclass fixes the type and usually the name too. Cardholder photo and
 * signature names come from the card fields, encoded by EncodedCardholderID.
 */
using System;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.GMS_Legacy.Files;

namespace Solrovia.GMS_API.Files
{
    public class GMSFile
    {

        public virtual string FileName => m_fileName;
        private string m_fileName = "";


        private GMS_FILE_TYPE m_fileType;


        public GMSFile(GMS_FILE_TYPE fileType, string fileName)
        {

            m_fileName = fileName;
            m_fileType = fileType;

        }


        /// <summary>
        /// The name stays empty, and the agent calls below send that empty name.
        /// </summary>
        public GMSFile(GMS_FILE_TYPE fileType)
        {

            m_fileType = fileType;

        }


        /// <summary>
        /// Uses the same generic-data type that GmsCdfFile is built with.
        /// </summary>
        public static string[] GetListOfCDFs()
        {

           return GMSFilesAgent.GetListOfFilesByExtention(GMS_FILE_TYPE.GFT_GENERIC_DATA);

        }


        



        #region Server - to accept these types of file

        /// <summary>
        /// Sends the stored m_fileName, not the virtual FileName, so a subclass that overrides
        /// FileName does not change which file is fetched or saved.
        /// </summary>
        public eGmsFileOperationResult RetrieveFileBytes(DateTime destFileTimestamp, out DateTime srcFileTimestamp, out byte[] fileBytes)
        {
            return GMSFilesAgent.GetGmsFile(((int)m_fileType), m_fileName, destFileTimestamp, out srcFileTimestamp, out fileBytes);
        }

        public eGmsFileOperationResult AcceptFileBytes(byte[] fileBytes, out DateTime savedFileTimestamp)
        {
            return GMSFilesAgent.SaveGmsFile((int)m_fileType, m_fileName, fileBytes, out savedFileTimestamp);
        }


        #endregion

    }


    public class GmsCrystalReportTemplate : GMSFile
    {


        public GmsCrystalReportTemplate(string templateFileName) : base(GMS_FILE_TYPE.GFT_CRYSTAL_REPORT_TEMPLATE, templateFileName)
        {

        }


    }


    internal class EncodedCardholderID
    {
        public static string Encode(AccessControl.Cardholder.CardholderID cardholderID)
        {
            // Pads each field with zeros to a fixed width, e.g. CardCode 42, IssueNo 1, Facility 7
            // gives "C" + "0000000042" + "001" + "00007" = "C000000004200100007". A value with
            // more digits than its width is not cut, so the name gets longer.
            return "C" + cardholderID.CardID.CardCode.ToString("D10") + cardholderID.CardID.IssueNo.ToString("D3") + cardholderID.CardID.Facility.ToString("D5");
        }
    }

    public class GmsCardholderPhotoFile : GMSFile
    {

        /// <summary>
        /// The photo and the signature share the same encoded name and differ only by extension:
        /// .jpg here, .bmp for the signature.
        /// </summary>
        public GmsCardholderPhotoFile(AccessControl.Cardholder.CardholderID cardholderID) : base(GMS_FILE_TYPE.GFT_PHOTO, EncodedCardholderID.Encode(cardholderID) + ".jpg")
        {

        }


    }

    public class GmsCardholderSignatureFile : GMSFile
    {

        public GmsCardholderSignatureFile(AccessControl.Cardholder.CardholderID cardholderID) : base(GMS_FILE_TYPE.GFT_SIGNATURE, EncodedCardholderID.Encode(cardholderID) + ".bmp")
        {

        }


    }

    public class GmsLicenseFile : GMSFile
    {
        public GmsLicenseFile() : base(GMS_FILE_TYPE.GFT_LICENSE_FILE, "License.dat")
        {

        }

    }

    public class GmsCdfFile : GMSFile
    {
        public GmsCdfFile(string cdfName) : base(GMS_FILE_TYPE.GFT_GENERIC_DATA, cdfName)
        {

        }
    }

    public class GmsServersConfigFile : GMSFile
    {
        private static string FilenameToUse()
        {

            return "GMS32_servers.config";

        }


        public GmsServersConfigFile() : base(GMS_FILE_TYPE.GFT_GMS_SERVERS_CONFIG, FilenameToUse())
        {

        }


    }

    public class GmsCommonIni : GMSFile
    {

        private static string FilenameToUse()
        {

            return "GMS32_common.ini";

        }


        public GmsCommonIni() : base(GMS_FILE_TYPE.GFT_GMS_COMMON_INI, FilenameToUse())
        {


        }

    }


    public class GmsAnyFile : GMSFile
    {

        /// <summary>
        /// Takes any name the caller gives, with no check on it.
        /// </summary>
        public GmsAnyFile(string fileName) : base(GMS_FILE_TYPE.GFT_ANY_FILE, fileName)
        {


        }

    }
}
