using System;
using System.IO;
using Solrovia.GMS_API;
using Solrovia.GMS_API.APIClient;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Operators;
using Xunit;

namespace ApiClient.Tests
{
	public class LicenceTests : IGmsEnvironmentInfoProvider
	{
		private readonly string m_share = Path.Combine(Path.GetTempPath(), "gms-licence-" + Guid.NewGuid().ToString("N"));

		public GMS_DB_ServerAndDatabaseNames GetServerAndDatabaseNames() { return new GMS_DB_ServerAndDatabaseNames("127.0.0.1", "GMS"); }
		public string GetActivationUrlOfActiveGmsServer() { return "127.0.0.1"; }
		public string GetGmsFolderName() { return m_share; }

		[Fact]
		public void TheApiIsRefusedWithoutALicenceThatGrantsIt()
		{
			Directory.CreateDirectory(Path.Combine(m_share, "Customer"));
			API_AppServices.SetGmsEnvironmentInfoProvider(this);

			// No License.dat on the share.
			Assert.Equal(License.tGmsLicenseValidity.GmsLicenseInvalid, License.CheckGmsLicence());

			// A licence file that withholds the API.
			File.WriteAllText(Path.Combine(m_share, "Customer", "License.dat"), "LICENCEDTO=Test site\r\ngmsapi=n\r\n");
			Assert.Equal(License.tGmsLicenseValidity.GmsLicenseInvalid, License.CheckGmsLicence());

			// A temporary licence whose day has passed.
			File.WriteAllText(Path.Combine(m_share, "Customer", "License.dat"), "LICENCEDTO=Test site\r\ngmsapi=31/12/2000\r\n");
			Assert.Equal(License.tGmsLicenseValidity.GmsLicenseExpired, License.CheckGmsLicence());

			// The client context is refused to an operator who has not logged in.
			Exception refused = Assert.Throws<Exception>(() => new APIClientContext(new GMSOperator("alice", "secret"), "tests"));
			Assert.Contains("logged in", refused.Message);
		}
	}
}
