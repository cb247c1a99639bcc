/*
 * Property page for an NDE site that loads and saves its name and description. When PremiSys site
 * names exist, it offers them in a drop-down, and its button copies the chosen name into the name
 * box. Load and save errors are traced, wrapped in an AccessUIException and rethrown only when the
 * application's exception handler returns true.
 */
using TelmeVan.Extensions;
using TelmeVan.UITools.Controls;
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
    public class NdeSiteProperties : TelmeVan.Access.Common.PropertiesBase
    {
        private readonly NdeSite _ndeSite;
        private ComboBox _comboBoxSiteNameImport;
        private Label _labelSiteNameImport;
        private Button _buttonSiteNameImport;
        private IContainer components;

        /// <summary>
        /// Controls are built before the site is stored both as the base _AccessObject and in the
        /// typed field; the second constructor also sets edit mode.
        /// </summary>
        [Localizable(false)]
        public NdeSiteProperties(NdeSite ndeSite)
        {
            InitializeComponent();
            _AccessObject = ndeSite;
            _ndeSite = ndeSite;
        }

        [Localizable(false)]
        public NdeSiteProperties(NdeSite ndeSite, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = ndeSite;
            _ndeSite = ndeSite;
            IsEditMode = isEditMode;
        }
        #region Methods

        protected override void LoadControls()
        {
            try
            {
                // General
                _TextBoxName.Text = _ndeSite.Name;
                _TextBoxDescription.Text = _ndeSite.Description;

                // Instructions
                _LabelInstructions.Text += Properties.Resources.NdeSiteProperties_LoadControls__NDE_Site_;

                //Site Name Import
                var uniqueSiteNames = NdeSite.GetUniquePremisysSiteNames();
                // With no names to import, the label, list and button are hidden, so the import
                // button cannot be clicked with an empty list.
                if (uniqueSiteNames != null && uniqueSiteNames.Length > 0)
                {
                    _comboBoxSiteNameImport.Items.AddRange(uniqueSiteNames);
                    // Preselecting the first name keeps SelectedItem non-null for the import
                    // click.
                    _comboBoxSiteNameImport.SelectedIndex = 0;
                }
                else
                {
                    _labelSiteNameImport.Visible = false;
                    _comboBoxSiteNameImport.Visible = false;
                    _buttonSiteNameImport.Visible = false;
                }
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                var exception = new Data.AccessUIException(Access.Common.Constant.ExceptionFailAccessBoPropertyLoad, e);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }

        protected override void GetControls()
        {
            // Name and description are trimmed before being written back to the site.
            try
            {
                // General
                _ndeSite.Name = _TextBoxName.Text.Trim();
                _ndeSite.Description = _TextBoxDescription.Text.Trim();
            }
            catch (Exception e)
            {
                e.WriteToTrace();
                var exception = new Data.AccessUIException(Access.Common.Constant.ExceptionFailAccessBoPropertySave, e);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }

        #endregion Methods
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each SetChildIndex call with 0 moves a control to the front, so the last call leaves the
        /// import label frontmost.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NdeSiteProperties));
            this._comboBoxSiteNameImport = new System.Windows.Forms.ComboBox();
            this._buttonSiteNameImport = new System.Windows.Forms.Button();
            this._labelSiteNameImport = new System.Windows.Forms.Label();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._labelSiteNameImport);
            this._TabPageMain.Controls.Add(this._buttonSiteNameImport);
            this._TabPageMain.Controls.Add(this._comboBoxSiteNameImport);
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxSiteNameImport, 0);
            this._TabPageMain.Controls.SetChildIndex(this._buttonSiteNameImport, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelSiteNameImport, 0);
            // 
            // _ButtonCancel
            // 
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            // 
            // _ButtonOK
            // 
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            // 
            // _checkSetDefault
            // 
            resources.ApplyResources(this._checkSetDefault, "_checkSetDefault");
            // 
            // _comboBoxSiteNameImport
            // 
            this._comboBoxSiteNameImport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxSiteNameImport.FormattingEnabled = true;
            resources.ApplyResources(this._comboBoxSiteNameImport, "_comboBoxSiteNameImport");
            this._comboBoxSiteNameImport.Name = "_comboBoxSiteNameImport";
            // 
            // _buttonSiteNameImport
            // 
            resources.ApplyResources(this._buttonSiteNameImport, "_buttonSiteNameImport");
            this._buttonSiteNameImport.Name = "_buttonSiteNameImport";
            this._buttonSiteNameImport.UseVisualStyleBackColor = true;
            this._buttonSiteNameImport.Click += new System.EventHandler(this._buttonSiteNameImport_Click);
            // 
            // _labelSiteNameImport
            // 
            resources.ApplyResources(this._labelSiteNameImport, "_labelSiteNameImport");
            this._labelSiteNameImport.Name = "_labelSiteNameImport";
            // 
            // NdeSiteProperties
            // 
            resources.ApplyResources(this, "$this");
            this.Name = "NdeSiteProperties";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this.ResumeLayout(false);

        }

        private void _buttonSiteNameImport_Click(object sender, EventArgs e)
        {
            _TextBoxName.Text = _comboBoxSiteNameImport.SelectedItem.ToString();
        }
    }
}
