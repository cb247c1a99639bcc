/*
 * Lookup row that adds two optional ints to the id, name and description base. The icvtId argument
 * is passed to the base as its id and is also kept here as IcvtId.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class InputScannerConversionTable : IDNameDescriptionLookupTable
    {
        /// <summary>
        /// These strings name the properties to use for display and value. The compiler doesn't
        /// check a string against a property, so they must be kept in step with the property names
        /// by hand if those names change.
        /// </summary>
        public const string DisplayMember = "Description";
        public const string ValueMember = "IcvtId";

        public InputScannerConversionTable(
            int icvtId, 
            int? priority5Pr, 
            int? status5Pr, 
            [Localizable(false)]
            string name, 
            string description) :

            base (
                    icvtId, 
                    name, 
                    description)
        {
            IcvtId = icvtId;
            Priority5Pr = priority5Pr;
            Status5Pr = status5Pr;
        }

        public int IcvtId { get; private set; }
        public int? Priority5Pr { get; private set; }
        public int? Status5Pr { get; private set; }
    }
}
