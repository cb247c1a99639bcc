/*
 * Provides the WinForms properties dialog that edits a Channel object. InitializeComponent builds
 * the controls, validators and help bindings, and the constructors keep the same channel both as
 * the base access object and as a typed reference. LoadControls filters the comm type list, binds
 * the combos and copies channel values into the controls. Changing the comm type runs a handler
 * that shows or hides fields and normalizes their text, and each validator checks its field only
 * while that field is visible. GetControls writes the controls back into the channel and clears
 * every SCP's comm string when the channel moves between a TCP and a non-TCP comm type.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.Common;
using TelmeVan.Controls;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Linq;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Channel Properties UI
    /// </summary>
    [SuppressMessage("StyleCop.CSharp.MaintainabilityRules", "SA1400:AccessModifierMustBeDeclared", Justification = "Designer code cannot be altered")] 
    public class ChannelProperties : PropertiesBase
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;      
        #region Windows controls

        private System.Windows.Forms.TextBox _textBoxModemName;
        private System.Windows.Forms.TextBox _textBoxTCPIPRetryConnect;
        /// <summary>
        /// Shown only for the serial and modem comm types; the comm type handler toggles its
        /// visibility.
        /// </summary>
        private System.Windows.Forms.ComboBox _comboBoxRTSMode;
        private System.Windows.Forms.Label _labelComputerName;
        private System.Windows.Forms.Label _labelModemName;
        private System.Windows.Forms.TextBox _textBoxSCPReplyTimeout;
        private System.Windows.Forms.Label _labelTCPIPRetryConnect;
        private System.Windows.Forms.Label _labelReplyTimeout;
        private System.Windows.Forms.Label _labelPortNumber;
        private System.Windows.Forms.Label _labelBaudRate;
        /// <summary>
        /// Bound directly to the baud rate lookup table in LoadControls and shown only for RS232.
        /// </summary>
        private ComboBox _comboBoxBaudRate;
        private System.Windows.Forms.Label _labelCommType;
        private System.Windows.Forms.Label _labelRTSMode;
        private System.Windows.Forms.Button _buttonBrowse;
        private System.Windows.Forms.TextBox _textBoxComputerName;
        /// <summary>
        /// Its SelectedIndexChanged handler drives which of the other fields are visible and how
        /// their text is normalized.
        /// </summary>
        private ComboBox _comboBoxCommType;
        /// <summary>
        /// Each custom validator passes when its control is hidden, so visibility set by the comm
        /// type handler decides which checks take part.
        /// </summary>
        private CustomValidator _customValidatorModem;
        private CustomValidator _customValidatorPort;
        private CustomValidator _customValidatorComputerName;
        private System.Windows.Forms.TextBox _textBoxPortNumber;
        /// <summary>
        /// Despite its name, this validator checks the TCP retry connect interval box, not a reply
        /// timeout.
        /// </summary>
        private CustomValidator _customValidatorTCPReply;
        private HelpProvider _helpProvider;

        /// <summary>
        /// SCP Reply validator
        /// </summary>
        private CustomValidator _customValidatorSCPReply;

        #endregion
        /// <summary>
        /// Persistent object
        /// </summary>
        private readonly Channel _channel;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }

            // The base dispose runs after this class's own container so base-owned resources are
            // released last.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChannelProperties));
            this._customValidatorComputerName = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxComputerName = new System.Windows.Forms.TextBox();
            this._customValidatorModem = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxModemName = new System.Windows.Forms.TextBox();
            this._customValidatorPort = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxPortNumber = new System.Windows.Forms.TextBox();
            this._customValidatorSCPReply = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxSCPReplyTimeout = new System.Windows.Forms.TextBox();
            this._textBoxTCPIPRetryConnect = new System.Windows.Forms.TextBox();
            this._comboBoxRTSMode = new System.Windows.Forms.ComboBox();
            this._labelComputerName = new System.Windows.Forms.Label();
            this._labelModemName = new System.Windows.Forms.Label();
            this._labelTCPIPRetryConnect = new System.Windows.Forms.Label();
            this._labelReplyTimeout = new System.Windows.Forms.Label();
            this._labelPortNumber = new System.Windows.Forms.Label();
            this._labelBaudRate = new System.Windows.Forms.Label();
            this._comboBoxCommType = new System.Windows.Forms.ComboBox();
            this._comboBoxBaudRate = new System.Windows.Forms.ComboBox();
            this._labelCommType = new System.Windows.Forms.Label();
            this._labelRTSMode = new System.Windows.Forms.Label();
            this._buttonBrowse = new System.Windows.Forms.Button();
            this._customValidatorTCPReply = new TelmeVan.CustomValidation.CustomValidator();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorComputerName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorModem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorSCPReply)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorTCPReply)).BeginInit();
            this.SuspendLayout();
            // 
            // _helpProvider
            // 
            _helpProvider.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            this._TabPageMain.Controls.Add(this._textBoxModemName);
            this._TabPageMain.Controls.Add(this._textBoxTCPIPRetryConnect);
            this._TabPageMain.Controls.Add(this._comboBoxRTSMode);
            this._TabPageMain.Controls.Add(this._labelComputerName);
            this._TabPageMain.Controls.Add(this._labelModemName);
            this._TabPageMain.Controls.Add(this._textBoxSCPReplyTimeout);
            this._TabPageMain.Controls.Add(this._labelPortNumber);
            this._TabPageMain.Controls.Add(this._textBoxPortNumber);
            this._TabPageMain.Controls.Add(this._labelBaudRate);
            this._TabPageMain.Controls.Add(this._comboBoxCommType);
            this._TabPageMain.Controls.Add(this._comboBoxBaudRate);
            this._TabPageMain.Controls.Add(this._labelCommType);
            this._TabPageMain.Controls.Add(this._labelRTSMode);
            this._TabPageMain.Controls.Add(this._buttonBrowse);
            this._TabPageMain.Controls.Add(this._textBoxComputerName);
            this._TabPageMain.Controls.Add(this._labelReplyTimeout);
            this._TabPageMain.Controls.Add(this._labelTCPIPRetryConnect);
            _helpProvider.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._labelTCPIPRetryConnect, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelReplyTimeout, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxComputerName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._buttonBrowse, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelRTSMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelCommType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxBaudRate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxCommType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelBaudRate, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxPortNumber, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelPortNumber, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxSCPReplyTimeout, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelModemName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelComputerName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxRTSMode, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxTCPIPRetryConnect, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxModemName, 0);
            _helpProvider.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            _helpProvider.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            _helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            _helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            _helpProvider.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            _helpProvider.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            _helpProvider.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            _helpProvider.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            _helpProvider.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _customValidatorComputerName
            // 
            this._customValidatorComputerName.ControlToValidate = this._textBoxComputerName;
            resources.ApplyResources(this._customValidatorComputerName, "_customValidatorComputerName");
            this._customValidatorComputerName.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorComputerName_Validating);
            // 
            // _textBoxComputerName
            // 
            _helpProvider.SetHelpKeyword(this._textBoxComputerName, resources.GetString("_textBoxComputerName.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._textBoxComputerName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxComputerName.HelpNavigator"))));
            resources.ApplyResources(this._textBoxComputerName, "_textBoxComputerName");
            this._textBoxComputerName.Name = "_textBoxComputerName";
            _helpProvider.SetShowHelp(this._textBoxComputerName, ((bool)(resources.GetObject("_textBoxComputerName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxComputerName, resources.GetString("_textBoxComputerName.ToolTip"));
            // 
            // _customValidatorModem
            // 
            this._customValidatorModem.ControlToValidate = this._textBoxModemName;
            resources.ApplyResources(this._customValidatorModem, "_customValidatorModem");
            this._customValidatorModem.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorModem_Validating);
            // 
            // _textBoxModemName
            // 
            _helpProvider.SetHelpKeyword(this._textBoxModemName, resources.GetString("_textBoxModemName.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._textBoxModemName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxModemName.HelpNavigator"))));
            resources.ApplyResources(this._textBoxModemName, "_textBoxModemName");
            this._textBoxModemName.Name = "_textBoxModemName";
            _helpProvider.SetShowHelp(this._textBoxModemName, ((bool)(resources.GetObject("_textBoxModemName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxModemName, resources.GetString("_textBoxModemName.ToolTip"));
            // 
            // _customValidatorPort
            // 
            this._customValidatorPort.ControlToValidate = this._textBoxPortNumber;
            resources.ApplyResources(this._customValidatorPort, "_customValidatorPort");
            this._customValidatorPort.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorPort_Validating);
            // 
            // _textBoxPortNumber
            // 
            _helpProvider.SetHelpKeyword(this._textBoxPortNumber, resources.GetString("_textBoxPortNumber.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._textBoxPortNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxPortNumber.HelpNavigator"))));
            resources.ApplyResources(this._textBoxPortNumber, "_textBoxPortNumber");
            this._textBoxPortNumber.Name = "_textBoxPortNumber";
            _helpProvider.SetShowHelp(this._textBoxPortNumber, ((bool)(resources.GetObject("_textBoxPortNumber.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxPortNumber, resources.GetString("_textBoxPortNumber.ToolTip"));
            // 
            // _customValidatorSCPReply
            // 
            this._customValidatorSCPReply.ControlToValidate = this._textBoxSCPReplyTimeout;
            resources.ApplyResources(this._customValidatorSCPReply, "_customValidatorSCPReply");
            this._customValidatorSCPReply.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorSCPReply_Validating);
            // 
            // _textBoxSCPReplyTimeout
            // 
            _helpProvider.SetHelpKeyword(this._textBoxSCPReplyTimeout, resources.GetString("_textBoxSCPReplyTimeout.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._textBoxSCPReplyTimeout, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxSCPReplyTimeout.HelpNavigator"))));
            resources.ApplyResources(this._textBoxSCPReplyTimeout, "_textBoxSCPReplyTimeout");
            this._textBoxSCPReplyTimeout.Name = "_textBoxSCPReplyTimeout";
            _helpProvider.SetShowHelp(this._textBoxSCPReplyTimeout, ((bool)(resources.GetObject("_textBoxSCPReplyTimeout.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxSCPReplyTimeout, resources.GetString("_textBoxSCPReplyTimeout.ToolTip"));
            // 
            // _textBoxTCPIPRetryConnect
            // 
            _helpProvider.SetHelpKeyword(this._textBoxTCPIPRetryConnect, resources.GetString("_textBoxTCPIPRetryConnect.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._textBoxTCPIPRetryConnect, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxTCPIPRetryConnect.HelpNavigator"))));
            resources.ApplyResources(this._textBoxTCPIPRetryConnect, "_textBoxTCPIPRetryConnect");
            this._textBoxTCPIPRetryConnect.Name = "_textBoxTCPIPRetryConnect";
            _helpProvider.SetShowHelp(this._textBoxTCPIPRetryConnect, ((bool)(resources.GetObject("_textBoxTCPIPRetryConnect.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxTCPIPRetryConnect, resources.GetString("_textBoxTCPIPRetryConnect.ToolTip"));
            // 
            // _comboBoxRTSMode
            // 
            this._comboBoxRTSMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _helpProvider.SetHelpKeyword(this._comboBoxRTSMode, resources.GetString("_comboBoxRTSMode.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._comboBoxRTSMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxRTSMode.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxRTSMode, "_comboBoxRTSMode");
            this._comboBoxRTSMode.Name = "_comboBoxRTSMode";
            _helpProvider.SetShowHelp(this._comboBoxRTSMode, ((bool)(resources.GetObject("_comboBoxRTSMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxRTSMode, resources.GetString("_comboBoxRTSMode.ToolTip"));
            this._comboBoxRTSMode.SelectedIndexChanged += new EventHandler(_comboBoxRTSMode_SelectedIndexChanged);
            // 
            // _labelComputerName
            // 
            _helpProvider.SetHelpKeyword(this._labelComputerName, resources.GetString("_labelComputerName.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelComputerName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelComputerName.HelpNavigator"))));
            resources.ApplyResources(this._labelComputerName, "_labelComputerName");
            this._labelComputerName.Name = "_labelComputerName";
            _helpProvider.SetShowHelp(this._labelComputerName, ((bool)(resources.GetObject("_labelComputerName.ShowHelp"))));
            // 
            // _labelModemName
            // 
            _helpProvider.SetHelpKeyword(this._labelModemName, resources.GetString("_labelModemName.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelModemName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelModemName.HelpNavigator"))));
            resources.ApplyResources(this._labelModemName, "_labelModemName");
            this._labelModemName.Name = "_labelModemName";
            _helpProvider.SetShowHelp(this._labelModemName, ((bool)(resources.GetObject("_labelModemName.ShowHelp"))));
            // 
            // _labelTCPIPRetryConnect
            // 
            _helpProvider.SetHelpKeyword(this._labelTCPIPRetryConnect, resources.GetString("_labelTCPIPRetryConnect.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelTCPIPRetryConnect, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelTCPIPRetryConnect.HelpNavigator"))));
            resources.ApplyResources(this._labelTCPIPRetryConnect, "_labelTCPIPRetryConnect");
            this._labelTCPIPRetryConnect.Name = "_labelTCPIPRetryConnect";
            _helpProvider.SetShowHelp(this._labelTCPIPRetryConnect, ((bool)(resources.GetObject("_labelTCPIPRetryConnect.ShowHelp"))));
            // 
            // _labelReplyTimeout
            // 
            _helpProvider.SetHelpKeyword(this._labelReplyTimeout, resources.GetString("_labelReplyTimeout.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelReplyTimeout, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelReplyTimeout.HelpNavigator"))));
            resources.ApplyResources(this._labelReplyTimeout, "_labelReplyTimeout");
            this._labelReplyTimeout.Name = "_labelReplyTimeout";
            _helpProvider.SetShowHelp(this._labelReplyTimeout, ((bool)(resources.GetObject("_labelReplyTimeout.ShowHelp"))));
            // 
            // _labelPortNumber
            // 
            _helpProvider.SetHelpKeyword(this._labelPortNumber, resources.GetString("_labelPortNumber.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelPortNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelPortNumber.HelpNavigator"))));
            resources.ApplyResources(this._labelPortNumber, "_labelPortNumber");
            this._labelPortNumber.Name = "_labelPortNumber";
            _helpProvider.SetShowHelp(this._labelPortNumber, ((bool)(resources.GetObject("_labelPortNumber.ShowHelp"))));
            // 
            // _labelBaudRate
            // 
            _helpProvider.SetHelpKeyword(this._labelBaudRate, resources.GetString("_labelBaudRate.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelBaudRate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelBaudRate.HelpNavigator"))));
            resources.ApplyResources(this._labelBaudRate, "_labelBaudRate");
            this._labelBaudRate.Name = "_labelBaudRate";
            _helpProvider.SetShowHelp(this._labelBaudRate, ((bool)(resources.GetObject("_labelBaudRate.ShowHelp"))));
            // 
            // _comboBoxCommType
            // 
            this._comboBoxCommType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _helpProvider.SetHelpKeyword(this._comboBoxCommType, resources.GetString("_comboBoxCommType.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._comboBoxCommType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxCommType.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxCommType, "_comboBoxCommType");
            this._comboBoxCommType.Name = "_comboBoxCommType";
            _helpProvider.SetShowHelp(this._comboBoxCommType, ((bool)(resources.GetObject("_comboBoxCommType.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxCommType, resources.GetString("_comboBoxCommType.ToolTip"));
            this._comboBoxCommType.SelectedIndexChanged += new EventHandler(_comboBoxCommType_SelectedIndexChanged);
            // 
            // _comboBoxBaudRate
            // 
            this._comboBoxBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _helpProvider.SetHelpKeyword(this._comboBoxBaudRate, resources.GetString("_comboBoxBaudRate.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._comboBoxBaudRate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxBaudRate.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxBaudRate, "_comboBoxBaudRate");
            this._comboBoxBaudRate.Name = "_comboBoxBaudRate";
            _helpProvider.SetShowHelp(this._comboBoxBaudRate, ((bool)(resources.GetObject("_comboBoxBaudRate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxBaudRate, resources.GetString("_comboBoxBaudRate.ToolTip"));
            // 
            // _labelCommType
            // 
            _helpProvider.SetHelpKeyword(this._labelCommType, resources.GetString("_labelCommType.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelCommType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelCommType.HelpNavigator"))));
            resources.ApplyResources(this._labelCommType, "_labelCommType");
            this._labelCommType.Name = "_labelCommType";
            _helpProvider.SetShowHelp(this._labelCommType, ((bool)(resources.GetObject("_labelCommType.ShowHelp"))));
            // 
            // _labelRTSMode
            // 
            _helpProvider.SetHelpKeyword(this._labelRTSMode, resources.GetString("_labelRTSMode.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._labelRTSMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelRTSMode.HelpNavigator"))));
            resources.ApplyResources(this._labelRTSMode, "_labelRTSMode");
            this._labelRTSMode.Name = "_labelRTSMode";
            _helpProvider.SetShowHelp(this._labelRTSMode, ((bool)(resources.GetObject("_labelRTSMode.ShowHelp"))));
            // 
            // _buttonBrowse
            // 
            _helpProvider.SetHelpKeyword(this._buttonBrowse, resources.GetString("_buttonBrowse.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this._buttonBrowse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonBrowse.HelpNavigator"))));
            resources.ApplyResources(this._buttonBrowse, "_buttonBrowse");
            this._buttonBrowse.Name = "_buttonBrowse";
            _helpProvider.SetShowHelp(this._buttonBrowse, ((bool)(resources.GetObject("_buttonBrowse.ShowHelp"))));
            this._ToolTip.SetToolTip(this._buttonBrowse, resources.GetString("_buttonBrowse.ToolTip"));
            // 
            // _customValidatorTCPReply
            // 
            this._customValidatorTCPReply.ControlToValidate = this._textBoxTCPIPRetryConnect;
            resources.ApplyResources(this._customValidatorTCPReply, "_customValidatorTCPReply");
            this._customValidatorTCPReply.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorTCPReply_Validating);
            // 
            // ChannelProperties
            // 
            resources.ApplyResources(this, "$this");
            _helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            _helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "ChannelProperties";
            _helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorComputerName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorModem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorSCPReply)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorTCPReply)).EndInit();
            this.ResumeLayout(false);

        }

        #region Constructors and Initializers

        /// <summary>
        /// Create a new instance of ChannelProperties
        /// </summary>
        /// <param name="channel"></param>
        [Localizable(false)]
        public ChannelProperties(Channel channel)
        {
            // Must run first because it creates _helpProvider, which the help namespace assignment
            // below dereferences.
            this.InitializeComponent();
            // The same channel goes to the base access object field and to the typed _channel
            // field that LoadControls and GetControls use.
            this._AccessObject = channel;
            _channel = channel;
            // Builds the help file path from the startup folder and the current UI culture name,
            // so a culture of en-US gives StartupPath\en-US\ followed by the .chm file name.
            this._helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}", Application.StartupPath, System.Threading.Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
        }

        /// <summary>
        /// Create a new instance of ChannelProperties
        /// </summary>
        /// <param name="channel"></param>
        /// <param name="isEditMode"></param>
        [Localizable(false)]
        public ChannelProperties(Channel channel, bool isEditMode)
        {
            this.InitializeComponent();
            this._AccessObject = channel;
            _channel = channel;
            this._helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}", Application.StartupPath, System.Threading.Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
            // This constructor differs from the one above only by setting IsEditMode after the
            // shared setup.
            this.IsEditMode = isEditMode;
        }


        #endregion

        #region Implementations

        /// <summary>
        /// Load all of the controls on the form.
        /// </summary>
        [Localizable(false)]
        protected override void LoadControls()
        {
            try
            {
                // bool.Parse accepts only True or False, ignoring case; any other setting value
                // throws and ends in the general catch below.
                if (!bool.Parse(AppContext.One.Settings.ShowAdvancedUI))
                {
                    _labelReplyTimeout.Visible = false;
                    _labelTCPIPRetryConnect.Visible = false;
                    _textBoxSCPReplyTimeout.Visible = false;
                    _textBoxTCPIPRetryConnect.Visible = false;
                }
                else
                {
                    _labelReplyTimeout.Visible = true;
                    _labelTCPIPRetryConnect.Visible = true;
                    _textBoxSCPReplyTimeout.Visible = true;
                    _textBoxTCPIPRetryConnect.Visible = true;
                }

                // Starts as the full comm type table and is narrowed only when the channel already
                // has SCPs.
                var commTypes = LookupTable.CommType;

                // A null SCP collection skips the filter, so every comm type stays selectable.
                if (_channel.ChannelScps != null)
                {
                    //Edit mode
                    if (_channel.ChannelScps.Cast<SCP>().Any(s=> s.SCPType == (short)ScpType.MercGateway))
                    {
                        //If the channel has a Merc Gateway, only the TCP comm types are allowed
                        var filteredTypes =
                            commTypes.Where(s => s.ID == (int) CommType.TcpEmbedded || s.ID == (int) CommType.TcpSerialEncapsulation);
                        // Enumerable.Where returns a lazy sequence, so the cast yields null and
                        // ToArray materializes the two allowed TCP entries.
                        commTypes = filteredTypes as IDNameDescriptionLookupTable[] ?? filteredTypes.ToArray();
                    }
                }

                LookupTable.SetLookupTableToCombobox(_comboBoxCommType, commTypes);
                // Changing the selection can raise SelectedIndexChanged, which runs the comm type
                // handler; the advanced UI visibility above is set first so that handler's hide
                // rules win.
                _comboBoxCommType.SelectedValue = _channel.CommTypeId;

                // DisplayMember and ValueMember are set before DataSource so the binding picks
                // them up when the list is assigned.
                _comboBoxBaudRate.DisplayMember = "Name";
                _comboBoxBaudRate.ValueMember = "ID";
                _comboBoxBaudRate.DataSource = LookupTable.BaudRate; 
                _comboBoxBaudRate.SelectedValue = _channel.BaudRateId;

                LookupTable.SetLookupTableToCombobox(_comboBoxRTSMode, LookupTable.RtsMode);
                _comboBoxRTSMode.SelectedValue = _channel.RtsModeId;

                // These assignments come after the comm type selection, so the text boxes show the
                // channel's stored values and replace any defaults the selection handler wrote.
                _textBoxComputerName.Text = _channel.ComputerName;
                _TextBoxDescription.Text = _channel.Description;
                _textBoxModemName.Text = _channel.ModemName;
                _TextBoxName.Text = _channel.Name;
                _textBoxPortNumber.Text = _channel.PortNumber;
                _textBoxSCPReplyTimeout.Text = _channel.ScpReplyTimeout;
                _textBoxTCPIPRetryConnect.Text = _channel.TcpRetryConnectInterval;
            }
            catch (IDDataException idddex)
            {
                // When the handler returns true the data exception is rethrown with its original
                // stack; otherwise it is swallowed and loading stops partway.
                if (AppContext.One.ExHandler.Handle(idddex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Other failures are traced, then wrapped with the load failure message before the
                // handler decides whether to rethrow.
                ex.WriteToTrace();

                AccessUIException aguiex = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(aguiex))
                {
                    throw aguiex;
                }
            }
        }

        /// <summary>
        /// Get all of the new settings for our access object from the form.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                CommType originalCommType = (CommType)(short)_channel.CommTypeId;
                // True for either of the two TCP comm types, not only serial encapsulation.
                bool originalIsTcpSerialEncapsulation = originalCommType == CommType.TcpSerialEncapsulation
                    || originalCommType == CommType.TcpEmbedded;

                _channel.Name = _TextBoxName.Text.Trim();
                _channel.Description = _TextBoxDescription.Text.Trim();

                // Convert.ToInt32 of a null SelectedValue gives 0, so an empty combo stores id 0.
                _channel.BaudRateId = Convert.ToInt32(_comboBoxBaudRate.SelectedValue);
                _channel.CommTypeId = Convert.ToInt32(_comboBoxCommType.SelectedValue);
                _channel.ComputerName = _textBoxComputerName.Text.Trim();
                _channel.ModemName = _textBoxModemName.Text.Trim();
                _channel.PortNumber = _textBoxPortNumber.Text.Trim();
                _channel.RtsModeId = Convert.ToInt32(_comboBoxRTSMode.SelectedValue);
                _channel.ScpReplyTimeout = _textBoxSCPReplyTimeout.Text.Trim();
                _channel.TcpRetryConnectInterval = _textBoxTCPIPRetryConnect.Text.Trim();

                // Clears comm strings when the type moves from a TCP type to a non-TCP type or
                // from a non-TCP type to either TCP type. For example, RS232 to TcpEmbedded clears
                // them. TcpEmbedded to TcpSerialEncapsulation does not, and RS232 to DirectComm
                // does not.
                if ((
                        (
                            originalCommType!=(CommType)_channel.CommTypeId
                            && originalIsTcpSerialEncapsulation!=false
                            && _channel.CommTypeId!=(int)CommType.TcpSerialEncapsulation
                            && _channel.CommTypeId!=(int)CommType.TcpEmbedded
                        )
                        || (
                            !originalIsTcpSerialEncapsulation 
                            && _channel.CommTypeId==(int)CommType.TcpSerialEncapsulation
                        )

                        || (
                            !originalIsTcpSerialEncapsulation 
                            && _channel.CommTypeId==(int)CommType.TcpEmbedded
                        )
                    )
                    && _channel.ChannelScps != null
                )
                {
                    // Each SCP is updated right here inside GetControls, one at a time, as its
                    // comm string is emptied.
                    foreach (SCP s in _channel.ChannelScps)
                    {
                        s.CommString = string.Empty;
                        s.Update();
                    }
                }

            }
            catch (Exception ex)
            {
                ex.WriteToTrace();

                // Save failures get the same trace, wrap and handle sequence as load failures,
                // with the save message.
                AccessUIException aguiex = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(aguiex))
                {
                    throw aguiex;
                }
            }
        }
        #endregion

        #region Event Handlers
        [SuppressMessage("StyleCop.CSharp.MaintainabilityRules", "SA1405:DebugAssertMustProvideMessageText", Justification = "Designer code cannot be altered")] 
        /// <summary>
        /// Handles CommType selection changed.  
        /// Verification entry fields depend on CommType:
        /// RS232: BaudRate, ComPort; DirectComm, ModemTapiIO, ModemTapiObj: RTSMode; TCP/IP: Port Number; Modem TAPI: Modem name
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [Localizable(false)]
        private void _comboBoxCommType_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // if in edit more, the _comboBoxCommType may not be populated
                if (_comboBoxCommType.SelectedIndex <= -1)
                {
                    // Returns while no item is selected, for example while the combo is being
                    // bound, so the casts below never see a null selection.
                    return;
                }

                // The selected value goes through Int16 before the enum cast, matching how
                // GetControls reads the original type.
                CommType commType = (CommType)Convert.ToInt16(_comboBoxCommType.SelectedValue);
                // Expects each bound item to be an IDNameDescriptionLookupTable; its description
                // becomes the combo's tooltip.
                _ToolTip.SetToolTip(this._comboBoxCommType, ((TelmeVan.LookupTables.IDNameDescriptionLookupTable)_comboBoxCommType.SelectedItem).Description);

                //process baud rate section
                if (commType == CommType.RS232)
                {
                    // Baud rate applies only to RS232.
                    _labelBaudRate.Visible = true;
                    _comboBoxBaudRate.Visible = true;
                }
                else
                {
                    _labelBaudRate.Visible = false;
                    _comboBoxBaudRate.Visible = false;
                }

                //process rts mode
                switch (commType)
                {
                    case CommType.RS232: 
                    case CommType.DirectComm: 
                    case CommType.ModemTapiIo: 
                    case CommType.ModemTapiObj:
                        // RTS mode is shown for the serial and modem types.
                        _labelRTSMode.Visible = true;
                        _comboBoxRTSMode.Visible = true;
                        break;

                    default: // TcpEmbedded, TcpSerialEncapsulation
                        // Reached by both TCP types and by any comm type value not listed above.
                        _labelRTSMode.Visible = false;
                        _comboBoxRTSMode.Visible = false;
                        break;
                }

                //process reply timeout

                _textBoxSCPReplyTimeout.Text = _channel.ScpReplyTimeout ?? string.Empty;

                int test;
                // canConvert guards the Convert.ToInt32 calls below: with || short-circuiting,
                // non-numeric text never reaches them.
                bool canConvert = int.TryParse(_textBoxSCPReplyTimeout.Text, out test);

                if (commType == CommType.RS232)
                {
                    // RS232 keeps timeouts from 200 to 400 inclusive. A stored 500 or a
                    // non-numeric value becomes 200, while 300 is kept.
                    if (!canConvert || Convert.ToInt32(_textBoxSCPReplyTimeout.Text) > 400 ||
                        Convert.ToInt32(_textBoxSCPReplyTimeout.Text) < 200)
                    {
                        _textBoxSCPReplyTimeout.Text = 200.ToString(CultureInfo.InvariantCulture);
                    }
                }
                else
                {
                    // Other types keep 600 to 5000 inclusive. A stored 300 becomes 2500. These
                    // ranges match the ones the SCP reply validator enforces.
                    if (!canConvert || Convert.ToInt32(_textBoxSCPReplyTimeout.Text) < 600 ||
                        Convert.ToInt32(_textBoxSCPReplyTimeout.Text) > 5000)
                    {
                        _textBoxSCPReplyTimeout.Text = 2500.ToString(CultureInfo.InvariantCulture);
                    }
                }
                
                //process port/com section
                _textBoxPortNumber.Text = _channel.PortNumber ?? string.Empty;

                // A port field is shown only for RS232, labelled as a COM port, and for
                // TcpSerialEncapsulation, labelled as a TCP port.
                if (commType == CommType.RS232 || 
                    commType == CommType.TcpSerialEncapsulation)
                {
                    _labelPortNumber.Visible = true;
                    _textBoxPortNumber.Visible = true;

                    if (commType == CommType.RS232)
                    {
                        //datatype is com
                        _labelPortNumber.Text = ResUI.CommPort;
                        // Normalizes only when the channel has a port; a null port leaves the box
                        // empty, and the port validator then rejects it.
                        if (_channel.PortNumber != null)
                        {
                            int portNum;
                            // A failed parse leaves portNum at 0, which is out of range here, so
                            // non-numeric text becomes 1.
                            int.TryParse(_textBoxPortNumber.Text, out portNum);
                            if (portNum < 1 || portNum > 255)
                            {
                                portNum = 1;
                            }
                            _textBoxPortNumber.Text = portNum.ToString(CultureInfo.InvariantCulture);
                        }
                    }
                    else
                    {
                        //datatype is tcp/ip
                        _labelPortNumber.Text = ResUI.TCPIPPort;
                        //populate default, if not already
                        if (_channel.PortNumber != null)
                        {
                            int portNum;
                            int.TryParse(_textBoxPortNumber.Text, out portNum);
                            // Here a failed parse gives 0, which is inside 0 to 65535, so
                            // non-numeric text becomes 0; only numbers outside the range, such as
                            // 70000, become 6004.
                            if (portNum < 0 || portNum > 65535)
                            {
                                portNum = 6004;
                            }
                            _textBoxPortNumber.Text = portNum.ToString(CultureInfo.InvariantCulture);
                        }
                    }

                } 
                else if (commType == CommType.DirectComm || 
                    commType == CommType.ModemTapiIo ||
                    commType == CommType.ModemTapiObj ||
                    commType == CommType.TcpEmbedded)
                {
                    //no entry field
                    _labelPortNumber.Visible = false;
                    _textBoxPortNumber.Visible = false;

                    // Types without a port field get 0, which GetControls then stores as the
                    // channel's port.
                    _textBoxPortNumber.Text = "0";
                }

                //process tcp retry
                _textBoxTCPIPRetryConnect.Text = _channel.TcpRetryConnectInterval ?? string.Empty;
                
                // The retry interval applies only to TcpEmbedded. With advanced UI off nothing
                // changes here, so the field keeps the hidden state LoadControls gave it.
                if (commType == CommType.TcpEmbedded)
                {
                    if (Boolean.Parse(AppContext.One.Settings.ShowAdvancedUI))
                    {
                        _labelTCPIPRetryConnect.Visible = true;
                        _textBoxTCPIPRetryConnect.Visible = true;
                    }
                }
                else
                {
                    _labelTCPIPRetryConnect.Visible = false;
                    _textBoxTCPIPRetryConnect.Visible = false;
                    // Non-embedded types store 0. The field is hidden, so its validator passes
                    // without range checking.
                    _textBoxTCPIPRetryConnect.Text = "0";
                }
                
                //process modem name
                if (commType == CommType.ModemTapiIo ||
                    commType == CommType.ModemTapiObj ||
                    commType == CommType.DirectComm)
                {
                    _labelModemName.Visible = true;
                    _textBoxModemName.Visible = true;

                    if (string.IsNullOrEmpty(_channel.ModemName) || string.Equals(_channel.ModemName.Trim(), "0"))
                    {
                        _textBoxModemName.Text = string.Empty;
                    }
                    else
                    {
                        _textBoxModemName.Text = _channel.ModemName;
                    }
                }
                else
                {
                    _labelModemName.Visible = false;
                    _textBoxModemName.Visible = false;

                    _textBoxModemName.Text = "0";
                }
            }
            catch (Exception ex)
            {
                // Errors are passed to the exception handler, and then the base dialog error
                // helper runs; nothing is rethrown from this event.
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }
        #endregion

        /// <summary>
        /// Keeps the RTS mode tooltip in step with the description of the selected lookup item.
        /// </summary>
        private void _comboBoxRTSMode_SelectedIndexChanged(object sender, EventArgs e)
        {

            try
            {
                // Skips the tooltip while nothing is selected, which avoids casting a null
                // SelectedItem.
                if (_comboBoxRTSMode.SelectedIndex > -1)
                {
                    _ToolTip.SetToolTip(this._comboBoxRTSMode, ((TelmeVan.LookupTables.IDNameDescriptionLookupTable)_comboBoxRTSMode.SelectedItem).Description);
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        #region Validator Event Handlers

        /// <summary>
        /// If ComputerName is a visible field then validate ComputerName is not blank
        /// </summary> 
        private void _customValidatorComputerName_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // Starts valid, so a hidden field always passes.
                e.Valid = true;

                // This class never changes this box's Visible, so the check applies whenever the
                // dialog shows it.
                if (_textBoxComputerName.Visible)
                {
                    // Whitespace-only input trims to empty and fails.
                    string computerName = _textBoxComputerName.Text.Trim();
                    if (computerName.Length == 0)
                    {
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        /// <summary>
        /// If Modem Name is a visible field then validate Modem Name is not blank
        /// </summary> 
        private void _customValidatorModem_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                // The comm type handler shows this box only for the modem and DirectComm types, so
                // other types skip this check.
                if (_textBoxModemName.Visible)
                {
                    string modemName = _textBoxModemName.Text.Trim();
                    if (modemName.Length == 0)
                    {
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        /// <summary>
        /// If Port Number is a visible field then validate Port Number is valid value
        /// </summary> 
        private void _customValidatorPort_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (_textBoxPortNumber.Visible)
                {
                    // Reads the comm type at validation time, so the range follows the current
                    // combo selection, not the saved channel.
                    CommType commType = (CommType)Convert.ToInt16(_comboBoxCommType.SelectedValue);
                    string portNumber = _textBoxPortNumber.Text.Trim();
                    if (portNumber.Length != 0)
                    {
                        int portNum;
                        try
                        {
                            // Convert.ToInt32 throws on non-numeric or overflowing text; -1 is
                            // then outside both ranges below and fails for either visible type.
                            portNum = Convert.ToInt32(portNumber);
                        }
                        catch
                        {
                            //isn't numeric
                            portNum = -1;
                        }

                        // RS232 ports must be 1 to 255, so 0 or 256 fail with the COM port
                        // message.
                        if (commType == CommType.RS232)
                        {
                            if (portNum < 1 || portNum > 255)
                            {
                                e.Valid = false;
                                ((CustomValidator)sender).ErrorMessage = ResConstants.ValidateChannelComPortNumber;
                            }
                        }

                        // TCP ports may be 0 to 65535 inclusive.
                        if (commType == CommType.TcpSerialEncapsulation)
                        {
                            if (portNum < 0 || portNum > 65535)
                            {
                                e.Valid = false;
                                ((CustomValidator)sender).ErrorMessage = ResConstants.ValidateChannelTcpPortNumber;
                            }
                        }
                    }
                    else
                    {
                        // Empty text fails with the validator's default message from resources
                        // rather than a range message.
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        /// <summary>
        /// If SCP Reply Timeout is a visible field then validate it is within the allowed range
        /// </summary> 
        private void _customValidatorSCPReply_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (_textBoxSCPReplyTimeout.Visible)
                {
                    string scpReplyTimeout = _textBoxSCPReplyTimeout.Text.Trim();
                    if (scpReplyTimeout.Length != 0)
                    {
                        int scpReplyTime;
                        try
                        {
                            scpReplyTime = Convert.ToInt32(scpReplyTimeout);
                        }
                        catch
                        {
                            //isn't numeric
                            scpReplyTime = -1;
                        }

                        // Defaults cover every non-RS232 type; RS232 narrows them to 200 to 400
                        // below.
                        int minimumScpReplyTimeout = 600;
                        int maximumScpReplyTimeout = 5000;
                        string message = ResConstants.ValidateChannelReplyTimeoutOther;
                        CommType commType = (CommType)Convert.ToInt16(_comboBoxCommType.SelectedValue);
                        if (commType == CommType.RS232)
                        {
                            minimumScpReplyTimeout = 200;
                            maximumScpReplyTimeout = 400;
                            message = ResConstants.ValidateChannelReplyTimeoutSerial;
                        }

                        // Comparer.Default on boxed ints compares them numerically, so this fails
                        // when the value is below the minimum or above the maximum. An RS232 value
                        // of 450 fails with the serial message, and 600 passes for a TCP type.
                        if (Comparer.Default.Compare(minimumScpReplyTimeout, scpReplyTime) > 0 
                            || Comparer.Default.Compare(scpReplyTime, maximumScpReplyTimeout) > 0)
                        {
                            e.Valid = false;
                            ((CustomValidator)sender).ErrorMessage = message;
                        }
                    }
                    else
                    {
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }

        /// <summary>
        /// If TCP/IP Retry Connect is a visible field then validate it is within the allowed range
        /// </summary> 
        private void _customValidatorTCPReply_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                e.Valid = true;
                if (_textBoxTCPIPRetryConnect.Visible)
                {
                    string tcpRetryTimeout = _textBoxTCPIPRetryConnect.Text.Trim();
                    if (tcpRetryTimeout.Length != 0)
                    {
                        int tcpRetryTime;
                        try
                        {
                            // Non-numeric or overflowing text throws and becomes -1, which is
                            // below 10000 and fails.
                            tcpRetryTime = Convert.ToInt32(tcpRetryTimeout);
                        }
                        catch
                        {
                            //isn't numeric
                            tcpRetryTime = -1;
                        }

                        // Accepts 10000 to 20000 inclusive. For example, 9999 fails and 20000
                        // passes.
                        if (Comparer.Default.Compare(10000, tcpRetryTime) > 0 || Comparer.Default.Compare(tcpRetryTime, 20000) > 0)
                        {
                            e.Valid = false;
                            ((CustomValidator)sender).ErrorMessage = ResConstants.ValidateChannelRetryConnect;
                        }
                    }
                    else
                    {
                        // Empty text fails only when the field is visible, which happens only for
                        // TcpEmbedded with advanced UI on.
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleValidationDialogError();
            }
        }
        #endregion
    }
}
