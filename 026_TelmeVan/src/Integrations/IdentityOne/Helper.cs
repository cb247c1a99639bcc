/*
 * Finds an Identity One biometric enrollment client on this machine and launches it for one user.
 * A client counts as available only when the IdentityOne feature is licensed and a client
 * executable is found. The search runs in a fixed order: first a MorphoManager/BioBridge client
 * registered under the Identity One registry key, then a BioManager 9.1 client from a TelmeVan
 * registry value or two Program Files folders. Launching follows the same order. A MorphoManager
 * client receives the user's fields on its command line. A BioManager client receives the path of
 * an XML file holding the serialized user.
 */
namespace TelmeVan.Integrations.IdentityOne
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Text.RegularExpressions;

    using TelmeVan.Licensing;
    using TelmeVan.Premisys;

    using Microsoft.Win32;

    public static class Helper
    {
        /// <summary>
        /// The &amp;&amp; short-circuits, so the registry and disk are only probed when the feature
        /// is licensed. Either client being found is enough.
        /// </summary>
        public static bool IsAvailable()
        {
            return global::TelmeVan.AppContext.One.IsFeatureEnabled(LicensedFeature.IdentityOne)
                && (!string.IsNullOrEmpty(GetMorphoManagerInstallPathFromRegistry()) || !string.IsNullOrEmpty(GetBioManagerEmbeddedEnrollmentClientPath()));
        }

        /// <summary>
        /// Three candidates are tried in turn: the registry value, then the Enterprise 9.1 folder,
        /// then the Professional 9.1 folder. An empty registry value fails File.Exists and falls
        /// through to the folders. Returns an empty string when no candidate exists.
        /// </summary>
        public static string GetBioManagerEmbeddedEnrollmentClientPath()
        {
            string result = GetBioManagerInstallPathFromRegistry();

            if (File.Exists(result))
            {
                return result;
            }

            // For a 32-bit process on a 64-bit OS this folder resolves to the x86 Program Files
            // folder, so the result depends on process bitness.
            string programFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
            result = Path.Combine(Path.Combine(programFiles, "Identity One\\BioManager Enterprise 9.1\\Client"), "ID1.ECP4.BioManager91.EmbeddedEnrollmentClient.exe");

            if (File.Exists(result))
            {
                return result;
            }

            result = Path.Combine(Path.Combine(programFiles, "Identity One\\BioManager Professional 9.1\\Client"), "ID1.ECP4.BioManager91.EmbeddedEnrollmentClient.exe");

            if (File.Exists(result))
            {
                return result;
            }

            return string.Empty;
        }

        /// <summary>
        /// Reads HKLM\SOFTWARE\TelmeVan\PremiSys value BioManagerClientPath. Returns an empty
        /// string when any key along the way or the value itself is missing. The path is not
        /// checked here; the caller tests it with File.Exists.
        /// </summary>
        private static string GetBioManagerInstallPathFromRegistry()
        {
            string embeddedEnrollmentClientPath = string.Empty;

            // On a 64-bit OS the 64-bit view is opened explicitly, so SOFTWARE is not silently
            // redirected for a 32-bit process.
            RegistryKey reg = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, Environment.Is64BitOperatingSystem ? RegistryView.Registry64 : RegistryView.Registry32);
            RegistryKey regKey = reg.OpenSubKey("SOFTWARE");

            if (regKey != null)
            {
                RegistryKey idKey = regKey.OpenSubKey("TelmeVan");
                if (idKey != null)
                {
                    RegistryKey premiSysLegacyKey = idKey.OpenSubKey("PremiSys");
                    if (premiSysLegacyKey != null)
                    {
                        var valueObj = premiSysLegacyKey.GetValue("BioManagerClientPath", string.Empty);
                        embeddedEnrollmentClientPath = valueObj.ToString();
                    }
                }
            }

            return embeddedEnrollmentClientPath;
        }

        /// <summary>
        /// Reads HKLM\SOFTWARE\Identity One value ID1.BioBridge1Enrollment1, going through
        /// Wow6432Node on a 64-bit OS. Returns an empty string when a key or the value is missing.
        /// Returns the stored path when that file exists. Otherwise it tries two rewritten paths in
        /// order and returns null when neither exists. IsAvailable and
        /// LaunchEmbeddedEnrollmentClient treat empty and null alike.
        /// </summary>
        private static string GetMorphoManagerInstallPathFromRegistry()
        {
            string enrollmentClientPath = string.Empty;

            RegistryKey reg = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, Environment.Is64BitOperatingSystem ? RegistryView.Registry64 : RegistryView.Registry32);
            RegistryKey regSoftware = reg.OpenSubKey("SOFTWARE");

            if (regSoftware == null)
            {
                return enrollmentClientPath;
            }

            // The base key was opened in the 64-bit view, so the 32-bit registry area has to be
            // reached explicitly through Wow6432Node.
            if (Environment.Is64BitOperatingSystem)
            {
                regSoftware = regSoftware.OpenSubKey("Wow6432Node");

                if (regSoftware == null)
                {
                    return enrollmentClientPath;
                }
            }

            RegistryKey regIdentityOneKey = regSoftware.OpenSubKey("Identity One");

            if (regIdentityOneKey == null)
            {
                return enrollmentClientPath;
            }

            var valueObj = regIdentityOneKey.GetValue("ID1.BioBridge1Enrollment1", string.Empty);
            enrollmentClientPath = valueObj.ToString();

            // An empty value means nothing is registered and is passed back unchanged rather than
            // rewritten.
            if (File.Exists(enrollmentClientPath) || string.IsNullOrEmpty(enrollmentClientPath))
            {
                return enrollmentClientPath;
            }

            // For backwards compatibility with v1.08 or before, if the default path does not exist then change the path to account for the new MorphoManager directory
            enrollmentClientPath = UpdatePathForMorphoManager(enrollmentClientPath);

            if (File.Exists(enrollmentClientPath))
            {
                return enrollmentClientPath;
            }

            // In v1.08 or before The path to exe was incorrect and need to use the new corrected path
            enrollmentClientPath = UpdateExeForEnrollmentClient(enrollmentClientPath);

            if (!File.Exists(enrollmentClientPath))
            {
                return null;
            }

            return enrollmentClientPath;
        }

        /// <summary>
        /// The unescaped dot matches any character, so "ECP4" plus any one character plus following
        /// word characters is replaced. For example, ...\ECP4.BioBridge\Client\x.exe becomes
        /// ...\ECP4.MorphoManager\Client\x.exe. Every match in the path is rewritten.
        /// </summary>
        private static string UpdatePathForMorphoManager(string path)
        {
            Regex regEx = new Regex(@"(ECP4.)(\w+)");
            return regEx.Replace(path, "ECP4.MorphoManager");
        }

        /// <summary>
        /// Word characters, any one character, then "exe" are replaced, e.g. ...\Client\Enroll.exe
        /// becomes ...\Client\BioBridgeEnrollmentClient.exe. Because \w excludes backslashes, only
        /// the file-name part is matched.
        /// </summary>
        private static string UpdateExeForEnrollmentClient(string path)
        {
            Regex regEx = new Regex(@"(\w+)(.exe)");
            return regEx.Replace(path, "BioBridgeEnrollmentClient.exe");
        }

        /// <summary>
        /// Doubles any backslashes that precede a quote, escapes the quote, and doubles trailing
        /// backslashes, so the text stays one argument inside surrounding quotes. For example, a\"b
        /// becomes a\\\"b, and c\ becomes c\\.
        /// </summary>
        private static string EscapeQuotedArgument(string value)
        {
            string escaped = Regex.Replace(value, @"(\\*)""", @"$1$1\""");
            return Regex.Replace(escaped, @"(\\+)$", @"$1$1");
        }

        /// <summary>
        /// ExternalSystemID becomes the BioBridge user ID and the grouping is fixed to Default.
        /// WiegandUserValue1 is used for both the display identifier and the Wiegand value. Empty
        /// names become a single space, so each quoted name argument is never empty.
        /// </summary>
        private static int LaunchMorphoManagerClient(User user, string filePath, bool waitForProcessToExit)
        {
            var process = new Process()
            {
                StartInfo = new ProcessStartInfo
                {
                    Arguments = string.Format("/BioBridgeUserID: {0} /BioBridgeGroupingNameArray: Default /DisplayIdentifier: {1} /FirstName: \"{2}\" /LastName: \"{3}\" /WiegandUserValue1: {1}", user.ExternalSystemID, user.WiegandUserValue1, EscapeQuotedArgument(!string.IsNullOrEmpty(user.FirstName) ? user.FirstName : " "), EscapeQuotedArgument(!string.IsNullOrEmpty(user.LastName) ? user.LastName : " ")),
                    FileName = filePath,
                    UseShellExecute = false,
                    WorkingDirectory = Path.GetDirectoryName(filePath)
                }
            };

            // If the caller does not wait, or Start reports that no process was started, 0 is
            // returned without any knowledge of the client's outcome.
            if (process.Start() && waitForProcessToExit)
            {
                process.WaitForExit();
                return process.ExitCode;
            }

            return 0;
        }

        /// <summary>
        /// Launches the BioManager embedded enrollment client, with the specific user data loaded (the xml provided).
        /// </summary>
        public static int LaunchEmbeddedEnrollmentClient(User user, string userFilename)
        {
            // This overload always waits for the client to exit, so its exit code is returned.
            return LaunchEmbeddedEnrollmentClient(user, userFilename, true);
        }

        /// <summary>
        /// Launches the BioManager embedded enrollment client, with the specific user data loaded (the xml provided).
        /// </summary>
        /// <param name="user">User object which will be populated in BioManager</param>
        /// <param name="userFilename">The name of the xml file containing the user's info (serialized User) for the client to read</param>
        /// <param name="waitForProcessToExit">Whether or not to wait for the embedded enrollment process to exit</param>
        /// <returns>The process's exit code.  Any non-zero value indicates an error.</returns>
        [Localizable(false)]
        public static int LaunchEmbeddedEnrollmentClient(User user, string userFilename, bool waitForProcessToExit)
        {
            int returnVal = 0;

            // MorphoManager takes precedence. On that branch userFilename is not used; the user's
            // fields travel on the command line instead.
            var enrollmentClientPath = GetMorphoManagerInstallPathFromRegistry();

            if (!string.IsNullOrEmpty(enrollmentClientPath))
            {
                returnVal = LaunchMorphoManagerClient(user, enrollmentClientPath, waitForProcessToExit);
            }
            else
            {
                // Reached only when no MorphoManager client path was found.
                enrollmentClientPath = GetBioManagerEmbeddedEnrollmentClientPath();

                var process = new Process()
                {
                    StartInfo = new ProcessStartInfo
                    {
                        Arguments = (userFilename.StartsWith("\"") && userFilename.EndsWith("\"")) ? userFilename : string.Format("\"{0}\"", userFilename),
                        FileName = enrollmentClientPath,
                        UseShellExecute = false,
                        WorkingDirectory = Path.GetDirectoryName(enrollmentClientPath)
                    }
                };

                if (process.Start() && waitForProcessToExit)
                {
                    process.WaitForExit();
                    returnVal = process.ExitCode;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Launches the BioManager embedded enrollment client, with the user data loaded.
        /// </summary>
        /// <param name="user">User to export settings for and launch the enrollment client with.</param>
        /// <returns>The process's exit code.  Any non-zero value indicates an error.</returns>
        [Localizable(false)]
        public static int LaunchEmbeddedEnrollmentClient(User user)
        {
            if (user == null)
            {
                throw new ArgumentNullException("user");
            }

            int returnVal;

            // save user to a file (Identity One will also use the file)
            string userFilename = Path.Combine(Path.GetTempPath(), string.Format("{0:N}.xml", Guid.NewGuid()));
            user.SaveToFile(userFilename);

            try
            {
                // It waits for the client to exit so the file is not deleted while the client may
                // still be reading it.
                returnVal = LaunchEmbeddedEnrollmentClient(user, userFilename, true);
            }
            finally
            {
                // Runs even when launching throws, so the temp file is removed in every case.
                File.Delete(userFilename);
            }

            return returnVal;
        }
    }
}
