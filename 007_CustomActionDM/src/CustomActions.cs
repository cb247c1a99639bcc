/*
 * Runs as Windows Installer custom actions for an XPressEntry setup, working through session
 * properties. GetDataManagersInUse finds which data managers an existing installation uses and
 * sets a CHECKBOX property for each. It reads them from the DataManagers folder or from the
 * database, chosen by the old product's build number read from the Uninstall registry key.
 * CheckDataManagerSelected then turns those checkboxes and CHECKBOXSTANDALONE into VALID.
 * GenetecSDKExists locates the Genetec SDK and stores its folder in GENETEC_SDK_DIR. GenetecSetup
 * reads that folder and the install folder from CustomActionData, copies the SDK DLL and merges
 * its binding redirect into both XPressEntry config files.
 */
using System;
using Microsoft.Deployment.WindowsInstaller;
using Ralvaria.Utilities;
using DataManagerBase;
using System.Collections.Generic;
using XPressEntryDatabaseTool;
using System.Collections;
using System.Linq;
using System.IO;
using Microsoft.Win32;
using System.Xml.Linq;

namespace CustomActionDM
{
    /// <summary>
    /// Holds only static members, with no shared state. The custom actions pass data to each other
    /// through installer session properties rather than through fields.
    /// </summary>
    public class CustomActions
    {

        /// <summary>
        /// Compared against the third dotted part of the old product's DisplayVersion. Builds at or
        /// above this value have their data managers read from plugin folders, and older ones from
        /// the database.
        /// </summary>
        private const int NEW_INSTALL_BUILD_NUMBER = 6763;

        /// <summary>
        /// Sets VALID to "1" when standalone or any data manager checkbox is checked, and to "0"
        /// otherwise. When standalone is checked, every data manager checkbox is cleared instead,
        /// and the loop never returns early. Each checkbox name is "CHECKBOX" plus the enum name in
        /// upper case with underscores removed, so SOME_NAME is read from CHECKBOXSOMENAME.
        /// </summary>
        [CustomAction]
        public static ActionResult CheckDataManagerSelected(Session session)
        {
            bool isStandaloneChecked = false;

            session.Log("Begin CheckDataManagerSelected");

            try
            {
                // Always check standalone, every item can be installed along with standalone.
                if (session["CHECKBOXSTANDALONE"] == "1")
                {
                    isStandaloneChecked = true;
                    session["VALID"] = "1";
                }

                // Loop through data manager types.
                foreach (modDataManagerEnums.DATAMANAGER_TYPE dataMangerType in Enum.GetValues(typeof(modDataManagerEnums.DATAMANAGER_TYPE)))
                {
                    // CHECKBOX + data_manager_type without the spaces or underscores.
                    string propName = dataMangerType.ToString().ToUpper().Replace("_", "").Trim();

                    // Check if the data manager is checked,  if it is it will cause valid to equal 1 and be a valid installation onto this machine.
                    if (session["CHECKBOX" + propName] == "1")
                    {
                        // In the case where standalone is also checked we need to RESET that entry to empty so it isnt upgraded when it doesnt need to be.
                        if (isStandaloneChecked == true)
                        {
                            // If STANDALONE CHECKED then we must reset all prior CHECKBOX data manager to empty so we dont upgrade them.
                            session["CHECKBOX" + propName] = null;
                        }
                        else
                        {
                            // If CHECKBOXSTANDALONE not checked then just set VALID=1 to let installation continue.
                            session["VALID"] = "1";

                            // Any checkbox being checked = a new environment and no existing tables/databases altered.
                            return ActionResult.Success;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // The exception text is passed with 25 as its second argument. VALID keeps
                // whatever value was set before the failure.
                session.Log("Exception occurred in CheckDataManagerSelected: " + modGeneral.GetExceptionText(e, 25));
                return ActionResult.Failure;
            }

            // Reached when standalone is checked (VALID is already "1" and the other boxes are
            // cleared), or when nothing was checked. Only the second case marks the install
            // invalid.
            if (isStandaloneChecked == false)
            {
                session["VALID"] = "0";
            }

            return ActionResult.Success;
        }

        /// <summary>
        /// Always returns Success, so a missing SDK never stops the install. The outcome is
        /// recorded only in GENETEC_SDK_DIR, which holds either the SDK folder or the literal
        /// "false".
        /// </summary>
        [CustomAction]
        public static ActionResult GenetecSDKExists(Session session)
        {
            String genetecEnvVar = "GSC_SDK";
            String genetecEnvValue = null;

            // Check for Genetec directory.
            try
            {
                genetecEnvValue = Environment.GetEnvironmentVariable(genetecEnvVar);
            }
            catch (Exception e)
            {
                session.Log("Failed to get environment variable " + genetecEnvVar + " with exception: " + e.Message);
            }

            if (genetecEnvValue != null)
            {
                // The variable must name an existing folder that also contains
                // GenetecServerHost.exe.config. GenetecSetup later reads that same file from this
                // folder.
                if (System.IO.Directory.Exists(genetecEnvValue) && System.IO.File.Exists(System.IO.Path.Combine(genetecEnvValue, "GenetecServerHost.exe.config")))
                {
                    session["GENETEC_SDK_DIR"] = genetecEnvValue;
                }
                else
                {
                    session["GENETEC_SDK_DIR"] = "false";
                    session.Log("The environment variable " + genetecEnvVar + " points to an invalid Genetec SDK installation."); ;
                }
            }
            else
            {
                session["GENETEC_SDK_DIR"] = "false";
                session.Log("The environment variable " + genetecEnvVar + " does not exist.");
            }
            return ActionResult.Success;
        }

        /// <summary>
        /// Returns the third dotted part of DisplayVersion as an integer: "1.2.6763.0" splits into
        /// "1", "2", "6763", "0" and returns 6763. It returns -1 when the key or the value is
        /// missing. A version with fewer than three parts, or a non-numeric third part, throws; the
        /// caller's catch turns that into -1.
        /// </summary>
        private static int GetVersionFromRegistry(Session session, string registryPath, RegistryView registryView)
        {
            using (RegistryKey baseKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, registryView))
            using (RegistryKey key = baseKey.OpenSubKey(registryPath))
            {
                if (key != null)
                {
                    string productVersion = key.GetValue("DisplayVersion") as string;
                    if (string.IsNullOrEmpty(productVersion))
                    {
                        session.Log("Old version of XPressEntry not found.");
                        return -1;
                    }
                    session.Log("Old product version: " + productVersion);
                    return int.Parse(productVersion.Split('.')[2]);
                }
                else
                {
                    session.Log("Registry key not found.");
                    return -1;
                }
            }
        }

        /// <summary>
        /// Reads the old product's build number from the registry using system architecture to find the correct registry hive, 
        /// and falls back to the other hive if necessary.
        /// </summary>
        /// <param name="session">The current installation session</param>
        /// <param name="productCode">The product code registered in the registry</param>
        /// <returns>Build number of the old product.</returns>
        private static int GetOldProductBuildNumberFromRegistry(Session session, string productCode)
        {
            try
            {
                int buildNumber = -1;

                if (string.IsNullOrEmpty(productCode))
                {
                    session.Log("Old product code is null or empty, or cannot be accessed.");
                    return -1;
                }

                // A 32-bit process on a 64-bit Windows counts as not 64-bit here, so it searches
                // the 32-bit registry view first and the 64-bit view second.
                bool is64BitOS = Environment.Is64BitOperatingSystem && Environment.Is64BitProcess;
                RegistryView primaryView = is64BitOS ? RegistryView.Registry64 : RegistryView.Registry32;
                RegistryView secondaryView = is64BitOS ? RegistryView.Registry32 : RegistryView.Registry64;

                string uninstallKey = @"Software\Microsoft\Windows\CurrentVersion\Uninstall\" + productCode;

                buildNumber = GetVersionFromRegistry(session, uninstallKey, primaryView);

                // -1 from the first view means the key or DisplayVersion was missing there, so the
                // other view is tried. An exception skips the second view and reaches the catch
                // below.
                if (buildNumber == -1)
                {
                    buildNumber = GetVersionFromRegistry(session, uninstallKey, secondaryView);
                }

                return buildNumber;
            }
            catch (Exception ex)
            {
                session.Log("Exception occurred in GetProductInfoFromRegistry: " + modGeneral.GetExceptionText(ex, 25));
                return -1;
            }
        }


        /// <summary>
        /// Reads the connection settings from the global INI under ProgramData, connects, and
        /// collects the data_manager_type of each data manager settings row. The HashSet drops
        /// duplicates. Every failure, including any exception, returns null, which the caller
        /// treats differently from an empty list.
        /// </summary>
        private static List<modDataManagerEnums.DATAMANAGER_TYPE> GetDataManagersInUseFromDB()
        {
            Hashtable htSettingValue;
            string sError = "";
            string connString = "";
            int connType = -1;
            DB_TYPES connDbType = (DB_TYPES)(-1);

            // Dont add standalone to this list, always add standalone as a data manager installed.
            HashSet<modDataManagerEnums.DATAMANAGER_TYPE> listDataManagers = new HashSet<modDataManagerEnums.DATAMANAGER_TYPE>();

            try
            {
                string applicationSettingsPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Ralvaria\XPressEntry\"; ;
                htSettingValue = modGlobaXPElINI.LoadGlobalINIValuesIntoHT(ref sError, applicationSettingsPath);

                // Exit if we encounter  an error.
                if (sError != "")
                {
                    return null;
                }

                // Check for invalid ht.
                if (htSettingValue == null || !htSettingValue.ContainsKey("ConnectionString") || !htSettingValue.ContainsKey("ConnectionType"))
                {
                    return null;
                }

                connString = htSettingValue["ConnectionString"].ToString();
                // A non-numeric ConnectionType throws here and is caught below, which returns
                // null.
                connType = int.Parse(htSettingValue["ConnectionType"].ToString());

                if (string.IsNullOrEmpty(connString) || connType == -1)
                {
                    return null;
                }
                else
                {
                    connDbType = (DB_TYPES)connType;
                }

                // Add connection timeout of 10, in this case we should never wait more than a very minimal time.
                connString += $"Connection Timeout=10;";

                cDb db = new cDb(connString, cDb.GetDbConnNameType(connDbType));

                // Test the current connection.
                if (!db.TestConnection(ref sError))
                {
                    return null;
                }

                // Get the data manager types from the existing xpressentry database.
                cProgramSettings programSettings = new cProgramSettings(db);

                // Check for invalid program settings or data manager settings.
                if (programSettings.DataManagerSettingsList == null)
                {
                    return null;
                }

                // Loop through the known data managers and collect their types.
                foreach (Hashtable dmSettingsHT in programSettings.DataManagerSettingsList)
                {
                    modDataManagerEnums.DATAMANAGER_TYPE dataManagerType = (modDataManagerEnums.DATAMANAGER_TYPE)dmSettingsHT["data_manager_type"];
                    listDataManagers.Add(dataManagerType);
                }
            }
            catch
            {
                return null;
            }

            return listDataManagers.ToList();
        }

        /// <summary>
        /// Maps a plugin folder name to an enum value. For "Genetec Plugin", IndexOf("Plugin") is
        /// 8, Substring(0, 7) gives "Genetec", and the result is "GENETEC"; spaces in longer names
        /// become underscores. A name without "Plugin", or one that is not a member name
        /// (Enum.Parse is case-sensitive), throws, is logged, and returns _NONE_.
        /// </summary>
        private static modDataManagerEnums.DATAMANAGER_TYPE AddDataManagerFromFolder(Session session, string dir)
        {
            try
            {
                DirectoryInfo info = new DirectoryInfo(dir);
                string dataManagerDirName = info.Name;

                // Remove plugin.
                string dataManagerName = dataManagerDirName.Substring(0, dataManagerDirName.IndexOf("Plugin") - 1).ToUpper().Trim().Replace(" ", "_");

                return (modDataManagerEnums.DATAMANAGER_TYPE)Enum.Parse(typeof(modDataManagerEnums.DATAMANAGER_TYPE), dataManagerName);
            }
            catch (Exception e)
            {
                session.Log("Exception occurred in AddDataManagerFromFolder: " + modGeneral.GetExceptionText(e, 25));
            }
            return modDataManagerEnums.DATAMANAGER_TYPE._NONE_;
        }

        /// <summary>
        /// Lists the data managers whose plugin folders exist under TARGETDIR\DataManagers. A
        /// missing folder yields an empty list, and an exception yields null.
        /// </summary>
        private static List<modDataManagerEnums.DATAMANAGER_TYPE> GetDataManagersInUseFromFileSystem(Session session)
        {
            // Dont add standalone to this list, always add standalone as a data manager installed.
            List<modDataManagerEnums.DATAMANAGER_TYPE> listDataManagers = new List<modDataManagerEnums.DATAMANAGER_TYPE>();

            try
            {
                string targetDir = session["TARGETDIR"];
                string dataManagerPath = Path.Combine(targetDir, "DataManagers");

                // A null TARGETDIR makes Path.Combine throw before this check, so that case ends
                // in the catch and returns null rather than an empty list.
                if (!string.IsNullOrEmpty(targetDir) && Directory.Exists(dataManagerPath))
                {
                    // Get all directories.
                    foreach (string directory in Directory.GetDirectories(dataManagerPath))
                    {
                        // Try to extract datamanager from directory name.
                        modDataManagerEnums.DATAMANAGER_TYPE addedDataManager = AddDataManagerFromFolder(session, directory);

                        // Only add to the list if the extraction is a success.
                        if (addedDataManager != modDataManagerEnums.DATAMANAGER_TYPE._NONE_)
                        {
                            listDataManagers.Add(addedDataManager);
                        }
                    }
                }

            }
            catch
            {
                return null;
            }

            return listDataManagers;
        }

        /// <summary>
        /// Sets CHECKBOX properties for the data managers already in use, so that
        /// CheckDataManagerSelected later sees them as selected. Only an exception returns Failure.
        /// A null list returns Success with no checkbox set, and an empty list selects standalone
        /// only.
        /// </summary>
        [CustomAction]
        public static ActionResult GetDataManagersInUse(Session session)
        {
            session.Log("Begin GetDataManagersInUse");

            try
            {
                // GETDMS tells us this function actually worked as opposed to exiting out.
                session["GETDMS"] = "1";

                List<modDataManagerEnums.DATAMANAGER_TYPE> dataManagers = null;

                bool isModify = session["MaintenanceForm_Action"] == "Modify";
                int buildNumber = -1;

                if (!isModify)
                {
                    // OLDPRODUCTFOUND is used as the product code key under the Uninstall registry
                    // path. A Modify action skips this lookup and always uses the file system.
                    buildNumber = GetOldProductBuildNumberFromRegistry(session, session["OLDPRODUCTFOUND"]);
                }

                // Build 6800 reads folders. Build 6500, or -1 when no old product is found, reads
                // the database.
                bool useFileSystem = isModify || buildNumber >= NEW_INSTALL_BUILD_NUMBER;

                if (useFileSystem)
                {
                    dataManagers = GetDataManagersInUseFromFileSystem(session);
                }
                else
                {
                    dataManagers = GetDataManagersInUseFromDB();
                }

                // No error was found but we have failed to set up data managers for use, exit RDS.
                if (dataManagers == null)
                {
                    // A null result skips setting any checkbox, including standalone, but still
                    // lets the install continue.
                    return ActionResult.Success;
                }

                // No data managers found Install standalone only!
                if (dataManagers.Count == 0)
                {
                    session["CHECKBOXSTANDALONE"] = "1";
                    return ActionResult.Success;
                }

                // Set all data managers currently using the data manager to 1 aka CHECKBOX checked.
                foreach (modDataManagerEnums.DATAMANAGER_TYPE dataManager in dataManagers)
                {
                    // Uses the same naming rule as CheckDataManagerSelected, so the property it
                    // sets is the one that method later reads.
                    string checkboxProp = "CHECKBOX" + dataManager.ToString().ToUpper().Replace("_", "").Trim();
                    session[checkboxProp] = "1";
                }
            }
            catch
            {
                // Error occurred while retrieving Data managers in use,  Exit upgrade.
                return ActionResult.Failure;
            }

            return ActionResult.Success;
        }

        /// <summary>
        /// Reads its inputs from CustomActionData rather than from session properties. It fails if
        /// the install folder is missing or if any SDK or XPressEntry config file is absent, and it
        /// logs each failure reason.
        /// </summary>
        [CustomAction]
        public static ActionResult GenetecSetup(Session session)
        {
            try
            {
                string genetecSDKdir = session.CustomActionData["GENETEC_SDK_DIR"];
                string xpeDir = session.CustomActionData["XPEDir"];

                if (String.IsNullOrEmpty(xpeDir) || !System.IO.Directory.Exists(xpeDir))
                {
                    session.Log("TARGETDIR environment variable is not set.");
                    return ActionResult.Failure;
                }

                string newGenetec = System.IO.Path.Combine(genetecSDKdir, "Genetec.Sdk.dll");
                // Runs before the existence check, so a missing DLL throws here. The outer catch
                // then logs the exception message and returns Failure.
                System.Diagnostics.FileVersionInfo versionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(newGenetec);
                session.Log("Found Genetec SDK version: " + versionInfo.ProductMajorPart + "." + versionInfo.ProductMinorPart + "." + versionInfo.ProductBuildPart + "." + versionInfo.ProductPrivatePart); ;

                if (!System.IO.File.Exists(newGenetec))
                {
                    session.Log("Genetec.Sdk.dll not found in directory: " + genetecSDKdir + ". Please validate Genetec SDK installation.");
                    return ActionResult.Failure;
                }

                // Update DLL, 5.10 minor 10 conflicts with PLR 5.10
                try
                {
                    if (versionInfo.ProductMinorPart != 10)
                    {
                        // Overwrites the copy in the Genetec plugin folder of the install folder;
                        // the true argument allows replacing an existing file.
                        string destinationGenetec = System.IO.Path.Combine(xpeDir, "DataManagers", "Genetec Plugin", "Genetec.Sdk.dll");
                        System.IO.File.Copy(newGenetec, destinationGenetec, true);
                    }
                    else
                    {
                        session.Log("Not copying Genetec SDK DLL due to version 10");
                    }
                }
                catch (Exception ex)
                {
                    session.Log(ex.ToString());
                    return ActionResult.Failure;
                }

                string gSDKconfigPath = System.IO.Path.Combine(genetecSDKdir, "GenetecServerHost.exe.config");
                string clientConfigPath = System.IO.Path.Combine(xpeDir, "XPressEntryService.exe.config");
                string serverConfigPath = System.IO.Path.Combine(xpeDir, "XPressEntryServer.exe.config");
                if (!System.IO.File.Exists(gSDKconfigPath))
                {
                    session.Log("Genetec configuration files missing, please validate Genetec SDK installation.");
                    return ActionResult.Failure;
                }
                if (!System.IO.File.Exists(clientConfigPath) || !System.IO.File.Exists(serverConfigPath))
                {
                    session.Log("XPressEntry configuration files not installed.");
                    return ActionResult.Failure;
                }

                // The same element is used for both files. XLinq copies an element that already
                // has a parent when inserting it, so each file gets its own copy.
                XElement dependentAssembly = ExtractDependentAssembly(session, gSDKconfigPath);
                if (dependentAssembly != null)
                {
                    ReplaceDependentAssembly(session, serverConfigPath, dependentAssembly);
                    // ReplaceDependentAssembly only logs its own errors, so a failed update to
                    // either file still ends in Success.
                    ReplaceDependentAssembly(session, clientConfigPath, dependentAssembly);
                }
                else
                {
                    session.Log("Genetec configuration files missing, please validate Genetec SDK installation.");
                    return ActionResult.Failure;
                }
            }
            catch (Exception ex)
            {
                session.Log(ex.Message);
                return ActionResult.Failure;
            }

            return ActionResult.Success;
        }

        /// <summary>
        /// Finds the first dependentAssembly whose assemblyIdentity name is "genetec.sdk", compared
        /// case-insensitively. configuration and runtime are matched with no namespace, and
        /// assemblyBinding and its children in the asm.v1 namespace. A load error, or a
        /// dependentAssembly without an assemblyIdentity, is caught and returns null.
        /// </summary>
        private static XElement ExtractDependentAssembly(Session session, string configFile)
        {
            try
            {
                XDocument doc = XDocument.Load(configFile);
                XNamespace ns = "urn:schemas-microsoft-com:asm.v1";

                return doc.Descendants("configuration")
                    .Descendants("runtime")
                    .Descendants(ns + "assemblyBinding")
                    .Descendants(ns + "dependentAssembly")
                    .FirstOrDefault(d => d.Element(ns + "assemblyIdentity").Attribute("name")?.Value.ToLower() == "genetec.sdk");
            }
            catch (Exception ex)
            {
                session.Log($"Error reading {configFile}: {ex.Message}");
                return null;
            }
        }

        /// <summary>
        /// Swaps the matching Genetec dependentAssembly for the one from the SDK config, using the
        /// same lookup as ExtractDependentAssembly. Errors are logged but never reported to the
        /// caller.
        /// </summary>
        private static void ReplaceDependentAssembly(Session session, string configFile, XElement newDependentAssembly)
        {
            try
            {
                XDocument doc = XDocument.Load(configFile);
                XNamespace ns = "urn:schemas-microsoft-com:asm.v1";

                var existingDependentAssembly = doc.Descendants("configuration")
                    .Descendants("runtime")
                    .Descendants(ns + "assemblyBinding")
                    .Descendants(ns + "dependentAssembly")
                    .FirstOrDefault(d => d.Element(ns + "assemblyIdentity").Attribute("name")?.Value.ToLower() == "genetec.sdk");

                existingDependentAssembly?.ReplaceWith(newDependentAssembly);
                // Saves even when no matching element exists, so the file is rewritten unchanged
                // and "Updated" is still logged.
                doc.Save(configFile);

                session.Log($"Updated {configFile}");
            }
            catch (Exception ex)
            {
                session.Log($"Error updating {configFile}: {ex.Message}");
            }
        }
    }
}
