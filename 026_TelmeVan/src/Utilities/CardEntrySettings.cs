/*
 * Holds the card-entry options read from application configuration. Read() builds an instance from
 * five configuration keys, using fixed defaults when a key is absent. IsAutoGeneratingCardNumber
 * combines two of those options.
 */
namespace TelmeVan.Utilities
{
    using TelmeVan.Premisys;

    public class CardEntrySettings
    {
        /// <summary>
        /// This key is internal rather than private, so other code in the assembly can refer to the
        /// same key.
        /// </summary>
        internal const string NextCardNumberConfigValue = "CardEntry_NextCardNumber";
        private const string Support64BitPlusConfigValue = "CardEntry_Support64BitPlus";
        private const string CardGenerationMethodConfigValue = "CardEntry_CardGenerationMethod";
        private const string CardDataNumberFormatConfigValue = "CardEntry_CardDataNumberFormat";
        private const string ReverseByteOrderConfigValue = "CardEntry_ReverseByteOrder";

        public bool Support64BitPlus
        {
            get;
            set;
        }

        public long NextCardNumber
        {
            get;
            set;
        }

        public CardGenerationMethod GenerationMethod
        {
            get;
            set;
        }

        public CardDataNumberFormat NumberFormat
        {
            get;
            set;
        }

        public bool ReverseByteOrder
        {
            get;
            set;
        }

        /// <summary>
        /// True only when 64-bit-plus support is on and the method is Increment or Decrement.
        /// Random, the default, never auto-generates.
        /// </summary>
        public bool IsAutoGeneratingCardNumber
        {
            get
            {
                return Support64BitPlus &&
                    (GenerationMethod == CardGenerationMethod.Increment ||
                    GenerationMethod == CardGenerationMethod.Decrement);
            }
        }

        /// <summary>
        /// Defaults are: no 64-bit-plus support, next number 1, Random generation, Decimal format,
        /// and no byte reversal. Stored integers are cast to the enums without a range check, so an
        /// unknown number passes through unchanged.
        /// </summary>
        public static CardEntrySettings Read()
        {
            return new CardEntrySettings
            {
                Support64BitPlus = ConfigValue.ReadConfigValueBool(CardEntrySettings.Support64BitPlusConfigValue, false),
                NextCardNumber = ConfigValue.ReadConfigValueLong(CardEntrySettings.NextCardNumberConfigValue, 1),
                GenerationMethod = (CardGenerationMethod)ConfigValue.ReadConfigValueInt(CardEntrySettings.CardGenerationMethodConfigValue, (int)CardGenerationMethod.Random),
                NumberFormat = (CardDataNumberFormat)ConfigValue.ReadConfigValueInt(CardEntrySettings.CardDataNumberFormatConfigValue, (int)CardDataNumberFormat.Decimal),
                ReverseByteOrder = ConfigValue.ReadConfigValueBool(CardEntrySettings.ReverseByteOrderConfigValue, false),
            };
        }
    }
}
