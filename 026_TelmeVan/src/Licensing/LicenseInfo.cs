using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Licensing
{
    /// <summary>
    ///     Provides an interface into a string of seven ASCII85-encoded
    ///     5-byte serial numbers.
    /// </summary>
    internal class Ascii85UserString
    {
        /// <summary>
        /// A blank string is filled to this length, which gives ten 5-character slots.
        /// </summary>
        private const int UserStringMaxLength = 50;
        private const int Ascii85EncodedIntLength = 5; // encoded

        private string _encodedUserString;

        /// <summary>
        ///     Gets or sets the string of encoded, 5-byte numeric fields.
        /// </summary>
        /// <value>
        ///     The string of ASCII85-encoded ints, probably no larger
        ///     than 35 characters (7 * 5-byte field size).
        /// </value>
        public string EncodedUserString
        {
            get { return _encodedUserString; }
            // The setter is private so that every assignment, including the ones in
            // SetLicenseCount, passes through this blank-to-filler rule.
            private set
            {
                // A null or empty value is replaced by 50 '!' characters, so indexing never starts
                // on an empty string.
                _encodedUserString = string.IsNullOrEmpty(value)
                    ? new string('!', UserStringMaxLength) : value;
            }
        }

        /// <summary>
        /// Gets or sets the license count at the given index in the buffer.
        /// </summary>
        /// <value>
        /// The integer value at the given index.
        /// </value>
        /// <remarks>This assumes that EncodedUserString
        /// contains ASCII85 encoded 5-character sequences at known index
        /// locations in the string.</remarks>
        public int this[int index]
        {
            get { return GetLicenseCount(index); }
            set { SetLicenseCount(index, value); }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Ascii85UserString"/> class.
        /// </summary>
        /// <param name="encodedUserString">The encoded user string.</param>
        public Ascii85UserString(string encodedUserString)
        {
            EncodedUserString = encodedUserString;
        }

        public Ascii85UserString()
            : this(string.Empty)
        {
        }

        private readonly TelmeVan.Utilities.Ascii85 _ascii85 = new Utilities.Ascii85(false, false);
        /// <summary>
        /// Gets the license count at the given index in the
        /// Encoded User String. Assumes the given index is the
        /// integer position of the ULONG field, so it calculates
        /// the character index by multiplying the given index by
        /// 5.
        /// </summary>
        /// <param name="index">The integer index</param>
        /// <returns>The unencoded number of licenses</returns>
        private int GetLicenseCount(int index)
        {
            // Slot index n covers characters n*5 through n*5+4, so index 2 reads characters 10 to
            // 14. When n*5+5 exceeds the string length, Substring throws
            // ArgumentOutOfRangeException.
            string ascii = EncodedUserString.Substring((index * Ascii85EncodedIntLength), Ascii85EncodedIntLength);
            byte[] decode = _ascii85.Decode(ascii);
            int number = TelmeVan.Utilities.Ascii85.ConvertBytesToInt(decode);

            return number;
        }

        /// <summary>
        /// Sets the license count in the Encoded User String
        /// at the given index. We assume that the given index
        /// is the integer at the right spot, so we translate it
        /// to a character index by multiplying by 5.
        /// </summary>
        /// <param name="index">The index.</param>
        /// <param name="count">The license count.</param>
        private void SetLicenseCount(int index, int count)
        {
            // Negative counts are stored as zero.
            if (count < 0)
            {
                count = 0;
            }

            byte[] intToBytes = Utilities.Ascii85.ConvertIntToBytes(count);
            string encoded = _ascii85.Encode(intToBytes);

            // The old five characters at index*5 are removed before the new text is inserted at
            // the same offset. When the encoding is five characters long, later slots keep their
            // offsets.
            EncodedUserString = EncodedUserString
                .Remove((index * Ascii85EncodedIntLength),
                    Ascii85EncodedIntLength);

            EncodedUserString = EncodedUserString
                .Insert((index * Ascii85EncodedIntLength), encoded);
        }
    }

    /// <summary>
    ///     Implementation-agnostic container for the licensing informaiton
    ///     we need at run-time in our application.
    /// </summary>
    [Serializable]
    public class AppLicenseInfo : IApplicationLicenseInfo
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="AppLicenseInfo"/> class.
        /// </summary>
        public AppLicenseInfo()
        {
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="AppLicenseInfo" /> class.
        /// </summary>
        /// <param name="canUserLogIn">if set to <c>true</c> [can user log in].</param>
        public AppLicenseInfo(bool canUserLogIn)
        {
            CanUserLogIn = canUserLogIn;
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="AppLicenseInfo" /> class.
        /// </summary>
        /// <param name="premisysAvailableLicenses">The premisys available licenses.</param>
        /// <param name="premisysTotalLicenses">The premisys licenses.</param>
        /// <param name="premisysLevel">The premisys level.</param>
        /// <param name="expressionsAvailableLicenses">The expressions available licenses.</param>
        /// <param name="expressionsTotalLicenses">The expressions licenses.</param>
        /// <param name="expressionsLevel">The expressions level.</param>
        /// <param name="licensingProductType">Type of the licensing product.</param>
        /// <param name="installedProduct">The installed product.</param>
        /// <param name="canUserLogIn">if set to <c>true</c> [can user log in].</param>
        public AppLicenseInfo(
            int premisysAvailableLicenses, int premisysTotalLicenses, Settings.PremisysLevel premisysLevel,
            int expressionsAvailableLicenses, int expressionsTotalLicenses, Settings.ExpressionsLevel expressionsLevel,
            LicensingProductType licensingProductType,
            Types.IAProductVersion installedProduct,
            bool canUserLogIn, Dictionary<LicensedFeature, bool> enabledFeatures)
        {
            PremisysAvailableLicenses = premisysAvailableLicenses;
            PremisysTotalLicenses = premisysTotalLicenses;
            PremisysLevel = premisysLevel;

            ExpressionsAvailableLicenses = expressionsAvailableLicenses;
            ExpressionsTotalLicenses = expressionsTotalLicenses;
            ExpressionsLevel = expressionsLevel;

            this.LicensingProductType = licensingProductType;
            InstalledProduct = installedProduct;

            CanUserLogIn = canUserLogIn;
            // The dictionary is kept by reference, so later changes made by the caller show
            // through IsFeatureEnabled.
            EnabledFeatures = enabledFeatures;
        }

        /// <summary>
        ///     Gets or sets the premisys available licenses.
        /// </summary>
        /// <value>The premisys available licenses.</value>
        public int PremisysAvailableLicenses { get; set; }
        /// <summary>
        ///     Gets or sets the premisys licenses.
        /// </summary>
        /// <value>The premisys licenses.</value>
        public int PremisysTotalLicenses { get; set; }
        public Settings.PremisysLevel PremisysLevel { get; set; }

        /// <summary>
        ///     Gets or sets the expressions available licenses.
        /// </summary>
        /// <value>The expressions available licenses.</value>
        public int ExpressionsAvailableLicenses { get; set; }
        /// <summary>
        ///     Gets or sets the expressions licenses.
        /// </summary>
        /// <value>The expressions licenses.</value>
        public int ExpressionsTotalLicenses { get; set; }
        public Settings.ExpressionsLevel ExpressionsLevel { get; set; }

        public LicensingProductType LicensingProductType { get; set; }

        public Types.IAProductVersion InstalledProduct { get; set; }

        public Settings.PremiSysIDLevel PremiSysIDLevel { get; set; }

        public int MobileTotalLicenses { get; set; }
        public int ResidentManagerMobileTotalLicenses { get; set; }
        public bool ExacqIsLicensed { get; set; }
        public bool EngageIsLicensed { get; set; }
        public int TotalSchlageLicenses { get; set; }

        public int TotalServerCabinetLicenseCount { get; set; }

        public int TotalControllerOemChangeLicenses { get; set; }
        public int TotalIoBoardOemChangeLicenses { get; set; }

        public int TotalNdeLockLicenses { get; set; }
        public int TotalSchlageControlLicenses { get; set; }

        public int TotalMobileReaderLicenses { get; set; }
        public int TotalResidentDoorLicenses { get; set; }

        public int TotalRmruLockLicenses { get; set; }

        /// <summary>
        /// Gets or sets the Aperio license count.
        /// </summary>
        /// <value>The Aperio licenses.</value>
        public int TotalAperioLicenses { get; set; }
        public int TotalExpressionsLicenses { get; set; }

        public Dictionary<LicensedFeature, bool> EnabledFeatures { get; set; }

        public bool IsFeatureEnabled(LicensedFeature feature)
        {
            // A null dictionary or a missing key counts as disabled. The parameterless
            // constructors leave EnabledFeatures null, so every feature reads false for them.
            var retVal = this.EnabledFeatures != null && this.EnabledFeatures.ContainsKey(feature) &&
                         this.EnabledFeatures[feature];
            return retVal;
        }

        /// <summary>
        ///     Gets a value indicating whether [can user log in].
        /// </summary>
        /// <value><c>true</c> if [can user log in]; otherwise, <c>false</c>.</value>
        public bool CanUserLogIn { get; set; }
    }

    /// <summary>
    /// Extra state must be written and read by hand. The key "_failedLocally" has to match in
    /// GetObjectData and in the serialization constructor.
    /// </summary>
    [Serializable]
    public class LicensingInitializationTimeoutException : LicensingInitializationFailureException, ISerializable
    {
        private bool _failedLocally;

        public LicensingInitializationTimeoutException(bool failedLocally)
            : base("Licensing initialization time-out occurred: local failure: " + failedLocally)
        {
            _failedLocally = failedLocally;
        }

        /// <summary>
        /// ISerializable deserialization calls this constructor, and the base part is restored
        /// before the flag is read back.
        /// </summary>
        protected LicensingInitializationTimeoutException(
            System.Runtime.Serialization.SerializationInfo info,
            StreamingContext context)
            : base(info, context)
        {
            this._failedLocally = info.GetBoolean("_failedLocally");
        }

        public bool LocalFailure
        {
            get { return _failedLocally; }
        }

        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, StreamingContext context)
        {
            // The base call comes first so the inherited exception fields are written alongside
            // the flag.
            base.GetObjectData(info, context);
            info.AddValue("_failedLocally", _failedLocally);
        }
    }

    /// <summary>
    /// A simulated ExpressionsLicense for bypassing license checks.
    /// </summary>
    [Serializable]
    public class ExpressionsLicenseStub : ExpressionsLicense
    {
        /// <summary>
        /// Gets the Expressions level.
        /// </summary>
        /// <value>The expressions level.</value>
        public override TelmeVan.Settings.ExpressionsLevel ExpressionsLevel
        {
            // This always reports Pro, whatever license data exists, so checks on ExpressionsLevel
            // pass at the highest level.
            get { return TelmeVan.Settings.ExpressionsLevel.Pro; }
        }
    }
}
