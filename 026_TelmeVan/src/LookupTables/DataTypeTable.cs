/*
 * Carries one data type entry: its SQL name, display texts, flags for which size options to show,
 * server-version flags, a .NET type name, value limits, and length, scale and precision defaults.
 * The constructor copies its twenty-two arguments into properties that can't be set from outside,
 * with no checks or conversion.
 */
using System;
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class DataTypeTable
    {
        /// <summary>
        /// Localizable(false) on sqlName and dotNetType marks them as fixed identifiers not meant
        /// for translation, unlike description and wizardText.
        /// </summary>
        public DataTypeTable(
            Int64 dataTypeId, 
            [Localizable(false)]
            string sqlName, 
            string description,
            string wizardText,
            bool? showScale,
            bool? showPrecision,
            bool? showLength,
            bool? showAllowNulls,
            bool? showDefault,
            bool? sql2000,
            bool? sql2005,
            int? reqdDbVersion,
            [Localizable(false)]
            string dotNetType,
            Object minimumValue,
            Object maximumValue,
            int? fixedLength,
            Int64? maximumLength,
            int? defaultLength,
            int? defaultScale,
            int? defaultPrecision,
            string textQualifier,
            bool? alterable)
        {
            DataTypeId = dataTypeId;
            SQLName = sqlName;
            Description = description;
            WizardText = wizardText;
            ShowScale = showScale;
            ShowPrecision = showPrecision;
            ShowLength = showLength;
            ShowAllowNulls = showAllowNulls;
            ShowDefault = showDefault;
            SQL2000 = sql2000;
            SQL2005 = sql2005;
            ReqdDbVersion = reqdDbVersion;
            DotNetType = dotNetType;
            // The limits are typed as Object, so any boxed value fits. A reader must cast or
            // convert them to the right type before comparing, and a null limit is stored
            // unchanged.
            MinimumValue = minimumValue;
            MaximumValue = maximumValue;
            FixedLength = fixedLength;
            // MaximumLength is Int64? while the other length fields are int?, so only it can hold
            // values above Int32.MaxValue.
            MaximumLength = maximumLength;
            DefaultLength = defaultLength;
            DefaultScale = defaultScale;
            DefaultPrecision = defaultPrecision;
            TextQualifier = textQualifier;
            Alterable = alterable;
        }

        public Int64 DataTypeId { get; private set; }
        public string SQLName { get; private set; }
        public string Description { get; private set; }
        public string WizardText { get; private set; }
        /// <summary>
        /// These nullable flags keep an unset value (null) apart from an explicit false, so readers
        /// must decide what null means, for example ShowScale ?? false.
        /// </summary>
        public bool? ShowScale { get; private set; }
        public bool? ShowPrecision { get; private set; }
        public bool? ShowLength { get; private set; }
        public bool? ShowAllowNulls { get; private set; }
        public bool? ShowDefault { get; private set; }
        public bool? SQL2000 { get; private set; }
        public bool? SQL2005 { get; private set; }
        public int? ReqdDbVersion { get; private set; }
        public string DotNetType { get; private set; }
        public Object MinimumValue { get; private set; }
        public Object MaximumValue { get; private set; }
        public int? FixedLength { get; private set; }
        public Int64? MaximumLength { get; private set; }
        public int? DefaultLength { get; private set; }
        public int? DefaultScale { get; private set; }
        public int? DefaultPrecision { get; private set; }
        public string TextQualifier { get; private set; }
        public bool? Alterable { get; private set; }
    }
}
