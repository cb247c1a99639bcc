using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Web.Security;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using Xunit;

namespace TelmeVan.Access.Tests
{
    /// <summary>The signed-in user's preferences in the common preferences file.</summary>
    public class UserPreferencesTests
    {
        private static void SignIn(string name)
        {
            Thread.CurrentPrincipal = new RolePrincipal(new IDIdentity(name, Guid.NewGuid(), true, "Keystone", DateTime.MinValue, DateTime.MinValue, int.MinValue));
        }

        /// <summary>
        /// What one user sets is written to the file and read back for that user; another user
        /// reads the defaults until setting his own value, which leaves the first one's.
        /// </summary>
        [Fact]
        public void PreferencesAreSavedToTheFileAndReadBackForTheirUserOnly()
        {
            // Under Mono a RolePrincipal reads System.Web's configuration, which then takes over the
            // process's configuration (the WCF client endpoints too): this runs in its own domain.
            var domain = AppDomain.CreateDomain("UserPreferences", null, AppDomain.CurrentDomain.SetupInformation);
            try
            {
                domain.DoCallBack(SaveAndReadBack);
                Assert.Equal(new[] { "alice: 25 False True", "bob: 1 True", "alice: 25",
                        "alice LastTransactionsNumber 25", "alice CrossControllerTriggersConfirmation False", "bob LastTransactionsNumber 7" },
                    (string[])domain.GetData("ReadBack"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void SaveAndReadBack()
        {
            // The program's common data folder, which CommonDataPath makes when it is missing.
            var file = Path.Combine(TelmeVan.AppContext.CommonDataPath, "PremiSys.ini");
            File.Delete(file);
            try
            {
                SignIn("alice");
                var preferences = UserPreferencesManager.Instance();
                preferences.LastTransactionsNumber = 25;
                preferences.HasCrossControllerTriggersConfirmation = false;
                var alice = string.Format("alice: {0} {1} {2}", preferences.LastTransactionsNumber,
                    preferences.HasCrossControllerTriggersConfirmation, preferences.HasCrossControllerProceduresConfirmation);

                SignIn("bob");
                var bob = string.Format("bob: {0} {1}", preferences.LastTransactionsNumber, preferences.HasCrossControllerTriggersConfirmation);
                preferences.LastTransactionsNumber = 7;

                SignIn("alice");
                var aliceAgain = "alice: " + preferences.LastTransactionsNumber;
                var saved = new DataSet();
                saved.ReadXml(file);
                AppDomain.CurrentDomain.SetData("ReadBack", new[] { alice, bob, aliceAgain }.Concat(
                    saved.Tables["Setting"].Rows.Cast<DataRow>().Select(r => r["User"] + " " + r["Key"] + " " + r["Value"])).ToArray());
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
