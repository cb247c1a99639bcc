/*
 * A base dialog for editing transaction view properties: a row count, scroll direction, sources
 * and types, site, channel and panel filters, Engage sites and gateways, and columns. The
 * constructor builds the layout and creates empty id-to-setting maps. Subclasses call
 * PopulateSettings to fill those maps through one lazily created helper, read and write values
 * through the Load and Save wrappers, and override HandleOKButtonClick. OK runs the required check
 * and then the range check on the rows box, and calls the override only when both pass. Two
 * mouse-move handlers show an item's text as a tooltip only when it is wider than the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using TelmeVan.Common.UserControls;
using TelmeVan.BusinessObject;
using TelmeVan.CustomValidation;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    public class TransactionPropertiesBase : Form
    {
        /// <summary>
        /// Stays null until PopTransSettings is first read.
        /// </summary>
        private IPopulateTransactionSettings _popTransSettings = null;

        protected int _nNumberOfRows = 0;   //set default number of rows 
        /// <summary>
        /// The maps are created empty in the constructor and PopulateSettings passes these same
        /// instances to the helper, so what it fills is what subclasses read. Sources and types
        /// have one map each. Sites, Nde sites, gateways, channels and controllers each have a
        /// Filtered and an Unfiltered map.
        /// </summary>
        protected Dictionary<Int32, SettingObject> MapSourceTypeIdToSettings;
        protected Dictionary<Int32, SettingObject> MapTransactionTypeIdToSettings;
        protected Dictionary<Int32, SettingObject> MapSiteIdToSettingsFiltered;
        protected Dictionary<Int32, SettingObject> MapNdeSiteIdToSettingsFiltered;
        protected Dictionary<Int32, SettingObject> MapGatewayIdToSettingsFiltered;
        protected Dictionary<Int32, SettingObject> MapChannelIdToSettingsFiltered;
        protected Dictionary<Int32, SettingObject> MapControllerIdToSettingsFiltered;
        protected Dictionary<Int32, SettingObject> MapSiteIdToSettingsUnfiltered;
        protected Dictionary<Int32, SettingObject> MapNdeSiteIdToSettingsUnfiltered;
        protected Dictionary<Int32, SettingObject> MapChannelIdToSettingsUnfiltered;
        protected Dictionary<Int32, SettingObject> MapControllerIdToSettingsUnfiltered;
        protected Dictionary<Int32, SettingObject> MapGatewayIdToSettingsUnfiltered;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ImageList _ImageList;
        private System.Windows.Forms.Button _ButtonOK;
        private System.Windows.Forms.Button _ButtonCancel;
        private System.Windows.Forms.TabControl _TabControlMain;
        private TelmeVan.CustomValidation.RequiredFieldValidator _RequiredFieldValidatorRows;
        private TelmeVan.CustomValidation.RangeValidator _RangeValidatorRows;
        protected System.Windows.Forms.Label _LabelImage;
        protected System.Windows.Forms.Label _LabelInstructions;
        protected System.Windows.Forms.Label _LabelRows;
        protected System.Windows.Forms.Label _LabelSources;
        protected System.Windows.Forms.Label _LabelTypes;
        protected System.Windows.Forms.Label _LabelSites;
        protected System.Windows.Forms.Label _LabelChannels;
        protected System.Windows.Forms.Label _LabelPanels;
        protected System.Windows.Forms.Label _LabelColumns;
        protected System.Windows.Forms.TabPage _TabPageSettings;
        protected System.Windows.Forms.TabPage _TabPageTypes;
        protected System.Windows.Forms.TabPage _TabPageFilter;
        protected System.Windows.Forms.TabPage _TabPageColumns;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxSources;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxTypes;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxSites;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxChannels;
        protected System.Windows.Forms.GroupBox _GroupBoxScrollDirection;
        protected System.Windows.Forms.RadioButton _RadioButtonUp;
        protected System.Windows.Forms.RadioButton _RadioButtonDown;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxPanels;
        protected System.Windows.Forms.MaskedTextBox _MaskedTextBoxRows;
        protected System.Windows.Forms.ToolTip _ToolTip;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxColumns;
        private System.Windows.Forms.TabPage _tabPageEngage;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxEngageSites;
        protected System.Windows.Forms.Label lblNdeSites;
        protected TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl _CheckedListBoxGateways;
        protected System.Windows.Forms.Label lblGateways;

        /// <summary>
        /// Creates the helper on first access and returns that same instance afterwards, so
        /// PopulateSettings and every Load and Save wrapper work through one shared object.
        /// </summary>
        private IPopulateTransactionSettings PopTransSettings
        {
            get
            {
                if (_popTransSettings == null)
                {
                    _popTransSettings = new PopulateTransactionSettings();
                }
                return _popTransSettings;
            }
        }

        /// <summary>
        /// Falls inside the 1 to 32767 range that the rows validator accepts.
        /// </summary>
        protected const Int32 INITIAL_NUMBER_OF_ROWS = 50;  //set default number of rows 

        /// <summary>
        /// Starts as true, and the designer starts with the Up radio button checked.
        /// </summary>
        protected bool _bDirection = true;  // Set Default Scroll Direction to Forwards

        /// <summary>
        /// Holds the last Engage-sites item index used for the tooltip; -1 means none yet. Because
        /// it starts at -1, moves over empty space before any item is hovered also take the early
        /// return in the handler.
        /// </summary>
        private Int32 itemIndexHold = -1;

        /// <summary>
        /// Reads and writes the instructions label directly, so setting it replaces the text loaded
        /// from resources.
        /// </summary>
        public string Description
        {
            get
            {
                return _LabelInstructions.Text;
            }

            set
            {
                _LabelInstructions.Text = value;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TransactionPropertiesBase"/> class.
        /// </summary>
        public TransactionPropertiesBase()
        {
            InitializeComponent();

            MapSourceTypeIdToSettings = new Dictionary<Int32, SettingObject>();
            MapTransactionTypeIdToSettings = new Dictionary<Int32, SettingObject>();
            MapSiteIdToSettingsFiltered = new Dictionary<Int32, SettingObject>();
            MapNdeSiteIdToSettingsFiltered = new Dictionary<Int32, SettingObject>();
            MapGatewayIdToSettingsFiltered = new Dictionary<Int32, SettingObject>();
            MapChannelIdToSettingsFiltered = new Dictionary<Int32, SettingObject>();
            MapControllerIdToSettingsFiltered = new Dictionary<Int32, SettingObject>();
            MapSiteIdToSettingsUnfiltered = new Dictionary<Int32, SettingObject>();
            MapNdeSiteIdToSettingsUnfiltered = new Dictionary<Int32, SettingObject>();
            MapChannelIdToSettingsUnfiltered = new Dictionary<Int32, SettingObject>();
            MapControllerIdToSettingsUnfiltered = new Dictionary<Int32, SettingObject>();
            MapGatewayIdToSettingsUnfiltered = new Dictionary<Int32, SettingObject>();
            // The && binds tighter than ||, so the tab is removed when the context is initialized
            // and Engage is not licensed, or whenever this form is an AlarmAckTransProperties. If
            // the context is not initialized and the form is another type, the tab stays.
            if (AppContext.One.IsInitialized && !AppContext.One.Settings.EngageIsLicensed || this is AlarmAckTransProperties)
            {
                // Only detaches the page from the tab control; its controls are still created, so
                // subclasses can still reference them.
                _TabControlMain.TabPages.Remove(_tabPageEngage);
            }
        }

        /// <summary>
        /// Handles the Click event of the _ButtonOK control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void _ButtonOK_Click(object sender, EventArgs e)
        {
            try
            {
                // The required check runs before the range check, so an empty box is rejected
                // before any number is read. With the 1 to 32767 integer range, an entry such as 0
                // or 40000 fails, the override is not called and the dialog stays open.
                _RequiredFieldValidatorRows.Validate();
                if (_RequiredFieldValidatorRows.IsValid)
                {
                    _RangeValidatorRows.Validate();
                    if (_RangeValidatorRows.IsValid)
                    {
                        HandleOKButtonClick(sender, e);
                        // Set only after the override returns, so an exception thrown by the
                        // override skips this and goes to the catch.
                        DialogResult = DialogResult.OK;
                        Close();
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);

                // The error is traced, passed to the handler and shown, and then the dialog closes
                // with Cancel so the caller sees it as not saved. The base HandleOKButtonClick
                // always throws, so a subclass without an override ends up here on every OK.
                MessageBox.Show(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertySave, TelmeVan.Access.Common.Constant.HeaderSaveError,
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);

                DialogResult = DialogResult.Cancel;
                Close();
            }

        }

        /// <summary>
        /// Handles the MouseMove event of the _CheckedListBoxTypes control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.MouseEventArgs"/> instance containing the event data.</param>
        private void _CheckedListBoxTypes_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                // IndexFromPoint gives -1 when the pointer is not over an item, and then the
                // tooltip keeps whatever it was last set to.
                Int32 index = _CheckedListBoxTypes.IndexFromPoint(e.X, e.Y);
                if (index > -1)
                {
                    string currItem = _CheckedListBoxTypes.Items[index].ToString();
                    // The text is measured in the list's own font against its client width. For
                    // example, text 300 pixels wide in a 200-pixel list gets a tooltip, while
                    // shorter text sets an empty string that clears the previous one. This runs
                    // again on every mouse move.
                    using (Graphics g = _CheckedListBoxTypes.CreateGraphics())
                    {
                        if (g.MeasureString(currItem, _CheckedListBoxTypes.Font).Width > _CheckedListBoxTypes.ClientRectangle.Width)
                        {
                            _ToolTip.SetToolTip(_CheckedListBoxTypes, currItem);
                        }
                        else
                        {
                            _ToolTip.SetToolTip(_CheckedListBoxTypes, String.Empty);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // After the handler is called the exception is rethrown, so it leaves the event
                // handler.
                throw;
            }
        }

        /// <summary>
        /// Initializes the component.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TransactionPropertiesBase));
            this._ButtonCancel = new System.Windows.Forms.Button();
            this._LabelImage = new System.Windows.Forms.Label();
            this._ImageList = new System.Windows.Forms.ImageList(this.components);
            this._LabelInstructions = new System.Windows.Forms.Label();
            this._TabPageSettings = new System.Windows.Forms.TabPage();
            this._MaskedTextBoxRows = new System.Windows.Forms.MaskedTextBox();
            this._GroupBoxScrollDirection = new System.Windows.Forms.GroupBox();
            this._RadioButtonDown = new System.Windows.Forms.RadioButton();
            this._RadioButtonUp = new System.Windows.Forms.RadioButton();
            this._LabelRows = new System.Windows.Forms.Label();
            this._TabControlMain = new System.Windows.Forms.TabControl();
            this._TabPageTypes = new System.Windows.Forms.TabPage();
            this._CheckedListBoxTypes = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this._LabelTypes = new System.Windows.Forms.Label();
            this._LabelSources = new System.Windows.Forms.Label();
            this._CheckedListBoxSources = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this._TabPageFilter = new System.Windows.Forms.TabPage();
            this._CheckedListBoxPanels = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this._CheckedListBoxChannels = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this._CheckedListBoxSites = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this._LabelPanels = new System.Windows.Forms.Label();
            this._LabelChannels = new System.Windows.Forms.Label();
            this._LabelSites = new System.Windows.Forms.Label();
            this._tabPageEngage = new System.Windows.Forms.TabPage();
            this._CheckedListBoxGateways = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this.lblGateways = new System.Windows.Forms.Label();
            this._CheckedListBoxEngageSites = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this.lblNdeSites = new System.Windows.Forms.Label();
            this._TabPageColumns = new System.Windows.Forms.TabPage();
            this._CheckedListBoxColumns = new TelmeVan.Common.UserControls.EnhancedCheckedListBoxControl();
            this._LabelColumns = new System.Windows.Forms.Label();
            this._ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this._ButtonOK = new System.Windows.Forms.Button();
            this._RequiredFieldValidatorRows = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._RangeValidatorRows = new TelmeVan.CustomValidation.RangeValidator();
            this._TabPageSettings.SuspendLayout();
            this._GroupBoxScrollDirection.SuspendLayout();
            this._TabControlMain.SuspendLayout();
            this._TabPageTypes.SuspendLayout();
            this._TabPageFilter.SuspendLayout();
            this._tabPageEngage.SuspendLayout();
            this._TabPageColumns.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorRows)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorRows)).BeginInit();
            this.SuspendLayout();
            // 
            // _ButtonCancel
            // 
            this._ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this._ButtonCancel.Name = "_ButtonCancel";
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._LabelImage.ImageList = this._ImageList;
            this._LabelImage.Name = "_LabelImage";
            // 
            // _ImageList
            // 
            this._ImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("_ImageList.ImageStream")));
            this._ImageList.TransparentColor = System.Drawing.Color.Silver;
            this._ImageList.Images.SetKeyName(0, "");
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._LabelInstructions.Name = "_LabelInstructions";
            // 
            // _TabPageSettings
            // 
            this._TabPageSettings.BackColor = System.Drawing.Color.White;
            this._TabPageSettings.Controls.Add(this._MaskedTextBoxRows);
            this._TabPageSettings.Controls.Add(this._GroupBoxScrollDirection);
            this._TabPageSettings.Controls.Add(this._LabelRows);
            resources.ApplyResources(this._TabPageSettings, "_TabPageSettings");
            this._TabPageSettings.Name = "_TabPageSettings";
            // 
            // _MaskedTextBoxRows
            // 
            this._MaskedTextBoxRows.AllowPromptAsInput = false;
            this._MaskedTextBoxRows.AsciiOnly = true;
            this._MaskedTextBoxRows.BeepOnError = true;
            this._MaskedTextBoxRows.HidePromptOnLeave = true;
            resources.ApplyResources(this._MaskedTextBoxRows, "_MaskedTextBoxRows");
            this._MaskedTextBoxRows.Name = "_MaskedTextBoxRows";
            // 
            // _GroupBoxScrollDirection
            // 
            this._GroupBoxScrollDirection.Controls.Add(this._RadioButtonDown);
            this._GroupBoxScrollDirection.Controls.Add(this._RadioButtonUp);
            resources.ApplyResources(this._GroupBoxScrollDirection, "_GroupBoxScrollDirection");
            this._GroupBoxScrollDirection.Name = "_GroupBoxScrollDirection";
            this._GroupBoxScrollDirection.TabStop = false;
            // 
            // _RadioButtonDown
            // 
            resources.ApplyResources(this._RadioButtonDown, "_RadioButtonDown");
            this._RadioButtonDown.Name = "_RadioButtonDown";
            // 
            // _RadioButtonUp
            // 
            this._RadioButtonUp.Checked = true;
            resources.ApplyResources(this._RadioButtonUp, "_RadioButtonUp");
            this._RadioButtonUp.Name = "_RadioButtonUp";
            this._RadioButtonUp.TabStop = true;
            // 
            // _LabelRows
            // 
            resources.ApplyResources(this._LabelRows, "_LabelRows");
            this._LabelRows.Name = "_LabelRows";
            // 
            // _TabControlMain
            // 
            this._TabControlMain.Controls.Add(this._TabPageSettings);
            this._TabControlMain.Controls.Add(this._TabPageTypes);
            this._TabControlMain.Controls.Add(this._TabPageFilter);
            this._TabControlMain.Controls.Add(this._tabPageEngage);
            this._TabControlMain.Controls.Add(this._TabPageColumns);
            resources.ApplyResources(this._TabControlMain, "_TabControlMain");
            this._TabControlMain.Name = "_TabControlMain";
            this._TabControlMain.SelectedIndex = 0;
            // 
            // _TabPageTypes
            // 
            this._TabPageTypes.BackColor = System.Drawing.Color.White;
            this._TabPageTypes.Controls.Add(this._CheckedListBoxTypes);
            this._TabPageTypes.Controls.Add(this._LabelTypes);
            this._TabPageTypes.Controls.Add(this._LabelSources);
            this._TabPageTypes.Controls.Add(this._CheckedListBoxSources);
            resources.ApplyResources(this._TabPageTypes, "_TabPageTypes");
            this._TabPageTypes.Name = "_TabPageTypes";
            // 
            // _CheckedListBoxTypes
            // 
            this._CheckedListBoxTypes.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxTypes, "_CheckedListBoxTypes");
            this._CheckedListBoxTypes.Name = "_CheckedListBoxTypes";
            this._CheckedListBoxTypes.MouseMove += new System.Windows.Forms.MouseEventHandler(this._CheckedListBoxTypes_MouseMove);
            // 
            // _LabelTypes
            // 
            resources.ApplyResources(this._LabelTypes, "_LabelTypes");
            this._LabelTypes.Name = "_LabelTypes";
            // 
            // _LabelSources
            // 
            resources.ApplyResources(this._LabelSources, "_LabelSources");
            this._LabelSources.Name = "_LabelSources";
            // 
            // _CheckedListBoxSources
            // 
            this._CheckedListBoxSources.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxSources, "_CheckedListBoxSources");
            this._CheckedListBoxSources.Name = "_CheckedListBoxSources";
            // 
            // _TabPageFilter
            // 
            this._TabPageFilter.BackColor = System.Drawing.Color.White;
            this._TabPageFilter.Controls.Add(this._CheckedListBoxPanels);
            this._TabPageFilter.Controls.Add(this._CheckedListBoxChannels);
            this._TabPageFilter.Controls.Add(this._CheckedListBoxSites);
            this._TabPageFilter.Controls.Add(this._LabelPanels);
            this._TabPageFilter.Controls.Add(this._LabelChannels);
            this._TabPageFilter.Controls.Add(this._LabelSites);
            resources.ApplyResources(this._TabPageFilter, "_TabPageFilter");
            this._TabPageFilter.Name = "_TabPageFilter";
            // 
            // _CheckedListBoxPanels
            // 
            this._CheckedListBoxPanels.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxPanels, "_CheckedListBoxPanels");
            this._CheckedListBoxPanels.Name = "_CheckedListBoxPanels";
            // 
            // _CheckedListBoxChannels
            // 
            this._CheckedListBoxChannels.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxChannels, "_CheckedListBoxChannels");
            this._CheckedListBoxChannels.Name = "_CheckedListBoxChannels";
            // 
            // _CheckedListBoxSites
            // 
            this._CheckedListBoxSites.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxSites, "_CheckedListBoxSites");
            this._CheckedListBoxSites.Name = "_CheckedListBoxSites";
            // 
            // _LabelPanels
            // 
            resources.ApplyResources(this._LabelPanels, "_LabelPanels");
            this._LabelPanels.Name = "_LabelPanels";
            // 
            // _LabelChannels
            // 
            resources.ApplyResources(this._LabelChannels, "_LabelChannels");
            this._LabelChannels.Name = "_LabelChannels";
            // 
            // _LabelSites
            // 
            resources.ApplyResources(this._LabelSites, "_LabelSites");
            this._LabelSites.Name = "_LabelSites";
            // 
            // _tabPageEngage
            // 
            this._tabPageEngage.Controls.Add(this._CheckedListBoxGateways);
            this._tabPageEngage.Controls.Add(this.lblGateways);
            this._tabPageEngage.Controls.Add(this._CheckedListBoxEngageSites);
            this._tabPageEngage.Controls.Add(this.lblNdeSites);
            resources.ApplyResources(this._tabPageEngage, "_tabPageEngage");
            this._tabPageEngage.Name = "_tabPageEngage";
            this._tabPageEngage.UseVisualStyleBackColor = true;
            // 
            // _CheckedListBoxGateways
            // 
            this._CheckedListBoxGateways.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxGateways, "_CheckedListBoxGateways");
            this._CheckedListBoxGateways.Name = "_CheckedListBoxGateways";
            // 
            // lblGateways
            // 
            resources.ApplyResources(this.lblGateways, "lblGateways");
            this.lblGateways.Name = "lblGateways";
            // 
            // _CheckedListBoxEngageSites
            // 
            this._CheckedListBoxEngageSites.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxEngageSites, "_CheckedListBoxEngageSites");
            this._CheckedListBoxEngageSites.Name = "_CheckedListBoxEngageSites";
            this._CheckedListBoxEngageSites.MouseMove += new System.Windows.Forms.MouseEventHandler(this._CheckedListBoxNdeSites_MouseMove);
            // 
            // lblNdeSites
            // 
            resources.ApplyResources(this.lblNdeSites, "lblNdeSites");
            this.lblNdeSites.Name = "lblNdeSites";
            // 
            // _TabPageColumns
            // 
            this._TabPageColumns.BackColor = System.Drawing.Color.White;
            this._TabPageColumns.Controls.Add(this._CheckedListBoxColumns);
            this._TabPageColumns.Controls.Add(this._LabelColumns);
            resources.ApplyResources(this._TabPageColumns, "_TabPageColumns");
            this._TabPageColumns.Name = "_TabPageColumns";
            // 
            // _CheckedListBoxColumns
            // 
            this._CheckedListBoxColumns.CheckOnClick = true;
            resources.ApplyResources(this._CheckedListBoxColumns, "_CheckedListBoxColumns");
            this._CheckedListBoxColumns.Name = "_CheckedListBoxColumns";
            // 
            // _LabelColumns
            // 
            resources.ApplyResources(this._LabelColumns, "_LabelColumns");
            this._LabelColumns.Name = "_LabelColumns";
            // 
            // _ButtonOK
            // 
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            this._ButtonOK.Name = "_ButtonOK";
            this._ButtonOK.Click += new System.EventHandler(this._ButtonOK_Click);
            // 
            // _RequiredFieldValidatorRows
            // 
            this._RequiredFieldValidatorRows.ControlToValidate = this._MaskedTextBoxRows;
            resources.ApplyResources(this._RequiredFieldValidatorRows, "_RequiredFieldValidatorRows");
            // 
            // _RangeValidatorRows
            // 
            this._RangeValidatorRows.ControlToValidate = this._MaskedTextBoxRows;
            resources.ApplyResources(this._RangeValidatorRows, "_RangeValidatorRows");
            this._RangeValidatorRows.MaximumValue = "32767";
            this._RangeValidatorRows.MinimumValue = "1";
            this._RangeValidatorRows.Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // TransactionPropertiesBase
            // 
            this.AcceptButton = this._ButtonOK;
            resources.ApplyResources(this, "$this");
            this.CancelButton = this._ButtonCancel;
            this.Controls.Add(this._ButtonOK);
            this.Controls.Add(this._TabControlMain);
            this.Controls.Add(this._LabelImage);
            this.Controls.Add(this._LabelInstructions);
            this.Controls.Add(this._ButtonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "TransactionPropertiesBase";
            this._TabPageSettings.ResumeLayout(false);
            this._TabPageSettings.PerformLayout();
            this._GroupBoxScrollDirection.ResumeLayout(false);
            this._TabControlMain.ResumeLayout(false);
            this._TabPageTypes.ResumeLayout(false);
            this._TabPageFilter.ResumeLayout(false);
            this._tabPageEngage.ResumeLayout(false);
            this._TabPageColumns.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorRows)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RangeValidatorRows)).EndInit();
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Keep each argument matched to the helper's parameter order, which differs between
        /// groups. Filtered Nde sites come before filtered sites, unfiltered sites come before
        /// unfiltered Nde sites, and the gateway pair is last. If the handler returns true the
        /// exception is rethrown; otherwise the method returns normally.
        /// </summary>
        [Localizable(false)]
        protected void PopulateSettings()
        {
            try
            {
                this.PopTransSettings.PopulateSettingsArrays(
                    MapSourceTypeIdToSettings, MapTransactionTypeIdToSettings,
                    MapNdeSiteIdToSettingsFiltered, MapSiteIdToSettingsFiltered, MapChannelIdToSettingsFiltered, MapControllerIdToSettingsFiltered, 
                    MapSiteIdToSettingsUnfiltered, MapNdeSiteIdToSettingsUnfiltered,
                    MapChannelIdToSettingsUnfiltered, MapControllerIdToSettingsUnfiltered,
                    MapGatewayIdToSettingsFiltered, MapGatewayIdToSettingsUnfiltered);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Finds the item by equality with the column name. A name that is not in the list makes
        /// IndexOf return -1, and any exception that SetItemChecked then throws is traced and
        /// rethrown.
        /// </summary>
        [Localizable(false)]
        protected void LoadColumnCheckboxCheckedValue(string sColumnName, bool bValue)
        {
            try
            {
                var Value = _CheckedListBoxColumns.Items.IndexOf(sColumnName);
                _CheckedListBoxColumns.SetItemChecked(Value, bValue);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// This and the following wrappers forward unchanged to the shared helper, so subclasses
        /// never reach it directly.
        /// </summary>
        protected bool LoadMemberBool(object key, bool defaultvalue)
        {
            return this.PopTransSettings.LoadMemberBool(key, defaultvalue);
        }

        protected Int32 LoadMemberInt(object key, Int32 defaultvalue)
        {
            return this.PopTransSettings.LoadMemberInt(key, defaultvalue);
        }

        /// <summary>
        /// Takes a map that was already populated and returns whatever map the helper produces for
        /// the key.
        /// </summary>
        protected Dictionary<Int32,SettingObject> LoadMemberSettings(object key, Dictionary<Int32, SettingObject> mapIdToSettingsPopulated)
        {
            return this.PopTransSettings.LoadMemberSettings(key, mapIdToSettingsPopulated);
        }

        protected void SaveMemberSettings(object objKey, Dictionary<Int32, SettingObject> mapIdToSettings)
        {
            this.PopTransSettings.SaveMemberSettings(objKey, mapIdToSettings);
        }

        protected void SaveMemberInt(object objKey, Int32 nValue)
        {
            this.PopTransSettings.SaveMemberInt(objKey, nValue);
        }

        protected void SaveMemberBool(object objKey, bool bValue)
        {
            this.PopTransSettings.SaveMemberBool(objKey, bValue);
        }

        /// <summary>
        /// Goes through the same helper instance that the Save wrappers wrote to.
        /// </summary>
        protected void SaveCurrentStateToDB()
        {
            this.PopTransSettings.SaveCurrentStateToDB();
        } 

        /// <summary>
        /// Subclasses must override this. In the base form it throws, which sends OK into the error
        /// path of _ButtonOK_Click.
        /// </summary>
        protected virtual void HandleOKButtonClick(object sender, EventArgs e)
        {
            throw new NotImplementedException(ResConstants.VirtualMethodOverrideErrorText);
        }

        /// <summary>
        /// Tooltip handler for the Engage sites list. Unlike the types handler, it remembers the
        /// last item and does no work while the pointer stays on it.
        /// </summary>
        private void _CheckedListBoxNdeSites_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                Int32 index = _CheckedListBoxEngageSites.IndexFromPoint(e.X, e.Y);

                // Returns early on the same index, so the text is not measured again on every
                // move. Because the hold is not reset on -1, leaving the list and coming back to
                // the same item also returns here.
                if (index == this.itemIndexHold) { return; }

                if (index > -1)
                {
                    this.itemIndexHold = index;
                    string currItem = _CheckedListBoxEngageSites.Items[index].ToString();
                    Graphics g = _CheckedListBoxEngageSites.CreateGraphics();

                    // The text is measured in the types list's font but compared with this list's
                    // client width. The empty-string result clears the tooltip for items that fit.
                    _ToolTip.SetToolTip(
                        _CheckedListBoxEngageSites, 
                        g.MeasureString(currItem, _CheckedListBoxTypes.Font).Width > _CheckedListBoxEngageSites.ClientRectangle.Width
                        ? currItem
                        : String.Empty);
                    
                    // Disposed by hand here rather than through a using block.
                    g.Dispose();
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // After the handler is called the exception is rethrown, the same as in the types
                // handler.
                throw;
            }
        }
    }
}
