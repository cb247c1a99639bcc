/*
 * Edits a Site in a properties dialog. The constructor keeps the site and its starting
 * CheckInRequired value. LoadControls copies the site into the controls, and GetControls copies
 * the edited values back. HandleOkEvent calls the service to seed check-ins only when check-in has
 * changed from off to on. When Engage is licensed and unique NDE site names exist, the dropdown
 * offers them, and its button copies the chosen name into the name box.
 */
#region
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.Access.BusinessObject;
using TelmeVan.Access.Common;
using TelmeVan.Access.Data;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Licensing;
using TelmeVan.WcfClient;

#endregion

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Summary description for SiteProperties
    /// </summary>
    public class SiteProperties : PropertiesBase
    {
        #region Fields

        /// <summary>
        /// The same object as _AccessObject, kept typed as Site so its site-specific properties can
        /// be read and written directly.
        /// </summary>
        private Site _Site;
        #endregion

        #region Constructor

        [Localizable(false)]
        public SiteProperties(Site site)
        {
            InitializeComponent();
            _AccessObject = site;
            _Site = site;
            // Captured before any edit so HandleOkEvent can tell whether check-in was newly turned
            // on in this dialog.
            _checkInInitiallyRequired = _Site.CheckInRequired;
            // The help file is looked up in a folder named after the UI culture, for example
            // "<startup>\en-US\IDentiHelp.chm".
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" +
                                          System.Threading.Thread.CurrentThread.CurrentUICulture.Name +
                                          "\\IDentiHelp.chm";
        }

        [Localizable(false)]
        public SiteProperties(Site site, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = site;
            _Site = site;
            _checkInInitiallyRequired = _Site.CheckInRequired;
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" +
                                          System.Threading.Thread.CurrentThread.CurrentUICulture.Name +
                                          "\\IDentiHelp.chm";
            // Same setup as the single-argument constructor, plus the edit-mode flag from the
            // caller.
            IsEditMode = isEditMode;
        }
        #endregion

        #region Methods

        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _Site.Name;
                _TextBoxDescription.Text = _Site.Description;
                _checkBoxCheckInRequired.Checked = _Site.CheckInRequired;
                // The spinner only accepts 1 to 24, so an out-of-range stored value is clamped
                // before display: 0 shows as 1, and 30 shows as 24. Saving writes the clamped
                // value back.
                if ((decimal)_Site.AccessDeactivationHours < this._numericUpDownAccessDeactivation.Minimum)
                {
                    this._numericUpDownAccessDeactivation.Value = this._numericUpDownAccessDeactivation.Minimum;
                }
                else if ((decimal)_Site.AccessDeactivationHours > this._numericUpDownAccessDeactivation.Maximum)
                {
                    this._numericUpDownAccessDeactivation.Value = this._numericUpDownAccessDeactivation.Maximum;
                }
                else
                {
                    this._numericUpDownAccessDeactivation.Value = (decimal)_Site.AccessDeactivationHours;
                }

                var siteNames = NdeSite.GetUniqueNdeSiteNames();
                // The import row stays visible only when the license allows it and at least one
                // name came back; a null or empty result hides it.
                if (AppContext.One.Settings.EngageIsLicensed && siteNames != null && siteNames.Length > 0)
                {
                    this._comboBoxSiteNameImport.Items.AddRange(siteNames);
                    this._comboBoxSiteNameImport.SelectedIndex = 0;
                }
                else
                {
                    HideNdeSiteNameImportUi();
                }

            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException eX =
                    new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                // The wrapped error is rethrown only when the handler returns true; otherwise
                // loading stops silently and the remaining controls keep their designer values.
                if (AppContext.One.ExHandler.Handle(eX))
                {
                    throw eX;
                }
            }
        }

        protected override void GetControls()
        {
            try
            {
                _Site.Name = _TextBoxName.Text.Trim();
                _Site.Description = _TextBoxDescription.Text.Trim();
                _Site.CheckInRequired = _checkBoxCheckInRequired.Checked;
                // The spinner is limited to 1 to 24, so the decimal always fits in a short.
                _Site.AccessDeactivationHours = (short)this._numericUpDownAccessDeactivation.Value;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException eX =
                    new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(eX))
                {
                    throw eX;
                }
            }
        }

        protected override void HandleOkEvent()
        {
            base.HandleOkEvent();

            // The site is read after the base step, so it holds the values that step left on it.
            // An off-to-on change seeds check-ins; turning check-in off, or keeping it on, calls
            // nothing.
            if (_checkInInitiallyRequired == false && _Site.CheckInRequired)
            {
                using (var serviceClient = ServiceClientHelper.GetCornwallServiceClient())
                {
                    // The using block disposes the service client as soon as the single seeding
                    // call returns or throws.
                    serviceClient.SeedCheckIns((short)this._Site.SiteId);
                }
            }
        }

        #endregion

        #region Dispose

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Sets the deactivation spinner to a range of 1 to 24 with a default of 18; LoadControls
        /// replaces that default with the site's value.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SiteProperties));
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._labelSiteNameImport = new System.Windows.Forms.Label();
            this._buttonSiteNameImport = new System.Windows.Forms.Button();
            this._comboBoxSiteNameImport = new System.Windows.Forms.ComboBox();
            this._checkBoxCheckInRequired = new System.Windows.Forms.CheckBox();
            this._labelAccessDeactivationTime = new System.Windows.Forms.Label();
            this._numericUpDownAccessDeactivation = new System.Windows.Forms.NumericUpDown();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._numericUpDownAccessDeactivation)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._numericUpDownAccessDeactivation);
            this._TabPageMain.Controls.Add(this._labelAccessDeactivationTime);
            this._TabPageMain.Controls.Add(this._checkBoxCheckInRequired);
            this._TabPageMain.Controls.Add(this._labelSiteNameImport);
            this._TabPageMain.Controls.Add(this._buttonSiteNameImport);
            this._TabPageMain.Controls.Add(this._comboBoxSiteNameImport);
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxSiteNameImport, 0);
            this._TabPageMain.Controls.SetChildIndex(this._buttonSiteNameImport, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelSiteNameImport, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxCheckInRequired, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelAccessDeactivationTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._numericUpDownAccessDeactivation, 0);
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            // 
            // _LabelImage
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _checkSetDefault
            // 
            this.helpProvider1.SetShowHelp(this._checkSetDefault, ((bool)(resources.GetObject("_checkSetDefault.ShowHelp"))));
            // 
            // _tabPagePermissions
            // 
            this.helpProvider1.SetShowHelp(this._tabPagePermissions, ((bool)(resources.GetObject("_tabPagePermissions.ShowHelp"))));
            // 
            // _labelSiteNameImport
            // 
            resources.ApplyResources(this._labelSiteNameImport, "_labelSiteNameImport");
            this._labelSiteNameImport.Name = "_labelSiteNameImport";
            this.helpProvider1.SetShowHelp(this._labelSiteNameImport, ((bool)(resources.GetObject("_labelSiteNameImport.ShowHelp"))));
            // 
            // _buttonSiteNameImport
            // 
            resources.ApplyResources(this._buttonSiteNameImport, "_buttonSiteNameImport");
            this._buttonSiteNameImport.Name = "_buttonSiteNameImport";
            this.helpProvider1.SetShowHelp(this._buttonSiteNameImport, ((bool)(resources.GetObject("_buttonSiteNameImport.ShowHelp"))));
            this._buttonSiteNameImport.UseVisualStyleBackColor = true;
            this._buttonSiteNameImport.Click += new System.EventHandler(this._buttonSiteNameImport_Click);
            // 
            // _comboBoxSiteNameImport
            // 
            this._comboBoxSiteNameImport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxSiteNameImport.FormattingEnabled = true;
            resources.ApplyResources(this._comboBoxSiteNameImport, "_comboBoxSiteNameImport");
            this._comboBoxSiteNameImport.Name = "_comboBoxSiteNameImport";
            this.helpProvider1.SetShowHelp(this._comboBoxSiteNameImport, ((bool)(resources.GetObject("_comboBoxSiteNameImport.ShowHelp"))));
            // 
            // _checkBoxCheckInRequired
            // 
            resources.ApplyResources(this._checkBoxCheckInRequired, "_checkBoxCheckInRequired");
            this._checkBoxCheckInRequired.Name = "_checkBoxCheckInRequired";
            this._checkBoxCheckInRequired.UseVisualStyleBackColor = true;
            // 
            // _labelAccessDeactivationTime
            // 
            resources.ApplyResources(this._labelAccessDeactivationTime, "_labelAccessDeactivationTime");
            this._labelAccessDeactivationTime.Name = "_labelAccessDeactivationTime";
            // 
            // _numericUpDownAccessDeactivation
            // 
            resources.ApplyResources(this._numericUpDownAccessDeactivation, "_numericUpDownAccessDeactivation");
            this._numericUpDownAccessDeactivation.Maximum = new decimal(new int[] {
            24,
            0,
            0,
            0});
            this._numericUpDownAccessDeactivation.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this._numericUpDownAccessDeactivation.Name = "_numericUpDownAccessDeactivation";
            this._numericUpDownAccessDeactivation.Value = new decimal(new int[] {
            18,
            0,
            0,
            0});
            // 
            // SiteProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "SiteProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._numericUpDownAccessDeactivation)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        private HelpProvider helpProvider1;
        bool _checkInInitiallyRequired;
        private System.Windows.Forms.Label _labelSiteNameImport;
        private System.Windows.Forms.Button _buttonSiteNameImport;
        private System.Windows.Forms.ComboBox _comboBoxSiteNameImport;
        private System.Windows.Forms.CheckBox _checkBoxCheckInRequired;
        private System.Windows.Forms.NumericUpDown _numericUpDownAccessDeactivation;
        private System.Windows.Forms.Label _labelAccessDeactivationTime;
        private System.ComponentModel.IContainer components;

        private void _buttonSiteNameImport_Click(object sender, EventArgs e)
        {
            // The combo is a DropDownList, so only a name from the imported list can be copied
            // into the name box.
            this._TextBoxName.Text = this._comboBoxSiteNameImport.SelectedItem.ToString();
        }

        private void HideNdeSiteNameImportUi()
        {
            this._labelSiteNameImport.Visible = false;
            this._comboBoxSiteNameImport.Visible = false;
            this._buttonSiteNameImport.Visible = false;
        }
    }
}
