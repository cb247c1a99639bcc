/*
 * Runs the installer custom actions in CustomActions against sessions built from NAME=value
 * strings, then checks the properties, files and configs they leave behind. Each test first sets
 * up real machine state: temp folders, the GSC_SDK environment variable, an Uninstall registry key
 * under HKLM with a DisplayVersion, the static connection fields of modDatabase, and the global
 * INI. The finally blocks delete the key, clear the variable and restore the INI. The
 * DisplayVersion decides which path GetDataManagersInUse is expected to take: a newer build reads
 * the plug-in folders under TARGETDIR, and an older one reads the database the global INI points
 * to.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using CustomActionDM;
using DataManagerBase;
using Microsoft.Deployment.WindowsInstaller;
using Microsoft.Win32;
using Ralvaria.DatabaseSync;
using Ralvaria.Utilities;
using XPressEntry;
using Xunit;

// The custom actions run on sessions of the Windows Installer stand-in (stubs/msi): the test sets
// the properties the installer would, runs the action and reads back what it set.
public class CustomActionsTests
{
    /// <summary>
    /// Handle counter shared by all tests. Because NewSession pre-increments it, the first session
    /// gets handle 1 and every later session gets a new value, so no two sessions in a run share a
    /// handle.
    /// </summary>
    private static int s_lastHandle;

    private static Session NewSession(params string[] properties)
    {
        Session session = Session.FromHandle((IntPtr)(++s_lastHandle), true);
        // Splitting with a count of 2 cuts only at the first '='. So
        // "CustomActionData=GENETEC_SDK_DIR=...;XPEDir=..." becomes the name CustomActionData with
        // everything after it as the value. A string with no '=' gives a one-element array, and
        // property[1] throws.
        foreach (string[] property in properties.Select(p => p.Split(new[] { '=' }, 2)))
            session[property[0]] = property[1];
        return session;
    }

    private static string NewFolder()
    {
        string folder = Path.Combine(Path.GetTempPath(), "xpe_ca_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        return folder;
    }

    [Fact]
    public void CheckDataManagerSelected_StandaloneClearsTheDataManagerBoxesAndAnyBoxIsValid()
    {
        // Standalone is ticked together with both data-manager boxes, so the action must clear
        // CHECKBOXGENETEC and CHECKBOXDMAMAG and still set VALID to "1".
        using (Session standalone = NewSession("CHECKBOXSTANDALONE=1", "CHECKBOXGENETEC=1", "CHECKBOXDMAMAG=1"))
        {
            Assert.Equal(ActionResult.Success, CustomActions.CheckDataManagerSelected(standalone));
            Assert.Equal("1", standalone["VALID"]);
            Assert.Equal("", standalone["CHECKBOXGENETEC"]);
            Assert.Equal("", standalone["CHECKBOXDMAMAG"]);
        }
        using (Session genetecOnly = NewSession("CHECKBOXGENETEC=1"))
        {
            Assert.Equal(ActionResult.Success, CustomActions.CheckDataManagerSelected(genetecOnly));
            Assert.Equal("1", genetecOnly["VALID"]);
            Assert.Equal("1", genetecOnly["CHECKBOXGENETEC"]);
        }
        // With no box ticked, VALID becomes "0"; only the property is checked here, not the
        // returned result.
        using (Session nothing = NewSession())
        {
            CustomActions.CheckDataManagerSelected(nothing);
            Assert.Equal("0", nothing["VALID"]);
        }
    }

    [Fact]
    public void GenetecSDKExists_TakesTheSdkFolderOfGSC_SDKOnlyWhenItHoldsTheHostConfig()
    {
        string sdk = NewFolder();
        try
        {
            // A process-level variable, so the action reads it in this same process; the finally
            // block clears it so later tests never see this folder.
            Environment.SetEnvironmentVariable("GSC_SDK", sdk);
            using (Session withoutConfig = NewSession())
            {
                // The folder exists but holds no GenetecServerHost.exe.config, so the property
                // gets the literal "false" instead of the path.
                CustomActions.GenetecSDKExists(withoutConfig);
                Assert.Equal("false", withoutConfig["GENETEC_SDK_DIR"]);
            }
            File.WriteAllText(Path.Combine(sdk, "GenetecServerHost.exe.config"), "<configuration />");
            using (Session found = NewSession())
            {
                Assert.Equal(ActionResult.Success, CustomActions.GenetecSDKExists(found));
                Assert.Equal(sdk, found["GENETEC_SDK_DIR"]);
            }
            // Setting null deletes the variable, which covers the case where GSC_SDK is not
            // defined at all.
            Environment.SetEnvironmentVariable("GSC_SDK", null);
            using (Session noVariable = NewSession())
            {
                CustomActions.GenetecSDKExists(noVariable);
                Assert.Equal("false", noVariable["GENETEC_SDK_DIR"]);
            }
        }
        finally
        {
            Environment.SetEnvironmentVariable("GSC_SDK", null);
        }
    }

    /// <summary>Registers an installed XPressEntry of the given version, as its installer leaves it in the Uninstall key.</summary>
    private static string RegisterOldProduct(string displayVersion)
    {
        string productCode = "{" + Guid.NewGuid().ToString().ToUpper() + "}";
        using (RegistryKey key = Registry.LocalMachine.CreateSubKey(@"Software\Microsoft\Windows\CurrentVersion\Uninstall\" + productCode))
            key.SetValue("DisplayVersion", displayVersion);
        return productCode;
    }

    /// <summary>
    /// Passing false turns a missing key into a no-op rather than an exception, so the finally
    /// blocks can call this unconditionally.
    /// </summary>
    private static void UnregisterOldProduct(string productCode) =>
        Registry.LocalMachine.DeleteSubKeyTree(@"Software\Microsoft\Windows\CurrentVersion\Uninstall\" + productCode, false);

    [Fact]
    public void GetDataManagersInUse_UpgradeFromANewBuildTicksThePluginFoldersOfTheProgram()
    {
        string programFolder = NewFolder();
        // Only the "Genetec Plugin" folder maps to a box; "Unknown Plugin" must be ignored rather
        // than ticking anything or failing the action.
        Directory.CreateDirectory(Path.Combine(programFolder, "DataManagers", "Genetec Plugin"));
        Directory.CreateDirectory(Path.Combine(programFolder, "DataManagers", "Unknown Plugin"));
        // This test expects DisplayVersion 5.2.6800.1 to count as a new build, so the action takes
        // its boxes from the folders under TARGETDIR.
        string productCode = RegisterOldProduct("5.2.6800.1");
        try
        {
            using (Session session = NewSession("TARGETDIR=" + programFolder, "OLDPRODUCTFOUND=" + productCode))
            {
                Assert.Equal(ActionResult.Success, CustomActions.GetDataManagersInUse(session));
                Assert.Equal("1", session["GETDMS"]);
                Assert.Equal("1", session["CHECKBOXGENETEC"]);
                Assert.Equal("", session["CHECKBOXSTANDALONE"]);
            }
            Directory.Delete(Path.Combine(programFolder, "DataManagers"), true);
            Directory.CreateDirectory(Path.Combine(programFolder, "DataManagers"));
            // This session has no OLDPRODUCTFOUND; a Modify from the maintenance dialog, with an
            // empty DataManagers folder, is expected to fall back to standalone.
            using (Session noPlugins = NewSession("TARGETDIR=" + programFolder, "MaintenanceForm_Action=Modify"))
            {
                CustomActions.GetDataManagersInUse(noPlugins);
                Assert.Equal("1", noPlugins["CHECKBOXSTANDALONE"]);
            }
        }
        finally
        {
            UnregisterOldProduct(productCode);
        }
    }

    [Fact]
    public void GetDataManagersInUse_UpgradeFromAnOlderBuildReadsTheDataManagersFromTheDatabaseOfTheGlobalIni()
    {
        // The database the server works on, made by the database tool, with two data managers set up.
        string database = Path.Combine(NewFolder(), "xpress_entry_sample.db3");
        // CreateDatabaseTables works on these static fields, so they must be set before it is
        // called, and they stay set for the rest of the run.
        modDatabase.g_sConn = "Data Source=" + database + ";";
        modDatabase.g_iConnType = modDatabase.DB_TYPES.SQLITE;
        string sErr = "";
        Assert.True(XPressEntryDatabaseTool.modDatabaseXPE.CreateDatabaseTables(ref sErr, null, false), sErr);
        var db = new cDb(modDatabase.g_sConn, cDb.GetDbConnNameType(modDatabase.DB_TYPES.SQLITE));
        // Two enabled entries, one per data-manager type, which should come back as
        // CHECKBOXGENETEC and CHECKBOXDMAMAG.
        new cProgramSettings(db).DataManagerSettingsList = new List<Hashtable>
        {
            new Hashtable { ["data_manager_type"] = modDataManagerEnums.DATAMANAGER_TYPE.GENETEC, ["enable_data_manager"] = true },
            new Hashtable { ["data_manager_type"] = modDataManagerEnums.DATAMANAGER_TYPE.DM_AMAG, ["enable_data_manager"] = true },
        };

        // Its location in the global INI of the machine, where the installer looks; a user's INI is put back afterwards.
        string iniFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ralvaria", "XPressEntry");
        string iniFile = Path.Combine(iniFolder, XPressEntryDatabaseTool.modGlobaXPElINI.GLOBAL_INI_FILE_NAME);
        // The bytes of an existing INI are kept so the finally block can put them back; null means
        // there was none, and the test's file is deleted instead.
        byte[] usersIni = File.Exists(iniFile) ? File.ReadAllBytes(iniFile) : null;
        // 5.1.6000.3 is the older build, which sends the action to the database instead of the
        // plug-in folders.
        string productCode = RegisterOldProduct("5.1.6000.3");
        try
        {
            Assert.True(XPressEntryDatabaseTool.modGlobaXPElINI.SaveGlobalINIValuesFromHT(ref sErr, iniFolder,
                new Hashtable { ["ConnectionString"] = modDatabase.g_sConn, ["ConnectionType"] = (int)modDatabase.DB_TYPES.SQLITE }), sErr);
            // TARGETDIR is a fresh empty folder, so the ticked boxes can only come from the
            // database read through the INI.
            using (Session session = NewSession("TARGETDIR=" + NewFolder(), "OLDPRODUCTFOUND=" + productCode))
            {
                Assert.Equal(ActionResult.Success, CustomActions.GetDataManagersInUse(session));
                Assert.Equal("1", session["CHECKBOXGENETEC"]);
                Assert.Equal("1", session["CHECKBOXDMAMAG"]);
                Assert.Equal("", session["CHECKBOXSTANDALONE"]);
            }
        }
        finally
        {
            UnregisterOldProduct(productCode);
            if (usersIni != null) File.WriteAllBytes(iniFile, usersIni); else File.Delete(iniFile);
        }
    }

    private static string BindingConfig(string newVersion) =>
        "<configuration><runtime><assemblyBinding xmlns=\"urn:schemas-microsoft-com:asm.v1\">" +
        "<dependentAssembly><assemblyIdentity name=\"System.Web.Http\" publicKeyToken=\"31bf3856ad364e35\" /><bindingRedirect oldVersion=\"0.0.0.0-5.2.7.0\" newVersion=\"5.2.7.0\" /></dependentAssembly>" +
        "<dependentAssembly><assemblyIdentity name=\"Genetec.Sdk\" publicKeyToken=\"9ca0f3f8c1b3d6b0\" /><bindingRedirect oldVersion=\"0.0.0.0-" + newVersion + "\" newVersion=\"" + newVersion + "\" /></dependentAssembly>" +
        "</assemblyBinding></runtime></configuration>";

    private static string GenetecRedirect(string configFile)
    {
        // The assemblyBinding element declares this default namespace, so every element under it
        // must be looked up with it, or Descendants finds nothing.
        XNamespace ns = "urn:schemas-microsoft-com:asm.v1";
        // Single throws unless exactly one entry names Genetec.Sdk, so a rewrite that duplicates
        // the entry fails the test.
        return XDocument.Load(configFile).Descendants(ns + "dependentAssembly")
            .Single(d => d.Element(ns + "assemblyIdentity").Attribute("name").Value == "Genetec.Sdk")
            .Element(ns + "bindingRedirect").Attribute("newVersion").Value;
    }

    [Fact]
    public void GenetecSetup_CopiesTheSdkIntoThePluginAndItsBindingRedirectIntoBothProgramConfigs()
    {
        string sdk = NewFolder(), xpe = NewFolder();
        File.WriteAllText(Path.Combine(sdk, "Genetec.Sdk.dll"), "the installed SDK");
        File.WriteAllText(Path.Combine(sdk, "GenetecServerHost.exe.config"), BindingConfig("5.11.0.0"));
        Directory.CreateDirectory(Path.Combine(xpe, "DataManagers", "Genetec Plugin"));
        File.WriteAllText(Path.Combine(xpe, "DataManagers", "Genetec Plugin", "Genetec.Sdk.dll"), "the plug-in's SDK");
        File.WriteAllText(Path.Combine(xpe, "XPressEntryServer.exe.config"), BindingConfig("5.8.0.0"));
        File.WriteAllText(Path.Combine(xpe, "XPressEntryService.exe.config"), BindingConfig("5.8.0.0"));

        using (Session session = NewSession("CustomActionData=GENETEC_SDK_DIR=" + sdk + ";XPEDir=" + xpe))
            Assert.Equal(ActionResult.Success, CustomActions.GenetecSetup(session));

        // The plug-in's own Genetec.Sdk.dll must have been overwritten by the one from the SDK
        // folder.
        Assert.Equal("the installed SDK", File.ReadAllText(Path.Combine(xpe, "DataManagers", "Genetec Plugin", "Genetec.Sdk.dll")));
        Assert.Equal("5.11.0.0", GenetecRedirect(Path.Combine(xpe, "XPressEntryServer.exe.config")));
        Assert.Equal("5.11.0.0", GenetecRedirect(Path.Combine(xpe, "XPressEntryService.exe.config")));

        // An XPEDir that points to a folder that does not exist must make the action return
        // Failure.
        using (Session noProgram = NewSession("CustomActionData=GENETEC_SDK_DIR=" + sdk + ";XPEDir=" + Path.Combine(xpe, "missing")))
            Assert.Equal(ActionResult.Failure, CustomActions.GenetecSetup(noProgram));
    }
}
