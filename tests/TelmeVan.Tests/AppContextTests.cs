using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using TelmeVan.Settings;
using TelmeVan.Utilities;
using Xunit;

// Mono's test host crashed now and then when this test's socket server ran beside the other classes: they run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TelmeVan.Tests
{
    public class AppContextTests
    {
        /// <summary>
        /// The settings come from the LocalConfig section of an XML configuration file; the system
        /// database that they name is a port on 127.0.0.1 that hangs up at once, so initialisation
        /// stops there.
        /// </summary>
        [Fact]
        public void InitializeReadsTheXmlSectionThenReportsTheUnreachableDatabase()
        {
            var hangUp = new TcpListener(IPAddress.Loopback, 0);
            hangUp.Start();
            Task.Run(() => { while (true) hangUp.AcceptTcpClient().Close(); });
            var server = "127.0.0.1," + ((IPEndPoint)hangUp.LocalEndpoint).Port;
            var path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".config");
            File.WriteAllText(path, @"<?xml version=""1.0"" encoding=""utf-8""?>
<configuration>
  <configSections>
    <section name=""LocalConfig"" type=""TelmeVan.Settings.KeystoneSettingsConfigurationSection, TelmeVan"" />
  </configSections>
  <LocalConfig>
    <ArrayOfEntry>
      <add key=""SystemDB_Server"" value=""" + server + @""" />
      <add key=""SystemDB_Database"" value=""PremiSysTest"" />
      <add key=""SystemDB_UserName"" value=""" + RijndaelEncrypt.EncryptString("tester") + @""" />
      <add key=""SystemDB_Password"" value=""" + RijndaelEncrypt.EncryptString("secret") + @""" />
      <add key=""DatabaseReadConfigValueRetries"" value=""0"" />
      <add key=""DatabaseReadConfigValueTimeBetweenAttempts_millisec"" value=""0"" />
    </ArrayOfEntry>
  </LocalConfig>
</configuration>");

            var error = Assert.Throws<AppSettingsInitializationException>(() => ((AppContext)AppContext.One).Initialize(path));

            Assert.Contains(server + ";PremiSysTest;tester", error.Message);
            Assert.DoesNotContain("secret", error.Message);
            Assert.False(AppContext.One.IsInitialized);
        }
    }
}
