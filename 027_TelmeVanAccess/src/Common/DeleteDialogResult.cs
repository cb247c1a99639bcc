/*
 * Pairs a WinForms dialog result with a list of AccessBO items deleted, so one object can carry
 * both outcomes of a delete dialog.
 */
namespace TelmeVan.Access.Common
{
    using System.Collections.Generic;    
    using System.Windows.Forms;

    public class DeleteDialogResult
    {
        public DialogResult Result
        {
            get => _result;
            set { _result = value; }
        }

        public List<AccessBO> DeletedItems
        {
            get => _deletedItems;
            set { _deletedItems = value; }
        }

        /// <summary>
        /// Defaults to Cancel until a caller assigns another result.
        /// </summary>
        private DialogResult _result = System.Windows.Forms.DialogResult.Cancel;

        /// <summary>
        /// Starts empty rather than null; the setter can still replace it with null.
        /// </summary>
        private List<AccessBO> _deletedItems = new List<AccessBO>();
    }
}
