/*
 * Overrides PremisysLicense so the reported level is Pro regardless of any license file.
 */
using System;
using TelmeVan.Types;
using TelmeVan.Settings;

namespace TelmeVan.Licensing
{
    [Serializable]
    public class PremisysLicenseStub : PremisysLicense
    {
        public override PremisysLevel PremisysLevel { get { return PremisysLevel.Pro; } }
     
    }
}
