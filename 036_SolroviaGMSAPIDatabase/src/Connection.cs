/*
 * Keeps one static connection string, shared by every caller, and hands out new SqlConnection
 * objects for it. GetConnection takes the server and database names from an injected
 * IGmsEnvironmentInfoProvider when one is set, or else from a refreshed GMSMonitor. It rebuilds
 * the string, using the DbConnection configuration section, only when no names are cached or their
 * hashcode has changed. SetConnection overwrites the string directly, but the next rebuild
 * replaces that value.
 */
namespace Solrovia.GMS_API.Database
{
	using System;
    using System.Collections.Specialized;
	using System.Configuration;
    using System.Data;
    using System.Data.SqlClient;
    using System.Diagnostics;
	using System.IO;
    using System.Security.Cryptography;
    using System.Windows.Forms;
    using Solrovia.GMS_API.Exceptions;
    using Solrovia.GMS_API.Utilities;
    using Solrovia.GMS_API.Data;
    using UtilitiesClasses;
    using Solrovia.GMS_API.AccessControl;

	/// <summary>
	/// Class Connection
	/// </summary>
    public class Connection
    {
        /// <summary>
        /// Returns the last string that was built or set; it is empty until GetConnection or
        /// SetConnection runs.
        /// </summary>
        public static string ConnectionString { get { return activeConnectionString; } }

        /// <summary>
        /// Reports the names the cached string was built from. If nothing is cached, it first
        /// stores an empty pair, which GetConnection then compares by hashcode instead of treating
        /// the cache as unset.
        /// </summary>
        public void GetCurrentServerAndDatabase(ref string srvName, ref string dbNAme)
        {
            if (m_currentServerAndDatabaseName == null)
                m_currentServerAndDatabaseName = new GMS_DB_ServerAndDatabaseNames("", "");

            srvName = m_currentServerAndDatabaseName.serverName;
            dbNAme = m_currentServerAndDatabaseName.dbName;
        }

        static string activeConnectionString = string.Empty;

        static GMS_DB_ServerAndDatabaseNames m_currentServerAndDatabaseName=null;

        public Connection()
        {
        }

        /// <summary>
        /// When set, this provider is used instead of GMSMonitor for every later GetConnection
        /// call.
        /// </summary>
        static IGmsEnvironmentInfoProvider m_gmsInfoProvider = null;
        public static void SetGmsEnvironmentInfoProvider(IGmsEnvironmentInfoProvider provider)
        {
            m_gmsInfoProvider = provider;
        }
        
		
		/// <summary>
		/// Gets the SqlConnection
		/// </summary>
		/// <returns> SqlConnection </returns>
        internal static SqlConnection GetConnection()
        {
            // step records how far the build got, so the catch below can trace the stage that
            // failed.
            int step = 0;
            try
            {
                GMS_DB_ServerAndDatabaseNames realNames=null;

                if (m_gmsInfoProvider != null)
                {
                    realNames = m_gmsInfoProvider.GetServerAndDatabaseNames();
                }
                else
                {
                    GMSMonitor gmsMonitor = GMSMonitor.GetInstance();
                    step = 1;
                    gmsMonitor.Refresh();
                    step = 2;
                    realNames = gmsMonitor.ServerAndDatabaseNames;
                    if (realNames == null)
                    {
                        Trace.WriteLine("realNames == null");
                    }
                    step = 3;
                }

                // The connection string is rebuilt only when the names differ from the cached
                // ones; otherwise each call reuses it.
                if (m_currentServerAndDatabaseName == null || (m_currentServerAndDatabaseName.hashcode != realNames.hashcode))
                {
                    step = 4;
                    m_currentServerAndDatabaseName = realNames;
                    NameValueCollection nameValues =
                        (NameValueCollection)ConfigurationManager.GetSection("GMS_COMPONENTS/DbConnection");

                    // Works on a copy of the section, or on an empty collection when the section
                    // is missing.
                    NameValueCollection temp =
                        nameValues != null ? new NameValueCollection(nameValues) : new NameValueCollection();

                    step = 5;
                    step = 55;
                    // A "trusted" value containing "$" is treated as an unfilled template entry
                    // and stops the build with a message box and an exception. A missing "trusted"
                    // entry also fails here, because Contains is called on null.
                    if (temp["trusted"].Contains("$"))
                    {
                        MessageBox.Show("<DbConnection>. Unconfigured entry in application configuration file!");
                        throw new ApplicationException("<DbConnection>. Unconfigured entry in application configuration file!");
                    }

                    activeConnectionString = "data source=" + m_currentServerAndDatabaseName.serverName + ";Initial Catalog=" + m_currentServerAndDatabaseName.dbName + ";Connect Timeout=60";
                    step = 6;
                    if (temp != null)
                    {
                        // Only "NO", in any case, adds a password and user id; any other value is
                        // passed on as Trusted_Connection alone.
                        if (temp["trusted"].ToUpper() == "NO")
                        {
                            string pwd = temp["password"];
                            // A password starting with "++" is stored encrypted. It is decrypted
                            // with a key made by adding each byte's position plus one to the byte
                            // table, together with the licensee name read from License.DAT under
                            // the active server share.
                            if (pwd != null && pwd.StartsWith("++"))
                            {
                                //Un-encrypt
                                byte[] bPW = new byte[]{
                                    0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00,0x00
                                };

                                byte[] decreptKeys = new byte[bPW.Length];
                                for (int ii = 0; ii < bPW.Length; ii++)
                                {
                                    decreptKeys[ii] = (byte)(bPW[ii] + ii + 1);
                                }

                                string clientName = "";
                                string[] totalLines = System.IO.File.ReadAllLines( 
                                    GMSMonitor.GetInstance().ActiveServerSharePath
                                        + "\\Customer\\License.DAT");
                                foreach(string line in totalLines)
                                {
                                    if (line.ToUpper().Contains("LICENCEDTO"))
                                    {
                                        // The name is the trimmed text after the first "=" on the
                                        // first line containing LICENCEDTO in any case; for
                                        // example "LicencedTo = Acme" gives "Acme".
                                        clientName = line.Substring(line.IndexOf("=") + 1).Trim();
                                        break;
                                    }
                                }
                                pwd = Decryptor.DecryptPassword(pwd, decreptKeys, clientName);
                            }

                            activeConnectionString = activeConnectionString + ";password=" + pwd;
                            activeConnectionString = activeConnectionString + ";user id=" + temp["userId"];
                        }
                        activeConnectionString = activeConnectionString + ";Trusted_Connection=" + temp["trusted"];

                        // A "SQL SSL" value of YES, in any case, turns on encryption and requires
                        // the server certificate to be validated.
                        if (!string.IsNullOrEmpty(temp["SQL SSL"]) && temp["SQL SSL"].ToUpper()=="YES")
                        {
                            activeConnectionString += ";Encrypt=Yes;TrustServerCertificate=No";
                        }
                    }

                    // The password is masked in a copy of the string before it is traced.
                    SqlConnectionStringBuilder traceBuilder = new SqlConnectionStringBuilder(activeConnectionString);
                    if (!string.IsNullOrEmpty(traceBuilder.Password))
                        traceBuilder.Password = "*****";
                    GmsAppBusinessLayerTrace.trace(traceBuilder.ConnectionString);
                }
                // Each call returns a new, unopened connection that the caller must dispose.
                return new SqlConnection(activeConnectionString);
            }
            catch (Exception)
            {
                System.Diagnostics.Trace.WriteLine("Exception in GetConnection. Step=" + step);
                // throw; rethrows the original exception with its stack trace after the step is
                // traced.
                throw;
            }
        }

        public static void SetConnection(string conn_string)
        {
            activeConnectionString = conn_string;
        }

		/// <summary>
		/// The scalar must come back as a boxed int; the cast to uint then reinterprets its bits in
		/// an unchecked context, so -1 becomes 4294967295.
		/// </summary>
		public static uint ExecuteScalar(string query)
		{
            uint retval;
			// lets create an disposable database connection object.
			using (SqlConnection conn = GetConnection())
			{
				try
				{
					retval = (uint) ((int)SqlDataAccess.ExecuteScalar(conn, CommandType.Text, query));
				}
				catch (Exception ex)
				{
					GmsAppDatabaseTrace.trace("Failed ExecuteScalar" + ex.ToString());	
					throw ex;
				}
				finally
				{
					conn.Close();
				}
			}

			return retval;
		}
    }
}
