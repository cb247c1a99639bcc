using System;
using System.ComponentModel;
using TelmeVan.Settings;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// A license for the optional Level 3 PreforMax (Premisys)
    /// software.
    /// </summary>
    /// <remarks>
    /// License is always Ez Trial.
    /// <para>
    /// Always set seed codes correctly BEFORE accessing the 
    /// license file.
    /// </para>
    /// </remarks>
    [Serializable]
    public class PremisysLicense : CountableLicenseBase
    {
        #region Constructor

        /// <summary>
        /// Create an instance of <see cref="PremisysLicense"/>.
        /// </summary>
        public PremisysLicense()
        {
            // Sets the seed codes and prefix before any property reads the licence file.
            this.InitializeComponent();
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets the type of PreforMax (Premisys) software 
        /// licensed.
        /// </summary>
        /// <exception cref="LicenseFileContentException">
        /// Thrown if value read from license file and converted
        /// to <see cref="TelmeVan.Settings.PremisysLevel"/>
        /// has type mismatch, or is null.
        /// </exception>
        public virtual PremisysLevel PremisysLevel
        {
            get
            {
                string stringProduct = GetUserString(1);

                // User string 1 holds the tier. A null or empty value means no tier was recorded.
                if (string.IsNullOrEmpty(stringProduct))
                {
                    throw new LicenseFileContentException(
                        Resource.LicenseFilePremiSysLevelInvalid);
                }
                try
                {
                    // Enum.Parse accepts either a member name or a numeric string. A number with
                    // no matching member still parses and is returned as is.
                    return (PremisysLevel)Enum.Parse(
                        typeof(PremisysLevel), stringProduct);
                }
                catch (OverflowException ex)
                {
                    // An overflow happens when a numeric string is out of range for the enum's
                    // underlying type. It is rethrown as a licence-file error, with the original
                    // exception kept as the inner exception.
                    throw new LicenseFileContentException(
                        Resource.LicenseFilePremiSysLevelInvalid,
                        ex);
                }
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Set SEMAPHORE helper functions to valid values 
        /// for this product.
        /// </summary>
        /// <param name="tcodeResult">
        /// Value returned by calling a specific SEMAPHORE
        /// function.</param>
        /// <returns>
        /// <see langword="true" /> if feature set is what this
        /// particular license object is set to.
        /// </returns>
        public override bool IsFeatureSetResultValid(int tcodeResult)
        {
            // Only tier codes 2, 3 and 6 are accepted. Any other code, including zero or a
            // negative value, is rejected.
            switch (tcodeResult)
            {
                case 2:
                case 3:
                case 6:
                    return ((tcodeResult == 2) ||
                            (tcodeResult == 3) ||
                            (tcodeResult == 6));
                default:
                    return false;
            }
        }

        /// <summary>
        /// Sets SEMAPHORE helper functions to valid values 
        /// for this product.
        /// </summary>
        /// <param name="tcodeResult">
        /// Value returned by calling a specific SEMAPHORE function.
        /// </param>
        /// <returns>
        /// <see langword="true" /> if value returned matches
        /// number of clients returned by SEMAPHORE.
        /// </returns>
        public override bool IsNumberOfClientsResultValid(int tcodeResult)
        {
            // Only client-count code 4 is accepted.
            return tcodeResult == 4;
        }

        #endregion

        #region Private methods
        /// <summary>
        /// Throws a <see cref="LicenseFileException"/> exception.
        /// </summary>
        /// <remarks>
        /// Responds do LFile.Error events.
        /// </remarks>
        private void PremisysLicense_Error()
        {
            // This is wired to the Error event, so LastErrorString is read at the moment that
            // event fires.
            throw new LicenseFileException(
                string.Format(Resource.PremLicenseError, LastErrorString));
        }
        #endregion
        #region Generated

        private bool disposed;
        private IContainer components;

        /// <summary>
        /// Releases the unmanaged resources used by this class and optionally 
        /// releases the managed.
        /// </summary>
        /// <param name="disposing">
        /// <see langword="true"/> to release both managed and unmanaged
        /// resources; <see langword="false"/> to release only unmanaged 
        /// resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            if (!this.disposed)
            {
                if (disposing && this.components != null)
                {
                    this.components.Dispose();
                }
                // Set before the session checks, so if SemTest or SemClose throws, a later Dispose
                // call will not retry them.
                this.disposed = true;

                // The key session is closed only when SemTest reports a nonzero value. Because
                // this runs after disposed is set, repeated Dispose calls never close it twice.
                if (this.SemTest() != 0)
                {
                    this.SemClose();
                }

                base.Dispose(disposing);
            }
        }

        #region Component Designer generated code
        private void InitializeComponent()
        {
            this.SuspendLayout();
            //PremisysLicense
            this.EZTrial = true;
            this.SemPrefix = "prem";
            this.TCRegKey2Seed = 160;
            this.TCSeed = 64781;
            this.Error += new SKCLNET.LFile.__Delegate_Error(this.PremisysLicense_Error);
            this.LFName = "";
            this.ResumeLayout(false);

        }
        #endregion

        #endregion
    }
}
