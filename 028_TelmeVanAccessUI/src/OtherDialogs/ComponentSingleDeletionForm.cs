using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// Form to validate deletion of one <see cref="AccessBO"/>: it lists the items related to the
    /// object, which are deleted with it when Delete is pressed.
    /// </summary>
    public class ComponentSingleDeletionForm : ComponentDeletionForm
    {
        private readonly AccessBO _bo;

        /// <param name="bo">The object to validate for deletion.</param>
        public ComponentSingleDeletionForm(AccessBO bo)
        {
            _bo = bo;
            Name = "ComponentSingleDeletionForm";

            BuildDataGridView();
            // The grid is built first, so the related items have a grid to appear in.
            LoadRelatedItems();
        }

        /// <summary>
        /// Load any items related to the BO object passed in.
        /// </summary>
        protected override void LoadRelatedItems()
        {
            LoadRelatedItems(_bo);
        }
    }
}
