using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.Settings;
using SKCLNET;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Accepts TCode result 3 for feature upgrades and 5 for client seats. It also uses its own
    /// semaphore prefix and seeds.
    /// </summary>
    [Serializable]
    public class ExpressionsLicense : CountableLicenseBase
	{
        private bool disposed = false;
		private IContainer components = null;

		#region Constructors and Destructor
		/// <summary>
		/// Constructs a new <see cref="ExpressionsLicense"/>.
		/// </summary>
		public ExpressionsLicense()
		{
            // Runs after the base constructor, so TCRegKey2Seed 237 replaces 160. The Error event
            // ends up with both handlers, the base one subscribed first.
            InitializeComponent();
        }

		#endregion

		#region Public Properties

        /// <summary>
        /// Gets the value of the ExpressionsLevel field as set in the license file.
        /// </summary>
        /// <return>
        /// The Expression Level; a <see cref="LicenseFileContentException"/> is thrown if the field is empty or invalid.
        /// </return>
		public virtual ExpressionsLevel ExpressionsLevel
        {
			get
            {
				// Reads the level written by the upgrade methods. A null or empty value throws
				// before parsing.
				string s = GetUserString(1);
				if (string.IsNullOrEmpty(s))
					throw new LicenseFileContentException(Resource.LicenseFileExprIDLevelInvalid);
				try
                {
					//Convert the string into a Leve that should be enum convertible
					return (ExpressionsLevel)Enum.Parse(typeof(ExpressionsLevel), s);
				}
				catch(OverflowException oex)
                {
					// Enum.Parse raises OverflowException for a numeric string outside the enum's
					// underlying range. It is rethrown here as a content error.
					throw new LicenseFileContentException(Resource.LicenseFileExprIDLevelInvalid, oex);
				}
			}
		}
		#endregion

		#region Public Methods
        public override bool IsFeatureSetResultValid(int tcodeResult)
		{
			// Must match the result TCode gives for feature-level codes. Otherwise the Pro, Lite
			// and ProNoPrint upgrades always return false.
			return (tcodeResult == 3);
		}
		public override bool IsNumberOfClientsResultValid(int tcodeResult)
		{
			return (tcodeResult == 5);
		}
		#endregion

        #region Private Methods
        /// <summary>
        /// Throws an TelmeVan LicenseFileException exception and provides the user with
        /// the last error message.  This error should be handled by the licensing facility instance.
        /// </summary>
        private void ExpressionsLicense_Error()
        {
            throw new LicenseFileException(string.Format(Resource.ExprLicenseError, LastErrorString));
        }
        protected override void Dispose( bool disposing )
		{
            // Uses its own flag, then calls base.Dispose, which runs the same semaphore check
            // under the base class's flag.
            if (!disposed)
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
                disposed = true;
                
                //close license semaphore
                if (SemTest() != 0)
                {
                    SemClose();
                }
                base.Dispose( disposing );
            }
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.SuspendLayout();
            // 
            // ExpressionLicense
            // 
            this.EZTrial = true;
            this.SemPrefix = "expr";
            this.TCRegKey2Seed = 237;
            this.TCSeed = 43371;
            this.Error += new SKCLNET.LFile.__Delegate_Error(this.ExpressionsLicense_Error);
            this.LFName = "";
            this.ResumeLayout(false);

		}
		#endregion
        
    }
}
