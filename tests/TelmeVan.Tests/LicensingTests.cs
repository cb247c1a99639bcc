/*
 * Checks that a fresh TelmeVanLicense is a demo that grants no feature, even after options are set
 * on it. It also checks that Initialize rejects an unreadable file and a missing path with two
 * different exceptions.
 */
using System.IO;
using TelmeVan.Licensing;
using Xunit;

namespace TelmeVan.Tests
{
    public class LicensingTests
    {
        [Fact]
        public void AnUnlicensedLicenseIsADemoWithNoFeaturesAndRefusesItsFile()
        {
            var folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            var file = Path.Combine(folder, "TelmeVanLicense.lf");
            File.WriteAllText(file, "not a licence");
            var license = new TelmeVanLicense();

            Assert.Equal(LicensingProductType.Demo, license.LicensingProductType);
            Assert.False(license.IsFeatureEnabled(LicensedFeature.Dashboard));
            // With no licence file read, nothing set on it grants a feature.
            license.ExpireMode = "N";
            license.SetUserOption((int)LicensedFeature.Dashboard, true);
            Assert.False(license.IsFeatureEnabled(LicensedFeature.Dashboard));
            // The file exists but holds plain text, so LicenseFileException is expected. The next
            // call names a file that was never written and expects LicenseFilePathException.
            Assert.Throws<LicenseFileException>(() => license.Initialize(file, "", file, "", file, ""));
            Assert.Throws<LicenseFilePathException>(() => license.Initialize(Path.Combine(folder, "missing.lf"), "", file, "", file, ""));
        }
    }
}
