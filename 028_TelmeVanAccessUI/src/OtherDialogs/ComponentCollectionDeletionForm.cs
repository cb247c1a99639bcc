using System.Windows.Forms;
using System.Drawing;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// Form to validate deletion of <see cref="AccessBOCollection"/> objects
    /// </summary>
    public class ComponentCollectionDeletionForm : ComponentDeletionForm
    {
        /// <summary>
        /// Set once in the constructor and read only by LoadRelatedItems.
        /// </summary>
        private TelmeVan.Access.Common.AccessBOCollection _collection;


        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="collection"><see cref="AccessBOCollection"/> of <see cref="AccessBO"/> BO objects to validate
        /// for deletion</param>
        public ComponentCollectionDeletionForm(TelmeVan.Access.Common.AccessBOCollection collection)
        {
            InitializeComponent();

            // The collection must be stored before LoadRelatedItems runs, because that override
            // walks it; a null collection throws there.
            _collection = collection;

            BuildDataGridView();
            // Runs after the grid is built, so related items found for each BO have a grid to
            // appear in.
            LoadRelatedItems();
        }

        #endregion

        #region Protected members

        /// <summary>
        /// Load any items related to the BO objects passed in the AccessBOCollection
        /// </summary>
        protected override void LoadRelatedItems()
        {
            // iterate thru the BO collection
            foreach (TelmeVan.Access.Common.AccessBO bo in _collection)
                // load the related items for the current BO
                LoadRelatedItems(bo);
        }

        #endregion

        #region Designer Code

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // components stays null unless designer code creates it, so the check avoids a
            // NullReferenceException on dispose.
            if( disposing && components != null )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ComponentCollectionDeletionForm));
            this.SuspendLayout();
            // 
            // _labelInstructions
            // 
            resources.ApplyResources(this._labelInstructions, "_labelInstructions");
            // 
            // ComponentCollectionDeletionForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "ComponentCollectionDeletionForm";
            this.ResumeLayout(false);
        }
        #endregion
        #endregion
    }
}
