/*
 * Calls GetAppLicenseInfo on the remote licensing services: the address comes from the application
 * settings, and the base client is given the contract type ILicensingServices and the name
 * LicensingServices.
 */
using System;
using TelmeVan.Licensing.Services;
using TelmeVan.Services;

namespace TelmeVan.Licensing
{
    /// <summary>The client of the remote licensing services (ILicensingServices at LicensingServicesUrl).</summary>
    public class LicensingClient : ServicesClientBase
    {
        public LicensingClient() : base(AppContext.One.Settings.LicensingServicesUrl) { }

        public override string ServicesName { get { return "LicensingServices"; } }

        public override Type ServicesType { get { return typeof(ILicensingServices); } }

        public AppLicenseInfo GetAppLicenseInfo()
        {
            // The operation's name goes to GetAssertedServices, and the result is cast to the
            // contract before the call is made.
            return ((ILicensingServices)GetAssertedServices("GetAppLicenseInfo")).GetAppLicenseInfo();
        }
    }
}
