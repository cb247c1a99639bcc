/*
 * Shows and edits the name and description of an AccessBOCollection in the shared properties
 * dialog. The constructor gives the collection to the base as _AccessObject and keeps its own
 * typed reference to it. LoadControls copies the name and description into the text boxes and
 * builds the title, and GetControls writes the trimmed text back to the collection. Both methods
 * wrap any failure in AccessUIException and rethrow it only when the application's handler returns
 * true; otherwise the error is traced and dropped.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using static TelmeVan.AppContext;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common
{
    public class CollectionProperties : PropertiesBase
    {
        private AccessBOCollection _Collection;
        private readonly bool _displayPermissionsTab;

        private System.ComponentModel.IContainer components;

        public CollectionProperties(AccessBOCollection collection, bool displayPermissionsTab)
            : base()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();
            //Set the daccess object of its parent class
            _AccessObject = collection;
            _Collection = collection;
            // This flag is read only by the Load handler, so it must be set here, before the form
            // loads.
            _displayPermissionsTab = displayPermissionsTab;
        }
        #region Web Form Designer generated code

        [Localizable(false)]
        protected override void LoadControls()
        {
            try
            {

                _TextBoxName.Text = _Collection.Name;
                _TextBoxDescription.Text = _Collection.Description;
                // The title becomes the name, a space, then the localized Properties text.
                Text = _Collection.Name + " " + Constant.Properties;
                _TabPageMain.Text = _Collection.Name;
                // This appends to the designer's instruction text instead of replacing it, so each
                // call adds the name and a period again.
                _LabelInstructions.Text += _Collection.Name + ".";
            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                var ex = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, exception);
                // If the handler returns false, nothing is thrown and the controls keep whatever
                // was set before the failure.
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw ex;
                }
            }
        }

        protected override void GetControls()
        {
            try
            {
                _Collection.Name = _TextBoxName.Text.Trim();
                _Collection.Description = _TextBoxDescription.Text.Trim();

            }
            catch (Exception exception)
            {
                exception.WriteToTrace();
                var ex = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, exception);
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw ex;
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CollectionProperties));
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this.SuspendLayout();
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // CollectionProperties
            // 
            resources.ApplyResources(this, "$this");
            this.CausesValidation = false;
            this.Name = "CollectionProperties";
            this.Load += new System.EventHandler(this.CollectionProperties_Load);
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        private void CollectionProperties_Load(object sender, EventArgs e)
        {
            if (!_displayPermissionsTab)
            {
                // Taking the page out of TabPages hides the permissions tab for this dialog.
                _TabControlProperties.TabPages.Remove(_tabPagePermissions);
            }
        }
    }
}
