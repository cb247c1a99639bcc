using System;
using SKCLNET;

namespace TorviTra.Licensing
{
    /// <summary>
    /// The Elmebex video plug-in's licence file, on the licence-file component that TelmeVan's
    /// licensing uses: demo or activated, the trial days left and the seats.
    /// </summary>
    public class VideoLicenseFile : LFile
    {
        /// <summary>The password must be set before the file is opened.</summary>
        public void Initialize(string licenseFilePath, string licenseFilePassword)
        {
            LFPassword = licenseFilePassword;
            LFName = licenseFilePath;
        }

        /// <summary>Whole days until the trial's expiry date; 0 when no date is set or it has passed.</summary>
        public int DaysLeft =>
            DateTime.TryParse(ExpireDateSoft, out DateTime expiry) ? Math.Max(0, (expiry.Date - DateTime.Today).Days) : 0;
    }
}
