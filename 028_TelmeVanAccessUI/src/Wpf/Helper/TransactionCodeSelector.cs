/*
 * Selectable row that exposes a transaction code's map value, code and description, each read live
 * from TransactionCodeDescriber.
 */
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class TransactionCodeSelector
    {
        public TransactionCodeDescriber TransactionCodeDescriber { get; set; }

        /// <summary>
        /// TransactionCodeDescriber must be set before any of these getters is read, or they throw
        /// NullReferenceException.
        /// </summary>
        public long TransactionCodeMap
        {
            get { return TransactionCodeDescriber.CodeMapValue; }
        }

        public int TransactionCode
        {
            get { return TransactionCodeDescriber.TransactionCode; }
        }

        public string Description
        {
            get { return TransactionCodeDescriber.TransactionDescription; }
        }

        public bool IsSelected { get; set; }
    }
}
