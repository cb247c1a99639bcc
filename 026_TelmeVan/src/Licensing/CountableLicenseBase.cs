using System;
using System.ComponentModel;
using System.Windows.Forms;
using SKCLNET;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Base for seat-counted licenses. IsFeatureSetResultValid and IsNumberOfClientsResultValid
    /// throw NotSupportedException here, so every upgrade method throws unless a subclass overrides
    /// them.
    /// </summary>
    [Serializable]
    public class CountableLicenseBase : LicenseBase
    {
        /// <summary>
        /// Choices relating to License User String 1 value
        /// </summary>
        protected const string FEATURE_SET_PRO = "Pro";
        protected const string FEATURE_SET_LITE = "Lite";
        protected const string FEATURE_SET_PRONOPRINT = "ProNoPrint";

        private bool disposed = false;
		private IContainer components = null;
		#region Constructors and Destructor
		
		/// <summary>
		/// Constructor -
		/// Constructs a new instance of the <see cref="CountableLicenseBase"/> class
		/// </summary>
		public CountableLicenseBase()
		{
            // Sets TCRegKey2Seed and subscribes the Error handler. A subclass constructor runs its
            // own setup after this one.
            InitializeComponent();
        }

		#endregion

		#region Public Properties

		/// <summary>
		/// Alias for FloatingUsersAllowed. The protected setter keeps seat changes inside this
		/// class hierarchy.
		/// </summary>
		public int TotalLicenses
		{
			get
			{
				return FloatingUsersAllowed;
			}
			protected set
			{
				FloatingUsersAllowed = value;
			}
		}
		#endregion
		#region Public Methods

		/// <summary>
		/// Upgrades this <see cref="ExpressionsLicense"/> with an extended
		/// feature set valid until the expiration.
		/// </summary>
		/// <param name="userCodeSessionFromGui">
		/// The Usercode Session.</param>
		/// <param name="regKey1">
		/// The registration key1.</param>
		/// <param name="regKey2">
		/// The registration key2.</param>
		/// <returns>
		/// <b>true</b> if the reactivation was successful.
		/// <b>false</b> if the codes provided were invalid.</returns>
		public bool UpgradeActivateProductToPro(int userCodeSessionFromGui, int regKey1, int regKey2)
		{
			bool bResult = false;

			int iGuiCode = userCodeSessionFromGui;
			int iCompNo = CPCompNo;
			int iFeaturesBefore = 0;
			// A zero result rejects the code. A nonzero result must also be the value the subclass
			// accepts for feature upgrades, so a code meant for client seats cannot set a feature
			// level.
			int iRes = TCode(regKey1, regKey2, iGuiCode, iCompNo, ref iFeaturesBefore);
			if (iRes != 0 && IsFeatureSetResultValid(iRes))
			{
				// User string 1 is parsed back by ExpressionsLicense with Enum.Parse, so these
				// constants must match ExpressionsLevel member names exactly.
				SetUserString(1, FEATURE_SET_PRO); 
				// Only the Pro upgrade also writes internal variable 2. The Lite and ProNoPrint
				// upgrades leave it unchanged.
				SetVarNum(SKGETVARNUM.GV_VAR_2_INTERNAL, (int)SKCFG_VAR_2.all);
				bResult = true;
			}
			return bResult;
		}
		/// <summary>
		/// Upgrades this <see cref="ExpressionsLicense"/> with an extended
		/// feature set valid until the expiration.
		/// </summary>
		/// <param name="userCodeSessionFromGui">
		/// The Usercode Session.</param>
		/// <param name="regKey1">
		/// The registration key1.</param>
		/// <param name="regKey2">
		/// The registration key2.</param>
		/// <returns>
		/// <b>true</b> if the reactivation was successful.
		/// <b>false</b> if the codes provided were invalid.</returns>
		public bool UpgradeActivateProductToLite(int userCodeSessionFromGui, int regKey1, int regKey2)
		{
			bool bResult = false;

			int iGuiCode = userCodeSessionFromGui;
			int iCompNo = CPCompNo;
			int iFeaturesBefore = 0;
			int iRes = TCode(regKey1, regKey2, iGuiCode, iCompNo, ref iFeaturesBefore);
			if (iRes != 0 && IsFeatureSetResultValid(iRes))
			{
				SetUserString(1, FEATURE_SET_LITE); 
				bResult = true;
			}
			return bResult;
		}

        /// <summary>
        /// Upgrades this <see cref="ExpressionsLicense"/> with an extended
        /// feature set valid until the expiration.
        /// </summary>
        /// <param name="userCodeSessionFromGui">
        /// The Usercode Session.</param>
        /// <param name="regKey1">
        /// The registration key1.</param>
        /// <param name="regKey2">
        /// The registration key2.</param>
        /// <returns>
        /// <b>true</b> if the reactivation was successful.
        /// <b>false</b> if the codes provided were invalid.</returns>
        public bool UpgradeActivateProductToProNoPrint(int userCodeSessionFromGui, int regKey1, int regKey2)
        {
            bool bResult = false;

            int iGuiCode = userCodeSessionFromGui;
            int iCompNo = CPCompNo;
            int iFeaturesBefore = 0;
            int iRes = TCode(regKey1, regKey2, iGuiCode, iCompNo, ref iFeaturesBefore);
            if (iRes != 0 && IsFeatureSetResultValid(iRes))
            {
                SetUserString(1, FEATURE_SET_PRONOPRINT);
                bResult = true;
            }
            return bResult;
        }

		/// <summary>
		/// Upgrades This License with an added 
		/// number of clients valid until the expiration.  
		/// The LastError member is set by this function.
		/// </summary>
		/// <param name="userCodeSessionFromGui">
		/// The GUI code that will be returned.</param>
		/// <param name="regKey1">
		/// The regKey1.</param>
		/// <param name="regKey2">
		/// The regKey2.</param>
		/// <returns>
		/// <b>true</b> if the reactivation was successful.
		/// <b>false</b> if the codes provided were invalid.</returns>
		public bool UpgradeActivateProductClients(int userCodeSessionFromGui, int regKey1, int regKey2)
		{
			bool bResult = false;

			int iGuiCode = userCodeSessionFromGui;
			int iCompNo = CPCompNo;
			// The value left here after TCode is the number of seats to add. -1 means nothing is
			// added and false is returned.
			int iAdditionalClientsBefore = 1;
			int iRes = TCode(regKey1, regKey2, iGuiCode, iCompNo, ref iAdditionalClientsBefore);
			if (iRes != 0 && IsNumberOfClientsResultValid(iRes))
			{
				if (iAdditionalClientsBefore != -1)
				{
					// Adds to the current total. For example, 5 seats plus a code worth 3 gives 8.
					TotalLicenses += iAdditionalClientsBefore;
					bResult = true;
				}
			}
			return bResult;
		}
		#endregion

		#region Private Methods

		private void CountableLicenseBase_Error()
		{
			// Turns SKCLNET errors into LicenseFileException carrying LastErrorString, so library
			// failures surface as this type.
			throw new LicenseFileException(string.Format(Resource.LicenseError, LastErrorString));
		}

		#endregion

		#region Protected Methods
		public virtual bool IsFeatureSetResultValid(int tcodeResult)
		{
			throw new System.NotSupportedException();
		}

		public virtual bool IsNumberOfClientsResultValid(int tcodeResult)
		{
			throw new System.NotSupportedException();
		}
		protected override void Dispose( bool disposing )
		{
            // The flag makes repeated Dispose calls close the semaphore and dispose base only
            // once.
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
            // CountableLicenseBase
            // 
            this.TCRegKey2Seed = 160;
            this.Error += new SKCLNET.LFile.__Delegate_Error(this.CountableLicenseBase_Error);
            this.LFName = "";
            this.ResumeLayout(false);

		}
		#endregion
	}
}
