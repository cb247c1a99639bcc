/*
 * Stores one configuration section in a SQL Server database through stored procedures. Each Read
 * or Write first builds a connection string from the SystemDB_Server, SystemDB_Database,
 * SystemDB_UserName and SystemDB_Password entries of the LocalConfig section in the executable's
 * XML configuration, passing the user name and password through RijndaelEncrypt.DecryptString.
 * Read returns the section's rows as a dictionary, and Write replaces all rows of the section in a
 * single transaction. Nothing is kept between calls, so every call reopens the configuration and a
 * new connection.
 */
namespace TelmeVan.Settings.StorageProviders
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlClient;
    using System.ComponentModel;
    using Utilities;
    using TelmeVan.Settings.ConfigurationSections;
    using TelmeVan.Data.SqlClient;

    public class SQLValueProvider : IStorageProvider
    {
        #region IStorageProvider Members

        public SQLValueProvider(string sectionName)
        {
            this.CurrentSectionName = sectionName;
        }

        #endregion

        #region IStorageProvider Members
        public string CurrentSectionName { set; get; }
        #endregion

        #region IStorageProvider Members

        [Localizable(false)]
        public Dictionary<string, string> Read()
        {
            // The two-argument FileConfigurationSection constructor also creates an
            // XmlCachingProvider and starts it watching; ReadConfigValues then loads the section
            // at once. If any of the four keys below is missing, the dictionary indexer throws
            // KeyNotFoundException before a connection is made.
            FileConfigurationSection ConfigSettings = new FileConfigurationSection("LocalConfig", ConfigurationSectionType.ConfigFile);
            ConfigSettings.ReadConfigValues();

            string sqlDBName = null;
            string sqlDBUserName = null;
            string sqlDBPassword = null;
            string sqlDBServer = null;

            sqlDBName = ConfigSettings.Values["SystemDB_Database"];
            sqlDBUserName = RijndaelEncrypt.DecryptString(ConfigSettings.Values["SystemDB_UserName"]);
            sqlDBPassword = RijndaelEncrypt.DecryptString(ConfigSettings.Values["SystemDB_Password"]);
            sqlDBServer = ConfigSettings.Values["SystemDB_Server"];

   
            string connStr = SqlConnectionInfo.CreateConnectionString(sqlDBServer, sqlDBName, sqlDBUserName, sqlDBPassword);
             
            SqlConnection conn = new SqlConnection(connStr);
            Dictionary<string, string> values = new Dictionary<string, string>();

            try
            {
                using (SqlCommand cmd = new SqlCommand("ID_GetConfigSection", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@section_name", SqlDbType.NVarChar);
                    param.Value = CurrentSectionName;
                    cmd.Parameters.Add(param);

                    conn.Open();
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Names and values are trimmed; two rows whose trimmed names are equal
                            // make Add throw, which surfaces through the catch below.
                            values.Add(dr["item_name"].ToString().Trim(), dr["item_value"].ToString().Trim());                            
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception holding only the original message; the finally
                // block closes the connection in either case.
                throw new Exception(ex.Message);
            }
            finally
            {
                conn.Close();
            }

            return values;           
        }

        [Localizable(false)]
        public void Write(Dictionary<string, string> value)
        {
            // Each pair becomes one row; the caller's dictionary is enumerated directly rather
            // than copied.
            Dictionary<string, string> settings = value;

            FileConfigurationSection ConfigSettings = new FileConfigurationSection("LocalConfig", ConfigurationSectionType.ConfigFile);
            ConfigSettings.ReadConfigValues();

            string sqlDBName = null;
            string sqlDBUserName = null;
            string sqlDBPassword = null;
            string sqlDBServer = null;

            sqlDBName = ConfigSettings.Values["SystemDB_Database"];
            sqlDBUserName = RijndaelEncrypt.DecryptString(ConfigSettings.Values["SystemDB_UserName"]);
            sqlDBPassword = RijndaelEncrypt.DecryptString(ConfigSettings.Values["SystemDB_Password"]);
            sqlDBServer = ConfigSettings.Values["SystemDB_Server"];

            string connStr = SqlConnectionInfo.CreateConnectionString(sqlDBServer, sqlDBName, sqlDBUserName, sqlDBPassword);
             
            SqlConnection conn = new SqlConnection(connStr);
            SqlTransaction tran = null;

            try
            {
                //Delete the config section                
                using (SqlCommand cmd = new SqlCommand("ID_DeleteConfigSection", conn))
                {
                    // Setup the parameters and their values
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@section_name", SqlDbType.NVarChar);
                    param.Value = this.CurrentSectionName;
                    cmd.Parameters.Add(param);

                    // Perform the request
                    conn.Open();
                    // The transaction starts only after Open and covers both the delete and every
                    // insert, so a failure partway through leaves the section's previous rows in
                    // place.
                    tran = conn.BeginTransaction();
                    cmd.Transaction = tran;
                    cmd.ExecuteNonQuery();
                }

                //Save the current list of objects in the config section
                using (SqlCommand cmd = new SqlCommand("ID_AddConfigValue", conn))
                {
                    // Setup the parameters and their values
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Transaction = tran;

                    SqlParameter param = new SqlParameter("@section_name", SqlDbType.NVarChar);
                    param.Value = this.CurrentSectionName;
                    cmd.Parameters.Add(param);

                    SqlParameter param_item_name = new SqlParameter("@item_name", SqlDbType.NVarChar);
                    // The name and value parameters are created once and refilled for each row, so
                    // one command object runs all the inserts.
                    cmd.Parameters.Add(param_item_name);

                    SqlParameter param_item_value = new SqlParameter("@item_value", SqlDbType.NText);
                    cmd.Parameters.Add(param_item_value);

                    // Add rows to the SQL table
                    IDictionaryEnumerator de = settings.GetEnumerator();
                    while (de.MoveNext())
                    {
                        // Keys and values are trimmed before storage, e.g. " Port " is stored as
                        // "Port"; a null value makes ToString throw, which rolls back the whole
                        // write.
                        param_item_name.Value = de.Key.ToString().Trim();
                        param_item_value.Value = de.Value.ToString().Trim();
                        cmd.ExecuteNonQuery();
                    }
                    // With an empty dictionary this commits only the delete, leaving the section
                    // with no rows.
                    tran.Commit();
                }
            }
            catch (Exception ex)
            {
                // Rollback errors are swallowed so the reported exception is the original one,
                // with its message and stack trace joined into the new message text.
                if (tran != null) { try { tran.Rollback(); } catch (Exception) { } }
                throw new Exception(ex.Message + System.Environment.NewLine + ex.StackTrace);
            }
            finally
            {
                conn.Close();
            }
        }
        #endregion
    }
}
