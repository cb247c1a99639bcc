/*
 * Helpers shared by the service: three methods read the database server, database name and comm
 * server from the machine registry, GetIntegratedDBConn packs them into a DBConnection, and
 * GetSQLConnectionString turns that into a SQL Server connection string with optional encryption
 * from app settings. Other static helpers convert binary IDs to and from "0x"-prefixed hex text,
 * check the shape of 38-character ID strings, read XmlEnum names from enum members, resize image
 * blobs and double single quotes in SQL text. The class keeps no state beyond the two
 * constant-like registry paths.
 */
using System;
using System.Linq;
using System.IO;
using System.Text;
using System.Security.Principal;
using System.Configuration;
using System.Diagnostics;
using DravoVia.ProWatch.PWDataModel;
using DravoVia.ProWatch.BadManDB;
using Microsoft.Win32;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Xml;
using System.Xml.Serialization;
using System.Reflection;
using System.Data.SqlClient;



namespace DravoVia.ProWatch.PWCommon
{
    public static class Util
    {
        /// <summary>
        /// Status codes with implicit sequential values starting at 0, so inserting or reordering
        /// members shifts the number of every member after it.
        /// </summary>
        public enum PWINTFSTATUS
        {
            PW_INTF_SUCCESS = 0,    //Success - Wraps will follow
            PW_INTF_INVALID_USER,   //Login - The User / Password were incorrect
            PW_INTF_NO_SERVER,      //Login - the server specified doesn't exist
            PW_INTF_NO_DATABASE,    //Login - the database specified doesn't exist
            PW_INTF_NO_INIT,        //Init ProWatch has not been initialized
            PW_INTF_NO_EVENTS,
            PW_INTF_NO_ALARMS,
            PW_INTF_ERROR,          //A really no good very bad error...
            PW_INTF_BAD_MAP,        //One of the tables is bad
            PW_INTF_INV_SERVER,
            PW_INTF_INV_DATABASE,   //Database not found in ODBC tables
            PW_INTF_NO_LICENSES,    //Not enough ProWatch Session licenses
            PW_INTF_INV_MODE,       //This happens when a ProWatch interface in I/O mode attempts to activate a client mode or vice versa
            PW_INTF_INV_CLIENT_TAG, //This happens if the Client Tag is wrong in the PWGetObject and PWPutObject functions.  
            PW_INTF_INV_ALARM_TAG,  //This happens if the Alarm Tag is wrong in the PWGetObject and PWPutObject functions.
            PW_INTF_INV_EVENT_TAG,   //This happens if the Event Tag is wrong in the PWGetObject and PWPutObject functions.
            PW_INTF_EXCEPTION,    //This happens if the Internal exception is happening.
            PW_INTF_HI_QUEUE,       //Hardware interface queue is too big.               
            PW_INTF_PERMISSIONS,     //User does not have login permission.
            PW_INTF_INFO,
            PW_INTF_NO_BADGE_LICENSES, //no more badges available
            PW_INTF_CLEARANCE_LIMIT_EXCEEDED, // Clearance limit has been exceeded
            PW_INTF_USER_IS_NOT_ALLOWES_TOACCESS_PROWATCH // Privilege is not present to access ProWatch.
        }


        /// <summary>
        /// On a 64-bit OS the Wow6432Node path is used, which is where the 32-bit registry view of
        /// these keys lives.
        /// </summary>
        private static string PROWATCH_64_REGKEY = "SOFTWARE\\Wow6432Node\\Honeywell\\ProWatch";
        private static string PROWATCH_REGKEY = "SOFTWARE\\Honeywell\\ProWatch";


        /// <summary>
        /// Debug.WriteLine only runs in builds with DEBUG defined, so in release builds this method
        /// has no visible effect.
        /// </summary>
        public static void Write(string stage, IPrincipal principal)
        {


            Debug.WriteLine("------ " + stage + " ------");
            // A null principal, a null identity or an unauthenticated identity all print
            // "anonymous user", so Identity.Name is only read for an authenticated identity.
            if (principal == null || principal.Identity == null || ((principal != null) && (!(principal.Identity.IsAuthenticated))))
            {
                Debug.WriteLine("anonymous user");
            }
            else
            {
                Debug.WriteLine("User: " + principal.Identity.Name);
            }

            Debug.WriteLine("\n");

        }

        /// <summary>
        /// Builds a new object on every call, running three registry reads; any of Database, Server
        /// or CommServer can be null when the key or value is absent.
        /// </summary>
        public static DBConnection GetIntegratedDBConn()
        {
            DBConnection DBConn = null;

            DBConn = new DBConnection();
            DBConn.Database = GetPWDatabase();
            DBConn.Server = GetPWServer();
            DBConn.CommServer = GetPWCommServer();
            DBConn.UseSecurity = true;
            DBConn.DBType = DBConnection.DatabaseType.SQLSERVER;
            DBConn.ApplicationName = "PW_DTU_WS";

            return DBConn;
        }

        /// <summary>
        /// Returns null when the Directories key or the CommServerName value does not exist; a
        /// value stored as a non-string type would make the cast throw.
        /// </summary>
        public static string GetPWCommServer()
        {
            RegistryKey rKey = null;
            String commServerName = null;
            try
            {
                if (Environment.Is64BitOperatingSystem)
                {
                    rKey = Registry.LocalMachine.OpenSubKey(PROWATCH_64_REGKEY + "\\Directories");
                }
                else
                {
                    rKey = Registry.LocalMachine.OpenSubKey(PROWATCH_REGKEY + "\\Directories");
                }

                if (rKey != null)
                {
                    commServerName = (string)rKey.GetValue("CommServerName");
                }
            }
            finally
            {
                // The key is closed in finally so the handle is released even when the cast or
                // GetValue throws.
                if (rKey != null) rKey.Close();
            }
            return commServerName;
        }

        public static string GetPWServer()
        {
            RegistryKey rKey = null;
            String server = null;
            try
            {
                if (Environment.Is64BitOperatingSystem)
                {
                    rKey = Registry.LocalMachine.OpenSubKey(PROWATCH_64_REGKEY + "\\Database");
                }
                else
                {
                    rKey = Registry.LocalMachine.OpenSubKey(PROWATCH_REGKEY + "\\Database");
                }

                if (rKey != null)
                {
                    // GetPWServer and GetPWDatabase open the same Database key and differ only in
                    // the value name they read.
                    server = (string)rKey.GetValue("DatabaseServerName");
                }
            }
            finally
            {
                if (rKey != null) rKey.Close();
            }
            return server;
        }

        public static string GetPWDatabase()
        {
            RegistryKey rKey = null;
            String database = null;
            try
            {
                if (Environment.Is64BitOperatingSystem)
                {
                    rKey = Registry.LocalMachine.OpenSubKey(PROWATCH_64_REGKEY + "\\Database");
                }
                else
                {
                    rKey = Registry.LocalMachine.OpenSubKey(PROWATCH_REGKEY + "\\Database");
                }

                if (rKey != null)
                {
                    database = (string)rKey.GetValue("DatabaseName");
                }
            }
            finally
            {
                if (rKey != null) rKey.Close();
            }
            return database;
        }

        /// <summary>
        /// Checks only length and characters, not the positions of braces or dashes; a null guid
        /// throws inside the try and is reported as false.
        /// </summary>
        public static bool ValidProWatchGUID(string guid, int resourceID)
        {
            try
            {
                if (guid.Length != 38)
                {
                    // Invalid length; must be 38
                    return false;
                }
                else
                {
                    for (int i = 0; i < guid.Length; i++)
                    {

                        char ch = guid[i];

                        if (!Char.IsDigit(ch))
                        {
                            switch (ch)
                            {
                                case 'A': case 'B': case 'C': case 'D': case 'E': case 'F':
                                case 'a': case 'b': case 'c': case 'd': case 'e': case 'f':
                                    break;

                                case 'X': case 'x':
                                    // An x or X is accepted only at index 1, as in a "0x" prefix;
                                    // for example "0x" followed by 36 hex digits passes.
                                    if (i != 1)
                                        return false;
                                    break;

                                default:
                                    // Can only be 0-9, a-f, A-F, x, or X and it was none of these characters at the location (i).
                                    return false;
                            }
                        }
                    }

                }
            }
            catch (Exception)
            {
                // Unknown exception
                return false;
            }

            // If app gets here, guid must be valid.
            return true;
        }


        /// <summary>
        /// Starts from GetIntegratedDBConn, which sets UseSecurity to true, so the
        /// integrated-security branch is the one taken with that input.
        /// </summary>
        public static SqlConnectionStringBuilder GetSQLConnectionString()
        {
            DBConnection dbConn = GetIntegratedDBConn();
            SqlConnectionStringBuilder csb = new SqlConnectionStringBuilder();
            csb.ApplicationName = "PW-DTU-Service";
            csb.ConnectTimeout = 30;
            csb.DataSource = dbConn.Server;   // The server name
            csb.InitialCatalog = dbConn.Database; // The database name
            csb.WorkstationID = Environment.MachineName;

            if (dbConn.UseSecurity == true)
            {
                csb.IntegratedSecurity = true;
            }
            else
            {
                csb.IntegratedSecurity = false;
                csb.UserID = dbConn.Userid;
                csb.Password = dbConn.Password;
            }

            // PW6.0 Encrypt database connection
            if (ConfigurationManager.AppSettings["EncryptDBConnection"] != null)
            {
                string encryptConnection = ConfigurationManager.AppSettings["EncryptDBConnection"];

                // Only the exact string "1" turns encryption on; a missing key or any other value
                // leaves Encrypt at the builder's default.
                if (encryptConnection == "1")
                {

                    csb.Encrypt = true;

                    // TrustServerCertificate is looked at only when encryption is on; if its
                    // setting is absent the builder's default is kept.
                    if (ConfigurationManager.AppSettings["EncryptTrustServerCertificate"] != null)
                    {
                        string trustServerCertificate = ConfigurationManager.AppSettings["EncryptTrustServerCertificate"];

                        if (trustServerCertificate == "1")
                            csb.TrustServerCertificate = true;
                        else
                            csb.TrustServerCertificate = false;
                    }
                }
            }

            return csb;
        }

        /// <summary>
        /// Writes each byte as two uppercase hex digits after "0x"; for example {0x0A, 0x1F} gives
        /// "0x0A1F", an empty array gives "0x", and null gives null.
        /// </summary>
        public static string ConvertBinaryID(byte[] binaryID)
        {
            if (binaryID != null)
            {
                StringBuilder sb = new StringBuilder();
                sb.Append("0x");
                for (int i = 0; i < binaryID.Length; i++)
                    sb.Append(binaryID[i].ToString("X2"));
                return sb.ToString();
            }
            return null;
        }

        /// <summary>
        /// The array is passed by ref but never reassigned here; null input yields an empty string.
        /// </summary>
        public static string BytesToString(ref byte[] MicID)
        {
            string strMicID = "";

            if (MicID != null)
            {
                strMicID = new GUID(MicID).ToString();
                // The length check keeps Substring from throwing on a string shorter than four
                // characters.
                if (!String.IsNullOrEmpty(strMicID) && strMicID.Length >= 4)
                    strMicID = strMicID.Substring(0, strMicID.Length - 4); // strip off the last 4 hexadecimal digits.
            }
            return strMicID;
        }

        /// <summary>
        /// Reverses ConvertBinaryID: the first two characters are dropped and each following pair
        /// is parsed as hex, so "0x0A1F" gives {0x0A, 0x1F}.
        /// </summary>
        public static byte[] PW_ID_To_Bytes(string pw_id)
        {

            pw_id = pw_id.Substring(2, pw_id.Length - 2);
            // With an odd number of digits left the last one is ignored by the integer division; a
            // null or one-character input throws, and a non-hex pair throws FormatException.
            byte[] byteArray = new byte[pw_id.Length / 2];
            for (int indexA = 0; indexA < byteArray.Length; indexA++)
            {
                int intValue = Convert.ToInt16(pw_id.Substring(indexA * 2, 2), 16);
                byteArray[indexA] = (byte)intValue;
            }
            return byteArray;
        }


        /// <summary>
        /// Extension method that returns the XmlEnum name of the member, or null when the type is
        /// not an enum, when ToString matches no member name (such as an undefined value printing
        /// as "5" or combined flags printing as "A, B"), or when the member has no XmlEnum
        /// attribute.
        /// </summary>
        public static string GetXmlEnumAttributeValueFromEnum<TEnum>(this TEnum value) where TEnum : struct, IConvertible
        {
            Type type = typeof(TEnum);
            if (!type.IsEnum) return null;

            var memInfo = type.GetMember(value.ToString()).FirstOrDefault();
            if (memInfo == null) return null;

            var attr = memInfo.GetCustomAttributes(false).OfType<System.Xml.Serialization.XmlEnumAttribute>().FirstOrDefault();
            if (attr == null) return null;

            return attr.Name;
        }


        /// <summary>
        /// Invalid input (null or empty blob, or a non-positive width or height) returns the
        /// original blob unchanged rather than a copy.
        /// </summary>
        public static byte[] CreateThumbnail(bool bAutoresize, int width, int height, byte[] blob)
        {
            byte[] thumbnailBlob = null;

            if ((blob != null) && (blob.Length > 0) && (width > 0) && (height > 0))
            {
                int tnWidth = 0;
                int tnHeigh = 0;
                MemoryStream thumbnail = null;

                MemoryStream ms = new MemoryStream(blob);

                System.Drawing.Image photo = new System.Drawing.Bitmap(ms);
                // With autoresize the aspect ratio is kept by fitting the longer side; a square
                // image takes the height branch.
                if (bAutoresize)
                {
                    decimal ratio = new decimal(0);
                    decimal factor = new decimal(0);


                    if (photo.Width > photo.Height)
                    {
                        // Example: an 800x600 photo with width 100 gives ratio 0.125 and a height
                        // of 75; a 600x800 photo with height 100 gives a width of 75, the cast
                        // truncating any fraction.
                        ratio = (decimal)width / (decimal)photo.Width;
                        tnWidth = width;
                        factor = ratio * (decimal)photo.Height;
                        tnHeigh = (int)factor;
                    }
                    else
                    {
                        ratio = (decimal)height / (decimal)photo.Height;
                        tnHeigh = height;
                        factor = ratio * (decimal)photo.Width;
                        tnWidth = (int)factor;
                    }

                }
                else
                {
                    tnWidth = width;
                    tnHeigh = height;
                }
                // The abort callback always returns false, so thumbnail creation is never
                // cancelled.
                System.Drawing.Image tnImage = photo.GetThumbnailImage(tnWidth, tnHeigh, new System.Drawing.Image.GetThumbnailImageAbort(() => false), IntPtr.Zero);
                thumbnail = new MemoryStream();

                // Saving in the source's RawFormat keeps the output in the same image format as
                // the input blob.
                tnImage.Save(thumbnail, photo.RawFormat);
                thumbnailBlob = thumbnail.ToArray();
                tnImage.Dispose();
                thumbnail.Dispose();
                photo.Dispose();
                ms.Dispose();

            }
            else
                thumbnailBlob = blob;

            return thumbnailBlob;

        }

        /// <summary>
        /// Doubles each single quote so the text can sit inside a quoted SQL literal, for example
        /// O'Brien becomes O''Brien; a null input throws.
        /// </summary>
        public static string CleanSQLData(string sqlinput)
        {
            return sqlinput.Replace("'", "''");
        }



    }


}
