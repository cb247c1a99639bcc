/*
 * Wraps an LFile license component and prepares it to read one license file. Initialize stores the
 * password and chooses CPAlgorithm settings from the result of Redir on the file's folder. It then
 * sets the drive and semaphore paths, and last assigns the file path, whose setter rejects missing
 * files. InitializeComponent runs from the constructor and routes the base Error event into a
 * thrown LicenseFileException. Close and the finalizer both go through Dispose, which closes the
 * semaphore whenever SemTest reports it open.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using SKCLNET;

namespace TelmeVan.Licensing
{
    [Serializable]
    public class LicenseBase : LFile
    {
        #region Private Data
        private bool disposed;
        private IContainer components;
        #endregion

        #region Constructor
        protected LicenseBase()
            : base()
        {
            InitializeComponent();
        }
        ~LicenseBase()
        {
            Dispose(false);
        }
        #endregion

        #region Properties
        protected string LicenseFilePath
        {
            get
            {
                return LFName;
            }
            set
            {
                if (File.Exists(value))
                {
                    LFName = value;
                }
                else
                {
                    // Throws before LFName is touched, so the previously assigned path stays in
                    // place.
                    throw new LicenseFilePathException(Resource.TelmeVanLicenseMissed);
                }
            }
        }
        #endregion

        #region Methods

        public void Close()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }
        public virtual bool Activate()
        {
            int refTo = 0;
            // Only a dialog result of 1 counts as success and shows the message; any other value
            // returns false silently.
            int activateResult = ShowEZTriggerDlg(0, ref refTo);
            
            if(activateResult == 1)
            {
                MessageBox.Show(Resource.ActivationSuccess, Resource.Activation);
                return true;
            }
            
            return false;
                
        }
        public virtual void Initialize(string licenseFilePath, string licenseFilePassword)
        {
            LFPassword = licenseFilePassword;
            Initialize(licenseFilePath);
        }
        /// <summary>
        /// Does the same as the two-argument Initialize but is not virtual, so derived overrides of
        /// Initialize are bypassed here.
        /// </summary>
        public void InitializeExacq(string licenseFilePathExacq, [Localizable(false)] string licenseFilePassword)
        {
            LFPassword = licenseFilePassword;
            Initialize(licenseFilePathExacq);
        }
        #endregion


        [Localizable(false)]
        protected void Initialize(string licenseFilePath)
        {
            // Redir's boolean picks the settings: false gives algorithm 130 with flags cleared,
            // true gives 16 and leaves CPFlags unchanged.
            var val = Redir(Path.GetDirectoryName(licenseFilePath));

            //because LicenseBase is also used for the OEMs and Demo version of activation at a later date this
            //algorithm will need to be replaced if we implement licensing for those products.
            if(!val)
            {
                CPAlgorithm = 130;
                CPFlags = 0;
            }
            else
            {
                CPAlgorithm = 16;
            }

            // CPAlgorithmDrive takes the folder without its trailing separator, while SemPath
            // keeps it.
            CPAlgorithmDrive = Path.GetDirectoryName(licenseFilePath);
            SemPath = CPAlgorithmDrive + Path.DirectorySeparatorChar;
            // Set last, so if the file is missing the exception comes after CPAlgorithm,
            // CPAlgorithmDrive and SemPath have already changed.
            LicenseFilePath = licenseFilePath;
        }

        private void LicenseBase_Error()
        {
            throw new LicenseFileException(string.Format(Resource.LicenseError, LastErrorString));
        }

        #region IDisposable
        /// <summary>
        /// The disposed flag makes repeated calls a no-op. The semaphore is closed on both the
        /// disposing and finalizer paths; managed components are released only when disposing.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(!disposed)
            {
                if(disposing && components != null)
                {
                    components.Dispose();
                }
                disposed = true;
                if (SemTest() != 0)
                    SemClose();

                base.Dispose(disposing);
            }
        }

        #endregion

        /// <summary>
        /// Called from the constructor; subscribing LicenseBase_Error makes errors reported by
        /// LFile surface as LicenseFileException with LastErrorString.
        /// </summary>
        private void  InitializeComponent()
        {
            SuspendLayout();
            TCRegKey2Seed = 160;
            #region Form Default Values
            Error += LicenseBase_Error;
            LFName = "";
            #endregion
            ResumeLayout(false);

        }

    }
}
