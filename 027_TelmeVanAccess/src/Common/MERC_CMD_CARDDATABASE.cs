/*
 * Describes the card database settings of one SCP as a sequential, 4-byte-packed value type. It
 * includes eight pairs of freeform field type and size, and it renders part of those settings as
 * readable text.
 */
namespace TelmeVan.Access.Common
{
    using System.ComponentModel;
    using TelmeVan;
    using TelmeVan.Extensions;
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.InteropServices;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_CARDDATABASE
    {
        public int LastModified;
        /// <summary>
        /// With Pack=4, the int that follows this short starts at offset 8 after two padding bytes.
        /// </summary>
        public short SCP_Number;
        public int NumberOfCards;
        public short AccessLevelsPerCard;
        public short PinDigits;
        public short StoreIssueCode;
        public short StoreAntipassbackLocation;
        public short StoreActivationDate;
        public short StoreExpirationDate;
        public short StoreVacationDate;
        public short StoreUpgradeDate;
        public short NumberOfUserLevels;
        public short StoreUseLimit;
        public short SupportTimedAntipassback;
        public short PrecisionAccessTimezones;
        public short StoreAssetGroups;
        public short HostResponseTimeout;
        public short MxmUserType;
        public short nAlvlUse4Arq;
        public short nFreeformBlockSize;
        /// <summary>
        /// The eight freeform entries are separate fields rather than an array, so each one is laid
        /// out inline as two shorts.
        /// </summary>
        public FreeFormField fldsFreeform1;
        public FreeFormField fldsFreeform2;
        public FreeFormField fldsFreeform3;
        public FreeFormField fldsFreeform4;
        public FreeFormField fldsFreeform5;
        public FreeFormField fldsFreeform6;
        public FreeFormField fldsFreeform7;
        public FreeFormField fldsFreeform8;
        public short nEscortTimeout;
        public short nMultiCardTimeout;
        public short nAssetTimeout;
        public short bAccExceptionList;
        /// <summary>
        /// Emits one 'Label: value' line for each of the first 18 fields, LastModified through
        /// MxmUserType, joined by Environment.NewLine with no trailing newline. The freeform
        /// entries and the fields after MxmUserType are left out.
        /// </summary>
        [SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId="System.Int32.ToString", Justification="The Current Culture Is Appropriate:  System Resources Shown"), Localizable(false)]
        public override string ToString()
        {
            // Every value prints as its raw number in the current culture and none is translated
            // to words. For example, NumberOfCards 500 gives '# of Cards: 500'.
            return 
                 "Last Modified: " + LastModified.ToString() + Environment.NewLine +
                 "SCPID: " + SCP_Number.ToString() + Environment.NewLine +
                 "# of Cards: " + NumberOfCards.ToString() + Environment.NewLine +
                 "Access Levels Per Card: " + AccessLevelsPerCard.ToString() + Environment.NewLine +
                 "PIN Digits: " + PinDigits.ToString() + Environment.NewLine +
                 "Store Issue Code: " + StoreIssueCode.ToString() + Environment.NewLine +
                 "Store Antipassback Location: " + StoreAntipassbackLocation.ToString() + Environment.NewLine +
                 "Store Activation Date: " + StoreActivationDate.ToString() + Environment.NewLine +
                 "Store Expiration Date: " + StoreExpirationDate.ToString() + Environment.NewLine +
                 "Store Vacation Date: " + StoreVacationDate.ToString() + Environment.NewLine +
                 "Store Upgrade Date: " + StoreUpgradeDate.ToString() + Environment.NewLine +
                 "# of User Levels: " + NumberOfUserLevels.ToString() + Environment.NewLine +
                 "Store Use Limit: " + StoreUseLimit.ToString() + Environment.NewLine +
                 "Store Timed Antipassback: " + SupportTimedAntipassback.ToString() + Environment.NewLine +
                 "Precision Access Timezones: " + PrecisionAccessTimezones.ToString() + Environment.NewLine +
                 "Store Asset Groups: " + StoreAssetGroups.ToString() + Environment.NewLine +
                 "Host Response Timeout: " + HostResponseTimeout.ToString() + Environment.NewLine +
                 "MxM User Type: " + MxmUserType.ToString();
        }

        /// <summary>
        /// Has no StructLayout attribute, but C# structs default to sequential layout, so each
        /// entry is two consecutive shorts.
        /// </summary>
        [Serializable]
        public struct FreeFormField
        {
            public short fieldType;
            public short fieldSize;
        }
    }
}
