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
            Thread.CurrentPrincipal = new RolePrincipal(new IDIdentity(name, Guid.NewGuid()));
        }

        /// <summary>
        /// What one user sets is written to the file and read back for that user; another user
        /// reads the defaults until setting his own value, which leaves the first one's.
        /// </summary>
        [Fact]
        public void PreferencesAreSavedToTheFileAndReadBackForTheirUserOnly()
        {
            // The program's common data folder, which CommonDataPath makes when it is missing.
            var file = Path.Combine(TelmeVan.AppContext.CommonDataPath, "PremiSys.ini");
            File.Delete(file);
            var principal = Thread.CurrentPrincipal;
            try
            {
                SignIn("alice");
                var preferences = UserPreferencesManager.Instance();
                preferences.LastTransactionsNumber = 25;
                preferences.HasCrossControllerTriggersConfirmation = false;

                Assert.Equal(25, preferences.LastTransactionsNumber);
                Assert.False(preferences.HasCrossControllerTriggersConfirmation);
                Assert.True(preferences.HasCrossControllerProceduresConfirmation);

                SignIn("bob");
                Assert.Equal(1, preferences.LastTransactionsNumber);
                Assert.True(preferences.HasCrossControllerTriggersConfirmation);
                preferences.LastTransactionsNumber = 7;

                SignIn("alice");
                Assert.Equal(25, preferences.LastTransactionsNumber);
                var saved = new DataSet();
                saved.ReadXml(file);
                Assert.Equal(new[] { "alice LastTransactionsNumber 25", "alice CrossControllerTriggersConfirmation False", "bob LastTransactionsNumber 7" },
                    saved.Tables["Setting"].Rows.Cast<DataRow>().Select(r => r["User"] + " " + r["Key"] + " " + r["Value"]).ToArray());
            }
            finally
            {
                Thread.CurrentPrincipal = principal;
                File.Delete(file);
            }
        }
    }
}
