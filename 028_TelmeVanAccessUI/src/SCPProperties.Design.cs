/*
 * Builds the dialog's tabs, input fields and validators, taking layout and help text from
 * localized resources.
 */
namespace TelmeVan.AccessUI
{
    public partial class SCPProperties : TelmeVan.Access.Common.PropertiesBase
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SCPProperties));
            this._customValidatorCommString = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxCommString = new System.Windows.Forms.TextBox();
            this._customValidatorAltRetryCount = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxAltRetryCount = new System.Windows.Forms.TextBox();
            this._customValidatorAltPollDelay = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxAltPollDelay = new System.Windows.Forms.TextBox();
            this._customValidatorAltCommString = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxAltCommString = new System.Windows.Forms.TextBox();
            this._customValidatorAltPortNumber = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxAltPortNumber = new System.Windows.Forms.TextBox();
            this._customValidatorPhysicalAddr = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxPhysicalAddress = new System.Windows.Forms.TextBox();
            this._customValidatorRetryCount = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxRetryCount = new System.Windows.Forms.TextBox();
            this._customValidatorOfflineTime = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxOfflineTime = new System.Windows.Forms.TextBox();
            this._customValidatorPollDelay = new TelmeVan.CustomValidation.CustomValidator();
            this._textBoxPollDelay = new System.Windows.Forms.TextBox();
            this._requiredFieldValidatorMspReplyTimeOut = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._textBoxMspReplyTimeOut = new System.Windows.Forms.TextBox();
            this._rangeValidatorMspReplyTimeOut = new TelmeVan.CustomValidation.RangeValidator();
            this._tabPageMsp = new System.Windows.Forms.TabPage();
            this._pnlOverwatch = new System.Windows.Forms.Panel();
            this.lblOverwatchWarning = new TelmeVan.BusinessObject.Designer.Label();
            this.lblOverwatchMQTT = new System.Windows.Forms.Label();
            this._txtbxOverwatchMQTT = new System.Windows.Forms.TextBox();
            this.lblOverwatchPW = new System.Windows.Forms.Label();
            this._txtbxOverwatchPW = new System.Windows.Forms.TextBox();
            this.lblOverwatchLogin = new System.Windows.Forms.Label();
            this._txtbxOverwatchLogin = new System.Windows.Forms.TextBox();
            this._chbxOverwatch = new System.Windows.Forms.CheckBox();
            this._groupBaudRateAlert = new System.Windows.Forms.GroupBox();
            this.lblBaudWarningA = new System.Windows.Forms.Label();
            this.lblBaudWarningC = new System.Windows.Forms.Label();
            this.lblBaudWarningB = new System.Windows.Forms.Label();
            this._checkBoxEnableDownstream = new System.Windows.Forms.CheckBox();
            this._labelMspReplyTimeOut = new System.Windows.Forms.Label();
            this._comboBoxMspBaudRate = new System.Windows.Forms.ComboBox();
            this._labelMspBaudRate = new System.Windows.Forms.Label();
            this._tabPageCardDatabase = new System.Windows.Forms.TabPage();
            this._comboBoxCardDatabase = new System.Windows.Forms.ComboBox();
            this._labelCardDatabase = new System.Windows.Forms.Label();
            this._textBoxPort = new System.Windows.Forms.TextBox();
            this._labelOfflineTime = new System.Windows.Forms.Label();
            this._labelPassword = new System.Windows.Forms.Label();
            this._labelCommString = new System.Windows.Forms.Label();
            this._labelRetryCount = new System.Windows.Forms.Label();
            this._labelPortDelay = new System.Windows.Forms.Label();
            this._textBoxPassword = new System.Windows.Forms.TextBox();
            this._groupBoxAltPort = new System.Windows.Forms.GroupBox();
            this._textBoxModemName = new System.Windows.Forms.TextBox();
            this._textBoxTcpIpRetryConnect = new System.Windows.Forms.TextBox();
            this._comboBoxRtsMode = new System.Windows.Forms.ComboBox();
            this._labelModemName = new System.Windows.Forms.Label();
            this._textBoxScpReplyTimeout = new System.Windows.Forms.TextBox();
            this._labelRedundantChannelPort = new System.Windows.Forms.Label();
            this._textBoxRedundantChannelPort = new System.Windows.Forms.TextBox();
            this._labelRtsMode = new System.Windows.Forms.Label();
            this._labelReplyTimeout = new System.Windows.Forms.Label();
            this._labelTcpIpRetryConnect = new System.Windows.Forms.Label();
            this._maskedTextBoxIpAddressAlt = new System.Windows.Forms.MaskedTextBox();
            this._labelAltPortNumber = new System.Windows.Forms.Label();
            this._comboBoxAltCommType = new System.Windows.Forms.ComboBox();
            this._labelAltPollDelay = new System.Windows.Forms.Label();
            this._checkBoxAltPortEnable = new System.Windows.Forms.CheckBox();
            this._labelAltCommString = new System.Windows.Forms.Label();
            this._labelAltRetryCount = new System.Windows.Forms.Label();
            this._labelAltCommType = new System.Windows.Forms.Label();
            this._labelPhysicalAddress = new System.Windows.Forms.Label();
            this._comboBoxScpType = new System.Windows.Forms.ComboBox();
            this._comboBoxGmtRegion = new System.Windows.Forms.ComboBox();
            this._labelScpType = new System.Windows.Forms.Label();
            this._labelGmt = new System.Windows.Forms.Label();
            this._tabPageSummary = new System.Windows.Forms.TabPage();
            this._tabPageTime = new System.Windows.Forms.TabPage();
            this._groupBoxHolidayAssignment = new System.Windows.Forms.GroupBox();
            this._buttonRemoveHoliday = new System.Windows.Forms.Button();
            this._buttonAddHoliday = new System.Windows.Forms.Button();
            this._listBoxAssignedHoliday = new System.Windows.Forms.ListBox();
            this._listBoxAvailHolidays = new System.Windows.Forms.ListBox();
            this._labelAssigned = new System.Windows.Forms.Label();
            this._labelAvailable = new System.Windows.Forms.Label();
            this._tabPageMemory = new System.Windows.Forms.TabPage();
            this._labelFreeMemoryValue = new System.Windows.Forms.Label();
            this._labelCardMemoryValue = new System.Windows.Forms.Label();
            this._labelTransactionMemoryValue = new System.Windows.Forms.Label();
            this._labelConfigurationMemoryValue = new System.Windows.Forms.Label();
            this._labelBytesFree = new System.Windows.Forms.Label();
            this._labelCardBytes = new System.Windows.Forms.Label();
            this._labelCardMemory = new System.Windows.Forms.Label();
            this._labelTransactionBytes = new System.Windows.Forms.Label();
            this._labelTransactionMemory = new System.Windows.Forms.Label();
            this._comboBoxScpMemory = new System.Windows.Forms.ComboBox();
            this._labelConfigurationBytes = new System.Windows.Forms.Label();
            this._labelConfigurationMemory = new System.Windows.Forms.Label();
            this._labelKilobytes = new System.Windows.Forms.Label();
            this._labelScpMemory = new System.Windows.Forms.Label();
            this._labelTransactionsToKeep = new System.Windows.Forms.Label();
            this._textBoxTransactionsToKeep = new System.Windows.Forms.TextBox();
            this._requiredFieldValidatorTransactions = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._rangeValidatorTransactions = new TelmeVan.CustomValidation.RangeValidator();
            this._maskedTextBoxIpAddress = new System.Windows.Forms.MaskedTextBox();
            this._customValidatorIpAddress = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorIpAddressAlt = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorModem = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorScpReply = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorPort = new TelmeVan.CustomValidation.CustomValidator();
            this._customValidatorTcpReply = new TelmeVan.CustomValidation.CustomValidator();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._labelEndAddress = new System.Windows.Forms.Label();
            this._maskedTextBoxStartAddress = new System.Windows.Forms.MaskedTextBox();
            this._maskedTextBoxEndAddress = new System.Windows.Forms.MaskedTextBox();
            this._tabPageDhcp = new System.Windows.Forms.TabPage();
            this._comboBoxAddressingMode = new System.Windows.Forms.ComboBox();
            this._labelAddressingMode = new System.Windows.Forms.Label();
            this._labelDhcpInstructions = new System.Windows.Forms.Label();
            this._buttonAddRange = new System.Windows.Forms.Button();
            this._labelStartAddress = new System.Windows.Forms.Label();
            this._dataGridViewIpRanges = new System.Windows.Forms.DataGridView();
            this.chkEnablePolling = new System.Windows.Forms.CheckBox();
            this._comboBoxGenerateRackType = new System.Windows.Forms.ComboBox();
            this._labelGenerateRacks = new System.Windows.Forms.Label();
            this._buttonDiscover = new System.Windows.Forms.Button();
            this._errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this._customValidatorIpRanges = new TelmeVan.CustomValidation.CustomValidator();
            this._cardDatabaseSummary = new TelmeVan.AccessUI.Controls.CardDBSummary();
            this._scpSummary = new TelmeVan.AccessUI.Controls.SCPSummary();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorCommString)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltRetryCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltPollDelay)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltCommString)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltPortNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPhysicalAddr)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorRetryCount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorOfflineTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPollDelay)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorMspReplyTimeOut)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorMspReplyTimeOut)).BeginInit();
            this._tabPageMsp.SuspendLayout();
            this._pnlOverwatch.SuspendLayout();
            this._groupBaudRateAlert.SuspendLayout();
            this._tabPageCardDatabase.SuspendLayout();
            this._groupBoxAltPort.SuspendLayout();
            this._tabPageSummary.SuspendLayout();
            this._tabPageTime.SuspendLayout();
            this._groupBoxHolidayAssignment.SuspendLayout();
            this._tabPageMemory.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorTransactions)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorTransactions)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorIpAddress)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorIpAddressAlt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorModem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorScpReply)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorTcpReply)).BeginInit();
            this._tabPageDhcp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewIpRanges)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._errorProvider)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorIpRanges)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this._TabControlProperties.Controls.Add(this._tabPageMsp);
            this._TabControlProperties.Controls.Add(this._tabPageTime);
            this._TabControlProperties.Controls.Add(this._tabPageCardDatabase);
            this._TabControlProperties.Controls.Add(this._tabPageSummary);
            this._TabControlProperties.Controls.Add(this._tabPageMemory);
            this._TabControlProperties.Controls.Add(this._tabPageDhcp);
            this._helpProvider.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageDhcp, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageMemory, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageSummary, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageCardDatabase, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageTime, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageMsp, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._buttonDiscover);
            this._TabPageMain.Controls.Add(this._comboBoxGenerateRackType);
            this._TabPageMain.Controls.Add(this._labelGenerateRacks);
            this._TabPageMain.Controls.Add(this.chkEnablePolling);
            this._TabPageMain.Controls.Add(this._textBoxPhysicalAddress);
            this._TabPageMain.Controls.Add(this._labelRetryCount);
            this._TabPageMain.Controls.Add(this._labelOfflineTime);
            this._TabPageMain.Controls.Add(this._labelPhysicalAddress);
            this._TabPageMain.Controls.Add(this._labelTransactionsToKeep);
            this._TabPageMain.Controls.Add(this._textBoxTransactionsToKeep);
            this._TabPageMain.Controls.Add(this._comboBoxScpType);
            this._TabPageMain.Controls.Add(this._textBoxOfflineTime);
            this._TabPageMain.Controls.Add(this._textBoxRetryCount);
            this._TabPageMain.Controls.Add(this._comboBoxGmtRegion);
            this._TabPageMain.Controls.Add(this._labelGmt);
            this._TabPageMain.Controls.Add(this._labelScpType);
            this._TabPageMain.Controls.Add(this._textBoxPort);
            this._TabPageMain.Controls.Add(this._textBoxPassword);
            this._TabPageMain.Controls.Add(this._maskedTextBoxIpAddress);
            this._TabPageMain.Controls.Add(this._textBoxPollDelay);
            this._TabPageMain.Controls.Add(this._labelPassword);
            this._TabPageMain.Controls.Add(this._labelCommString);
            this._TabPageMain.Controls.Add(this._labelPortDelay);
            this._TabPageMain.Controls.Add(this._groupBoxAltPort);
            this._TabPageMain.Controls.Add(this._textBoxCommString);
            this._helpProvider.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._helpProvider.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            this._TabPageMain.UseVisualStyleBackColor = true;
            this._TabPageMain.Controls.SetChildIndex(this._textBoxCommString, 0);
            this._TabPageMain.Controls.SetChildIndex(this._groupBoxAltPort, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelPortDelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelCommString, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelPassword, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxPollDelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this._maskedTextBoxIpAddress, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxPassword, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxPort, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelScpType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelGmt, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxGmtRegion, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxRetryCount, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxOfflineTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxScpType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxTransactionsToKeep, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelTransactionsToKeep, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelPhysicalAddress, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelOfflineTime, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelRetryCount, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxPhysicalAddress, 0);
            this._TabPageMain.Controls.SetChildIndex(this.chkEnablePolling, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelGenerateRacks, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboBoxGenerateRackType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._buttonDiscover, 0);
            // 
            // _TextBoxDescription
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDescription, "_TextBoxDescription");
            this._helpProvider.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxDescription, resources.GetString("_TextBoxDescription.ToolTip"));
            // 
            // _TextBoxName
            // 
            this._helpProvider.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxName, "_TextBoxName");
            this._helpProvider.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxName, resources.GetString("_TextBoxName.ToolTip"));
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this._helpProvider.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            this._helpProvider.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            this._helpProvider.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _checkSetDefault
            // 
            resources.ApplyResources(this._checkSetDefault, "_checkSetDefault");
            this._helpProvider.SetHelpKeyword(this._checkSetDefault, resources.GetString("_checkSetDefault.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._checkSetDefault, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_checkSetDefault.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._checkSetDefault, ((bool)(resources.GetObject("_checkSetDefault.ShowHelp"))));
            // 
            // _tabPagePermissions
            // 
            this._helpProvider.SetShowHelp(this._tabPagePermissions, ((bool)(resources.GetObject("_tabPagePermissions.ShowHelp"))));
            resources.ApplyResources(this._tabPagePermissions, "_tabPagePermissions");
            // 
            // _RequiredFieldValidatorName
            // 
            resources.ApplyResources(this._RequiredFieldValidatorName, "_RequiredFieldValidatorName");
            // 
            // _customValidatorCommString
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorCommString)).ControlToValidate = this._textBoxCommString;
            resources.ApplyResources(this._customValidatorCommString, "_customValidatorCommString");
            this._customValidatorCommString.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorCommString_Validating);
            // 
            // _textBoxCommString
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxCommString, resources.GetString("_textBoxCommString.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxCommString, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxCommString.HelpNavigator"))));
            resources.ApplyResources(this._textBoxCommString, "_textBoxCommString");
            this._textBoxCommString.Name = "_textBoxCommString";
            this._helpProvider.SetShowHelp(this._textBoxCommString, ((bool)(resources.GetObject("_textBoxCommString.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxCommString, resources.GetString("_textBoxCommString.ToolTip"));
            // 
            // _customValidatorAltRetryCount
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorAltRetryCount)).ControlToValidate = this._textBoxAltRetryCount;
            resources.ApplyResources(this._customValidatorAltRetryCount, "_customValidatorAltRetryCount");
            this._customValidatorAltRetryCount.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAltRetryCount_Validating);
            // 
            // _textBoxAltRetryCount
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxAltRetryCount, resources.GetString("_textBoxAltRetryCount.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxAltRetryCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxAltRetryCount.HelpNavigator"))));
            resources.ApplyResources(this._textBoxAltRetryCount, "_textBoxAltRetryCount");
            this._textBoxAltRetryCount.Name = "_textBoxAltRetryCount";
            this._helpProvider.SetShowHelp(this._textBoxAltRetryCount, ((bool)(resources.GetObject("_textBoxAltRetryCount.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxAltRetryCount, resources.GetString("_textBoxAltRetryCount.ToolTip"));
            // 
            // _customValidatorAltPollDelay
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorAltPollDelay)).ControlToValidate = this._textBoxAltPollDelay;
            resources.ApplyResources(this._customValidatorAltPollDelay, "_customValidatorAltPollDelay");
            this._customValidatorAltPollDelay.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAltPollDelay_Validating);
            // 
            // _textBoxAltPollDelay
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxAltPollDelay, resources.GetString("_textBoxAltPollDelay.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxAltPollDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxAltPollDelay.HelpNavigator"))));
            resources.ApplyResources(this._textBoxAltPollDelay, "_textBoxAltPollDelay");
            this._textBoxAltPollDelay.Name = "_textBoxAltPollDelay";
            this._helpProvider.SetShowHelp(this._textBoxAltPollDelay, ((bool)(resources.GetObject("_textBoxAltPollDelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxAltPollDelay, resources.GetString("_textBoxAltPollDelay.ToolTip"));
            // 
            // _customValidatorAltCommString
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorAltCommString)).ControlToValidate = this._textBoxAltCommString;
            resources.ApplyResources(this._customValidatorAltCommString, "_customValidatorAltCommString");
            this._customValidatorAltCommString.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAltCommString_Validating);
            // 
            // _textBoxAltCommString
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxAltCommString, resources.GetString("_textBoxAltCommString.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxAltCommString, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxAltCommString.HelpNavigator"))));
            resources.ApplyResources(this._textBoxAltCommString, "_textBoxAltCommString");
            this._textBoxAltCommString.Name = "_textBoxAltCommString";
            this._helpProvider.SetShowHelp(this._textBoxAltCommString, ((bool)(resources.GetObject("_textBoxAltCommString.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxAltCommString, resources.GetString("_textBoxAltCommString.ToolTip"));
            // 
            // _customValidatorAltPortNumber
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorAltPortNumber)).ControlToValidate = this._textBoxAltPortNumber;
            resources.ApplyResources(this._customValidatorAltPortNumber, "_customValidatorAltPortNumber");
            this._customValidatorAltPortNumber.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorAltPortNumber_Validating);
            // 
            // _textBoxAltPortNumber
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxAltPortNumber, resources.GetString("_textBoxAltPortNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxAltPortNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxAltPortNumber.HelpNavigator"))));
            resources.ApplyResources(this._textBoxAltPortNumber, "_textBoxAltPortNumber");
            this._textBoxAltPortNumber.Name = "_textBoxAltPortNumber";
            this._helpProvider.SetShowHelp(this._textBoxAltPortNumber, ((bool)(resources.GetObject("_textBoxAltPortNumber.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxAltPortNumber, resources.GetString("_textBoxAltPortNumber.ToolTip"));
            // 
            // _customValidatorPhysicalAddr
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorPhysicalAddr)).ControlToValidate = this._textBoxPhysicalAddress;
            resources.ApplyResources(this._customValidatorPhysicalAddr, "_customValidatorPhysicalAddr");
            this._customValidatorPhysicalAddr.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorPhysicalAddr_Validating);
            // 
            // _textBoxPhysicalAddress
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxPhysicalAddress, resources.GetString("_textBoxPhysicalAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxPhysicalAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxPhysicalAddress.HelpNavigator"))));
            resources.ApplyResources(this._textBoxPhysicalAddress, "_textBoxPhysicalAddress");
            this._textBoxPhysicalAddress.Name = "_textBoxPhysicalAddress";
            this._helpProvider.SetShowHelp(this._textBoxPhysicalAddress, ((bool)(resources.GetObject("_textBoxPhysicalAddress.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxPhysicalAddress, resources.GetString("_textBoxPhysicalAddress.ToolTip"));
            // 
            // _customValidatorRetryCount
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorRetryCount)).ControlToValidate = this._textBoxRetryCount;
            resources.ApplyResources(this._customValidatorRetryCount, "_customValidatorRetryCount");
            this._customValidatorRetryCount.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorRetryCount_Validating);
            // 
            // _textBoxRetryCount
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxRetryCount, resources.GetString("_textBoxRetryCount.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxRetryCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxRetryCount.HelpNavigator"))));
            resources.ApplyResources(this._textBoxRetryCount, "_textBoxRetryCount");
            this._textBoxRetryCount.Name = "_textBoxRetryCount";
            this._helpProvider.SetShowHelp(this._textBoxRetryCount, ((bool)(resources.GetObject("_textBoxRetryCount.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxRetryCount, resources.GetString("_textBoxRetryCount.ToolTip"));
            // 
            // _customValidatorOfflineTime
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorOfflineTime)).ControlToValidate = this._textBoxOfflineTime;
            resources.ApplyResources(this._customValidatorOfflineTime, "_customValidatorOfflineTime");
            this._customValidatorOfflineTime.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorOfflineTime_Validating);
            // 
            // _textBoxOfflineTime
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxOfflineTime, resources.GetString("_textBoxOfflineTime.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxOfflineTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxOfflineTime.HelpNavigator"))));
            resources.ApplyResources(this._textBoxOfflineTime, "_textBoxOfflineTime");
            this._textBoxOfflineTime.Name = "_textBoxOfflineTime";
            this._helpProvider.SetShowHelp(this._textBoxOfflineTime, ((bool)(resources.GetObject("_textBoxOfflineTime.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxOfflineTime, resources.GetString("_textBoxOfflineTime.ToolTip"));
            // 
            // _customValidatorPollDelay
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorPollDelay)).ControlToValidate = this._textBoxPollDelay;
            resources.ApplyResources(this._customValidatorPollDelay, "_customValidatorPollDelay");
            this._customValidatorPollDelay.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorPollDelay_Validating);
            // 
            // _textBoxPollDelay
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxPollDelay, resources.GetString("_textBoxPollDelay.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxPollDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxPollDelay.HelpNavigator"))));
            resources.ApplyResources(this._textBoxPollDelay, "_textBoxPollDelay");
            this._textBoxPollDelay.Name = "_textBoxPollDelay";
            this._helpProvider.SetShowHelp(this._textBoxPollDelay, ((bool)(resources.GetObject("_textBoxPollDelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxPollDelay, resources.GetString("_textBoxPollDelay.ToolTip"));
            // 
            // _requiredFieldValidatorMspReplyTimeOut
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._requiredFieldValidatorMspReplyTimeOut)).ControlToValidate = this._textBoxMspReplyTimeOut;
            resources.ApplyResources(this._requiredFieldValidatorMspReplyTimeOut, "_requiredFieldValidatorMspReplyTimeOut");
            // 
            // _textBoxMspReplyTimeOut
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxMspReplyTimeOut, resources.GetString("_textBoxMspReplyTimeOut.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxMspReplyTimeOut, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxMspReplyTimeOut.HelpNavigator"))));
            resources.ApplyResources(this._textBoxMspReplyTimeOut, "_textBoxMspReplyTimeOut");
            this._textBoxMspReplyTimeOut.Name = "_textBoxMspReplyTimeOut";
            this._helpProvider.SetShowHelp(this._textBoxMspReplyTimeOut, ((bool)(resources.GetObject("_textBoxMspReplyTimeOut.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxMspReplyTimeOut, resources.GetString("_textBoxMspReplyTimeOut.ToolTip"));
            // 
            // _rangeValidatorMspReplyTimeOut
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._rangeValidatorMspReplyTimeOut)).ControlToValidate = this._textBoxMspReplyTimeOut;
            resources.ApplyResources(this._rangeValidatorMspReplyTimeOut, "_rangeValidatorMspReplyTimeOut");
            this._rangeValidatorMspReplyTimeOut.MaximumValue = "150";
            this._rangeValidatorMspReplyTimeOut.MinimumValue = "50";
            ((TelmeVan.CustomValidation.BaseCompareValidator)(this._rangeValidatorMspReplyTimeOut)).Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _tabPageMsp
            // 
            this._tabPageMsp.BackColor = System.Drawing.Color.White;
            this._tabPageMsp.Controls.Add(this._chbxOverwatch);
            this._tabPageMsp.Controls.Add(this._groupBaudRateAlert);
            this._tabPageMsp.Controls.Add(this._checkBoxEnableDownstream);
            this._tabPageMsp.Controls.Add(this._textBoxMspReplyTimeOut);
            this._tabPageMsp.Controls.Add(this._labelMspReplyTimeOut);
            this._tabPageMsp.Controls.Add(this._comboBoxMspBaudRate);
            this._tabPageMsp.Controls.Add(this._labelMspBaudRate);
            this._tabPageMsp.Controls.Add(this._pnlOverwatch);
            this._helpProvider.SetHelpKeyword(this._tabPageMsp, resources.GetString("_tabPageMsp.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._tabPageMsp, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageMsp.HelpNavigator"))));
            resources.ApplyResources(this._tabPageMsp, "_tabPageMsp");
            this._tabPageMsp.Name = "_tabPageMsp";
            this._helpProvider.SetShowHelp(this._tabPageMsp, ((bool)(resources.GetObject("_tabPageMsp.ShowHelp"))));
            this._tabPageMsp.UseVisualStyleBackColor = true;
            // 
            // _pnlOverwatch
            // 
            this._pnlOverwatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._pnlOverwatch.Controls.Add(this.lblOverwatchWarning);
            this._pnlOverwatch.Controls.Add(this.lblOverwatchMQTT);
            this._pnlOverwatch.Controls.Add(this._txtbxOverwatchMQTT);
            this._pnlOverwatch.Controls.Add(this.lblOverwatchPW);
            this._pnlOverwatch.Controls.Add(this._txtbxOverwatchPW);
            this._pnlOverwatch.Controls.Add(this.lblOverwatchLogin);
            this._pnlOverwatch.Controls.Add(this._txtbxOverwatchLogin);
            resources.ApplyResources(this._pnlOverwatch, "_pnlOverwatch");
            this._pnlOverwatch.Name = "_pnlOverwatch";
            this._helpProvider.SetShowHelp(this._pnlOverwatch, ((bool)(resources.GetObject("_pnlOverwatch.ShowHelp"))));
            // 
            // lblOverwatchWarning
            // 
            this.lblOverwatchWarning.FontColor = System.Drawing.Color.Red;
            this.lblOverwatchWarning.ForeColor = System.Drawing.Color.Red;
            resources.ApplyResources(this.lblOverwatchWarning, "lblOverwatchWarning");
            this.lblOverwatchWarning.IsBindable = true;
            this.lblOverwatchWarning.IsBounded = false;
            this.lblOverwatchWarning.IsDirty = false;
            this.lblOverwatchWarning.MaskType = TelmeVan.BusinessObject.Utilities.Masking.MaskType.None;
            this.lblOverwatchWarning.Name = "lblOverwatchWarning";
            this.lblOverwatchWarning.Relation = "?";
            this.lblOverwatchWarning.RelTreeNode = null;
            this._helpProvider.SetShowHelp(this.lblOverwatchWarning, ((bool)(resources.GetObject("lblOverwatchWarning.ShowHelp"))));
            // 
            // lblOverwatchMQTT
            // 
            resources.ApplyResources(this.lblOverwatchMQTT, "lblOverwatchMQTT");
            this.lblOverwatchMQTT.Name = "lblOverwatchMQTT";
            this._helpProvider.SetShowHelp(this.lblOverwatchMQTT, ((bool)(resources.GetObject("lblOverwatchMQTT.ShowHelp"))));
            // 
            // _txtbxOverwatchMQTT
            // 
            resources.ApplyResources(this._txtbxOverwatchMQTT, "_txtbxOverwatchMQTT");
            this._txtbxOverwatchMQTT.Name = "_txtbxOverwatchMQTT";
            this._helpProvider.SetShowHelp(this._txtbxOverwatchMQTT, ((bool)(resources.GetObject("_txtbxOverwatchMQTT.ShowHelp"))));
            // 
            // lblOverwatchPW
            // 
            resources.ApplyResources(this.lblOverwatchPW, "lblOverwatchPW");
            this.lblOverwatchPW.Name = "lblOverwatchPW";
            this._helpProvider.SetShowHelp(this.lblOverwatchPW, ((bool)(resources.GetObject("lblOverwatchPW.ShowHelp"))));
            // 
            // _txtbxOverwatchPW
            // 
            resources.ApplyResources(this._txtbxOverwatchPW, "_txtbxOverwatchPW");
            this._txtbxOverwatchPW.Name = "_txtbxOverwatchPW";
            this._helpProvider.SetShowHelp(this._txtbxOverwatchPW, ((bool)(resources.GetObject("_txtbxOverwatchPW.ShowHelp"))));
            // 
            // lblOverwatchLogin
            // 
            resources.ApplyResources(this.lblOverwatchLogin, "lblOverwatchLogin");
            this.lblOverwatchLogin.Name = "lblOverwatchLogin";
            this._helpProvider.SetShowHelp(this.lblOverwatchLogin, ((bool)(resources.GetObject("lblOverwatchLogin.ShowHelp"))));
            // 
            // _txtbxOverwatchLogin
            // 
            resources.ApplyResources(this._txtbxOverwatchLogin, "_txtbxOverwatchLogin");
            this._txtbxOverwatchLogin.Name = "_txtbxOverwatchLogin";
            this._helpProvider.SetShowHelp(this._txtbxOverwatchLogin, ((bool)(resources.GetObject("_txtbxOverwatchLogin.ShowHelp"))));
            // 
            // _chbxOverwatch
            // 
            resources.ApplyResources(this._chbxOverwatch, "_chbxOverwatch");
            this._chbxOverwatch.Name = "_chbxOverwatch";
            this._helpProvider.SetShowHelp(this._chbxOverwatch, ((bool)(resources.GetObject("_chbxOverwatch.ShowHelp"))));
            this._chbxOverwatch.UseVisualStyleBackColor = false;
            this._chbxOverwatch.CheckedChanged += new System.EventHandler(this._chbxOverwatch_CheckedChanged);
            // 
            // _groupBaudRateAlert
            // 
            this._groupBaudRateAlert.Controls.Add(this.lblBaudWarningA);
            this._groupBaudRateAlert.Controls.Add(this.lblBaudWarningC);
            this._groupBaudRateAlert.Controls.Add(this.lblBaudWarningB);
            resources.ApplyResources(this._groupBaudRateAlert, "_groupBaudRateAlert");
            this._groupBaudRateAlert.Name = "_groupBaudRateAlert";
            this._helpProvider.SetShowHelp(this._groupBaudRateAlert, ((bool)(resources.GetObject("_groupBaudRateAlert.ShowHelp"))));
            this._groupBaudRateAlert.TabStop = false;
            // 
            // lblBaudWarningA
            // 
            this.lblBaudWarningA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.lblBaudWarningA, "lblBaudWarningA");
            this.lblBaudWarningA.ForeColor = System.Drawing.Color.Red;
            this.lblBaudWarningA.Name = "lblBaudWarningA";
            this._helpProvider.SetShowHelp(this.lblBaudWarningA, ((bool)(resources.GetObject("lblBaudWarningA.ShowHelp"))));
            // 
            // lblBaudWarningC
            // 
            this.lblBaudWarningC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.lblBaudWarningC, "lblBaudWarningC");
            this.lblBaudWarningC.ForeColor = System.Drawing.Color.Red;
            this.lblBaudWarningC.Name = "lblBaudWarningC";
            this._helpProvider.SetShowHelp(this.lblBaudWarningC, ((bool)(resources.GetObject("lblBaudWarningC.ShowHelp"))));
            // 
            // lblBaudWarningB
            // 
            this.lblBaudWarningB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.lblBaudWarningB, "lblBaudWarningB");
            this.lblBaudWarningB.ForeColor = System.Drawing.Color.Red;
            this.lblBaudWarningB.Name = "lblBaudWarningB";
            this._helpProvider.SetShowHelp(this.lblBaudWarningB, ((bool)(resources.GetObject("lblBaudWarningB.ShowHelp"))));
            // 
            // _checkBoxEnableDownstream
            // 
            resources.ApplyResources(this._checkBoxEnableDownstream, "_checkBoxEnableDownstream");
            this._helpProvider.SetHelpKeyword(this._checkBoxEnableDownstream, resources.GetString("_checkBoxEnableDownstream.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._checkBoxEnableDownstream, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_checkBoxEnableDownstream.HelpNavigator"))));
            this._checkBoxEnableDownstream.Name = "_checkBoxEnableDownstream";
            this._helpProvider.SetShowHelp(this._checkBoxEnableDownstream, ((bool)(resources.GetObject("_checkBoxEnableDownstream.ShowHelp"))));
            this._checkBoxEnableDownstream.UseVisualStyleBackColor = true;
            this._checkBoxEnableDownstream.CheckedChanged += new System.EventHandler(this._checkBoxEnableDownstream_CheckedChanged);
            // 
            // _labelMspReplyTimeOut
            // 
            this._helpProvider.SetHelpKeyword(this._labelMspReplyTimeOut, resources.GetString("_labelMspReplyTimeOut.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelMspReplyTimeOut, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelMspReplyTimeOut.HelpNavigator"))));
            resources.ApplyResources(this._labelMspReplyTimeOut, "_labelMspReplyTimeOut");
            this._labelMspReplyTimeOut.Name = "_labelMspReplyTimeOut";
            this._helpProvider.SetShowHelp(this._labelMspReplyTimeOut, ((bool)(resources.GetObject("_labelMspReplyTimeOut.ShowHelp"))));
            // 
            // _comboBoxMspBaudRate
            // 
            this._comboBoxMspBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxMspBaudRate, resources.GetString("_comboBoxMspBaudRate.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxMspBaudRate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxMspBaudRate.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxMspBaudRate, "_comboBoxMspBaudRate");
            this._comboBoxMspBaudRate.Name = "_comboBoxMspBaudRate";
            this._helpProvider.SetShowHelp(this._comboBoxMspBaudRate, ((bool)(resources.GetObject("_comboBoxMspBaudRate.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxMspBaudRate, resources.GetString("_comboBoxMspBaudRate.ToolTip"));
            // 
            // _labelMspBaudRate
            // 
            this._helpProvider.SetHelpKeyword(this._labelMspBaudRate, resources.GetString("_labelMspBaudRate.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelMspBaudRate, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelMspBaudRate.HelpNavigator"))));
            resources.ApplyResources(this._labelMspBaudRate, "_labelMspBaudRate");
            this._labelMspBaudRate.Name = "_labelMspBaudRate";
            this._helpProvider.SetShowHelp(this._labelMspBaudRate, ((bool)(resources.GetObject("_labelMspBaudRate.ShowHelp"))));
            // 
            // _tabPageCardDatabase
            // 
            this._tabPageCardDatabase.BackColor = System.Drawing.Color.White;
            this._tabPageCardDatabase.Controls.Add(this._cardDatabaseSummary);
            this._tabPageCardDatabase.Controls.Add(this._comboBoxCardDatabase);
            this._tabPageCardDatabase.Controls.Add(this._labelCardDatabase);
            this._helpProvider.SetHelpKeyword(this._tabPageCardDatabase, resources.GetString("_tabPageCardDatabase.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._tabPageCardDatabase, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageCardDatabase.HelpNavigator"))));
            resources.ApplyResources(this._tabPageCardDatabase, "_tabPageCardDatabase");
            this._tabPageCardDatabase.Name = "_tabPageCardDatabase";
            this._helpProvider.SetShowHelp(this._tabPageCardDatabase, ((bool)(resources.GetObject("_tabPageCardDatabase.ShowHelp"))));
            this._tabPageCardDatabase.UseVisualStyleBackColor = true;
            // 
            // _comboBoxCardDatabase
            // 
            this._comboBoxCardDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxCardDatabase, resources.GetString("_comboBoxCardDatabase.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxCardDatabase, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxCardDatabase.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxCardDatabase, "_comboBoxCardDatabase");
            this._comboBoxCardDatabase.Name = "_comboBoxCardDatabase";
            this._helpProvider.SetShowHelp(this._comboBoxCardDatabase, ((bool)(resources.GetObject("_comboBoxCardDatabase.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxCardDatabase, resources.GetString("_comboBoxCardDatabase.ToolTip"));
            this._comboBoxCardDatabase.SelectedIndexChanged += new System.EventHandler(this._comboBoxCardDatabase_SelectedIndexChanged);
            // 
            // _labelCardDatabase
            // 
            this._helpProvider.SetHelpKeyword(this._labelCardDatabase, resources.GetString("_labelCardDatabase.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelCardDatabase, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelCardDatabase.HelpNavigator"))));
            resources.ApplyResources(this._labelCardDatabase, "_labelCardDatabase");
            this._labelCardDatabase.Name = "_labelCardDatabase";
            this._helpProvider.SetShowHelp(this._labelCardDatabase, ((bool)(resources.GetObject("_labelCardDatabase.ShowHelp"))));
            // 
            // _textBoxPort
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxPort, resources.GetString("_textBoxPort.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxPort.HelpNavigator"))));
            resources.ApplyResources(this._textBoxPort, "_textBoxPort");
            this._textBoxPort.Name = "_textBoxPort";
            this._helpProvider.SetShowHelp(this._textBoxPort, ((bool)(resources.GetObject("_textBoxPort.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxPort, resources.GetString("_textBoxPort.ToolTip"));
            // 
            // _labelOfflineTime
            // 
            this._helpProvider.SetHelpKeyword(this._labelOfflineTime, resources.GetString("_labelOfflineTime.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelOfflineTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelOfflineTime.HelpNavigator"))));
            resources.ApplyResources(this._labelOfflineTime, "_labelOfflineTime");
            this._labelOfflineTime.Name = "_labelOfflineTime";
            this._helpProvider.SetShowHelp(this._labelOfflineTime, ((bool)(resources.GetObject("_labelOfflineTime.ShowHelp"))));
            // 
            // _labelPassword
            // 
            this._helpProvider.SetHelpKeyword(this._labelPassword, resources.GetString("_labelPassword.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelPassword, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelPassword.HelpNavigator"))));
            resources.ApplyResources(this._labelPassword, "_labelPassword");
            this._labelPassword.Name = "_labelPassword";
            this._helpProvider.SetShowHelp(this._labelPassword, ((bool)(resources.GetObject("_labelPassword.ShowHelp"))));
            // 
            // _labelCommString
            // 
            this._helpProvider.SetHelpKeyword(this._labelCommString, resources.GetString("_labelCommString.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelCommString, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelCommString.HelpNavigator"))));
            resources.ApplyResources(this._labelCommString, "_labelCommString");
            this._labelCommString.Name = "_labelCommString";
            this._helpProvider.SetShowHelp(this._labelCommString, ((bool)(resources.GetObject("_labelCommString.ShowHelp"))));
            // 
            // _labelRetryCount
            // 
            this._helpProvider.SetHelpKeyword(this._labelRetryCount, resources.GetString("_labelRetryCount.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelRetryCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelRetryCount.HelpNavigator"))));
            resources.ApplyResources(this._labelRetryCount, "_labelRetryCount");
            this._labelRetryCount.Name = "_labelRetryCount";
            this._helpProvider.SetShowHelp(this._labelRetryCount, ((bool)(resources.GetObject("_labelRetryCount.ShowHelp"))));
            // 
            // _labelPortDelay
            // 
            this._helpProvider.SetHelpKeyword(this._labelPortDelay, resources.GetString("_labelPortDelay.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelPortDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelPortDelay.HelpNavigator"))));
            resources.ApplyResources(this._labelPortDelay, "_labelPortDelay");
            this._labelPortDelay.Name = "_labelPortDelay";
            this._helpProvider.SetShowHelp(this._labelPortDelay, ((bool)(resources.GetObject("_labelPortDelay.ShowHelp"))));
            // 
            // _textBoxPassword
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxPassword, resources.GetString("_textBoxPassword.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxPassword, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxPassword.HelpNavigator"))));
            resources.ApplyResources(this._textBoxPassword, "_textBoxPassword");
            this._textBoxPassword.Name = "_textBoxPassword";
            this._helpProvider.SetShowHelp(this._textBoxPassword, ((bool)(resources.GetObject("_textBoxPassword.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxPassword, resources.GetString("_textBoxPassword.ToolTip"));
            this._textBoxPassword.UseSystemPasswordChar = true;
            // 
            // _groupBoxAltPort
            // 
            this._groupBoxAltPort.Controls.Add(this._textBoxModemName);
            this._groupBoxAltPort.Controls.Add(this._textBoxTcpIpRetryConnect);
            this._groupBoxAltPort.Controls.Add(this._comboBoxRtsMode);
            this._groupBoxAltPort.Controls.Add(this._labelModemName);
            this._groupBoxAltPort.Controls.Add(this._textBoxScpReplyTimeout);
            this._groupBoxAltPort.Controls.Add(this._labelRedundantChannelPort);
            this._groupBoxAltPort.Controls.Add(this._textBoxRedundantChannelPort);
            this._groupBoxAltPort.Controls.Add(this._labelRtsMode);
            this._groupBoxAltPort.Controls.Add(this._labelReplyTimeout);
            this._groupBoxAltPort.Controls.Add(this._labelTcpIpRetryConnect);
            this._groupBoxAltPort.Controls.Add(this._maskedTextBoxIpAddressAlt);
            this._groupBoxAltPort.Controls.Add(this._textBoxAltPortNumber);
            this._groupBoxAltPort.Controls.Add(this._labelAltPortNumber);
            this._groupBoxAltPort.Controls.Add(this._comboBoxAltCommType);
            this._groupBoxAltPort.Controls.Add(this._labelAltPollDelay);
            this._groupBoxAltPort.Controls.Add(this._checkBoxAltPortEnable);
            this._groupBoxAltPort.Controls.Add(this._textBoxAltRetryCount);
            this._groupBoxAltPort.Controls.Add(this._textBoxAltPollDelay);
            this._groupBoxAltPort.Controls.Add(this._textBoxAltCommString);
            this._groupBoxAltPort.Controls.Add(this._labelAltCommString);
            this._groupBoxAltPort.Controls.Add(this._labelAltRetryCount);
            this._groupBoxAltPort.Controls.Add(this._labelAltCommType);
            this._helpProvider.SetHelpKeyword(this._groupBoxAltPort, resources.GetString("_groupBoxAltPort.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._groupBoxAltPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_groupBoxAltPort.HelpNavigator"))));
            resources.ApplyResources(this._groupBoxAltPort, "_groupBoxAltPort");
            this._groupBoxAltPort.Name = "_groupBoxAltPort";
            this._helpProvider.SetShowHelp(this._groupBoxAltPort, ((bool)(resources.GetObject("_groupBoxAltPort.ShowHelp"))));
            this._groupBoxAltPort.TabStop = false;
            // 
            // _textBoxModemName
            // 
            resources.ApplyResources(this._textBoxModemName, "_textBoxModemName");
            this._helpProvider.SetHelpKeyword(this._textBoxModemName, resources.GetString("_textBoxModemName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxModemName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxModemName.HelpNavigator"))));
            this._textBoxModemName.Name = "_textBoxModemName";
            this._helpProvider.SetShowHelp(this._textBoxModemName, ((bool)(resources.GetObject("_textBoxModemName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxModemName, resources.GetString("_textBoxModemName.ToolTip"));
            // 
            // _textBoxTcpIpRetryConnect
            // 
            resources.ApplyResources(this._textBoxTcpIpRetryConnect, "_textBoxTcpIpRetryConnect");
            this._helpProvider.SetHelpKeyword(this._textBoxTcpIpRetryConnect, resources.GetString("_textBoxTcpIpRetryConnect.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxTcpIpRetryConnect, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxTcpIpRetryConnect.HelpNavigator"))));
            this._textBoxTcpIpRetryConnect.Name = "_textBoxTcpIpRetryConnect";
            this._helpProvider.SetShowHelp(this._textBoxTcpIpRetryConnect, ((bool)(resources.GetObject("_textBoxTcpIpRetryConnect.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxTcpIpRetryConnect, resources.GetString("_textBoxTcpIpRetryConnect.ToolTip"));
            // 
            // _comboBoxRtsMode
            // 
            this._comboBoxRtsMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this._comboBoxRtsMode, "_comboBoxRtsMode");
            this._helpProvider.SetHelpKeyword(this._comboBoxRtsMode, resources.GetString("_comboBoxRtsMode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxRtsMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxRtsMode.HelpNavigator"))));
            this._comboBoxRtsMode.Name = "_comboBoxRtsMode";
            this._helpProvider.SetShowHelp(this._comboBoxRtsMode, ((bool)(resources.GetObject("_comboBoxRtsMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxRtsMode, resources.GetString("_comboBoxRtsMode.ToolTip"));
            // 
            // _labelModemName
            // 
            resources.ApplyResources(this._labelModemName, "_labelModemName");
            this._helpProvider.SetHelpKeyword(this._labelModemName, resources.GetString("_labelModemName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelModemName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelModemName.HelpNavigator"))));
            this._labelModemName.Name = "_labelModemName";
            this._helpProvider.SetShowHelp(this._labelModemName, ((bool)(resources.GetObject("_labelModemName.ShowHelp"))));
            // 
            // _textBoxScpReplyTimeout
            // 
            resources.ApplyResources(this._textBoxScpReplyTimeout, "_textBoxScpReplyTimeout");
            this._helpProvider.SetHelpKeyword(this._textBoxScpReplyTimeout, resources.GetString("_textBoxScpReplyTimeout.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxScpReplyTimeout, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxScpReplyTimeout.HelpNavigator"))));
            this._textBoxScpReplyTimeout.Name = "_textBoxScpReplyTimeout";
            this._helpProvider.SetShowHelp(this._textBoxScpReplyTimeout, ((bool)(resources.GetObject("_textBoxScpReplyTimeout.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxScpReplyTimeout, resources.GetString("_textBoxScpReplyTimeout.ToolTip"));
            // 
            // _labelRedundantChannelPort
            // 
            resources.ApplyResources(this._labelRedundantChannelPort, "_labelRedundantChannelPort");
            this._helpProvider.SetHelpKeyword(this._labelRedundantChannelPort, resources.GetString("_labelRedundantChannelPort.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelRedundantChannelPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelRedundantChannelPort.HelpNavigator"))));
            this._labelRedundantChannelPort.Name = "_labelRedundantChannelPort";
            this._helpProvider.SetShowHelp(this._labelRedundantChannelPort, ((bool)(resources.GetObject("_labelRedundantChannelPort.ShowHelp"))));
            // 
            // _textBoxRedundantChannelPort
            // 
            resources.ApplyResources(this._textBoxRedundantChannelPort, "_textBoxRedundantChannelPort");
            this._helpProvider.SetHelpKeyword(this._textBoxRedundantChannelPort, resources.GetString("_textBoxRedundantChannelPort.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxRedundantChannelPort, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxRedundantChannelPort.HelpNavigator"))));
            this._textBoxRedundantChannelPort.Name = "_textBoxRedundantChannelPort";
            this._helpProvider.SetShowHelp(this._textBoxRedundantChannelPort, ((bool)(resources.GetObject("_textBoxRedundantChannelPort.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxRedundantChannelPort, resources.GetString("_textBoxRedundantChannelPort.ToolTip"));
            // 
            // _labelRtsMode
            // 
            resources.ApplyResources(this._labelRtsMode, "_labelRtsMode");
            this._helpProvider.SetHelpKeyword(this._labelRtsMode, resources.GetString("_labelRtsMode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelRtsMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelRtsMode.HelpNavigator"))));
            this._labelRtsMode.Name = "_labelRtsMode";
            this._helpProvider.SetShowHelp(this._labelRtsMode, ((bool)(resources.GetObject("_labelRtsMode.ShowHelp"))));
            // 
            // _labelReplyTimeout
            // 
            resources.ApplyResources(this._labelReplyTimeout, "_labelReplyTimeout");
            this._helpProvider.SetHelpKeyword(this._labelReplyTimeout, resources.GetString("_labelReplyTimeout.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelReplyTimeout, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelReplyTimeout.HelpNavigator"))));
            this._labelReplyTimeout.Name = "_labelReplyTimeout";
            this._helpProvider.SetShowHelp(this._labelReplyTimeout, ((bool)(resources.GetObject("_labelReplyTimeout.ShowHelp"))));
            // 
            // _labelTcpIpRetryConnect
            // 
            resources.ApplyResources(this._labelTcpIpRetryConnect, "_labelTcpIpRetryConnect");
            this._helpProvider.SetHelpKeyword(this._labelTcpIpRetryConnect, resources.GetString("_labelTcpIpRetryConnect.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelTcpIpRetryConnect, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelTcpIpRetryConnect.HelpNavigator"))));
            this._labelTcpIpRetryConnect.Name = "_labelTcpIpRetryConnect";
            this._helpProvider.SetShowHelp(this._labelTcpIpRetryConnect, ((bool)(resources.GetObject("_labelTcpIpRetryConnect.ShowHelp"))));
            // 
            // _maskedTextBoxIpAddressAlt
            // 
            this._helpProvider.SetHelpKeyword(this._maskedTextBoxIpAddressAlt, resources.GetString("_maskedTextBoxIpAddressAlt.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._maskedTextBoxIpAddressAlt, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_maskedTextBoxIpAddressAlt.HelpNavigator"))));
            resources.ApplyResources(this._maskedTextBoxIpAddressAlt, "_maskedTextBoxIpAddressAlt");
            this._maskedTextBoxIpAddressAlt.Name = "_maskedTextBoxIpAddressAlt";
            this._helpProvider.SetShowHelp(this._maskedTextBoxIpAddressAlt, ((bool)(resources.GetObject("_maskedTextBoxIpAddressAlt.ShowHelp"))));
            this._ToolTip.SetToolTip(this._maskedTextBoxIpAddressAlt, resources.GetString("_maskedTextBoxIpAddressAlt.ToolTip"));
            this._maskedTextBoxIpAddressAlt.MouseClick += new System.Windows.Forms.MouseEventHandler(this._maskedTextBoxIpAddress_MouseClick);
            this._maskedTextBoxIpAddressAlt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this._maskedTextBoxIpAddress_KeyPress);
            // 
            // _labelAltPortNumber
            // 
            this._helpProvider.SetHelpKeyword(this._labelAltPortNumber, resources.GetString("_labelAltPortNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAltPortNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAltPortNumber.HelpNavigator"))));
            resources.ApplyResources(this._labelAltPortNumber, "_labelAltPortNumber");
            this._labelAltPortNumber.Name = "_labelAltPortNumber";
            this._helpProvider.SetShowHelp(this._labelAltPortNumber, ((bool)(resources.GetObject("_labelAltPortNumber.ShowHelp"))));
            // 
            // _comboBoxAltCommType
            // 
            this._comboBoxAltCommType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxAltCommType, resources.GetString("_comboBoxAltCommType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxAltCommType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxAltCommType.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxAltCommType, "_comboBoxAltCommType");
            this._comboBoxAltCommType.Name = "_comboBoxAltCommType";
            this._helpProvider.SetShowHelp(this._comboBoxAltCommType, ((bool)(resources.GetObject("_comboBoxAltCommType.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxAltCommType, resources.GetString("_comboBoxAltCommType.ToolTip"));
            this._comboBoxAltCommType.SelectedIndexChanged += new System.EventHandler(this._comboBoxAltCommType_SelectedIndexChanged);
            // 
            // _labelAltPollDelay
            // 
            this._helpProvider.SetHelpKeyword(this._labelAltPollDelay, resources.GetString("_labelAltPollDelay.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAltPollDelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAltPollDelay.HelpNavigator"))));
            resources.ApplyResources(this._labelAltPollDelay, "_labelAltPollDelay");
            this._labelAltPollDelay.Name = "_labelAltPollDelay";
            this._helpProvider.SetShowHelp(this._labelAltPollDelay, ((bool)(resources.GetObject("_labelAltPollDelay.ShowHelp"))));
            // 
            // _checkBoxAltPortEnable
            // 
            this._helpProvider.SetHelpKeyword(this._checkBoxAltPortEnable, resources.GetString("_checkBoxAltPortEnable.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._checkBoxAltPortEnable, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_checkBoxAltPortEnable.HelpNavigator"))));
            resources.ApplyResources(this._checkBoxAltPortEnable, "_checkBoxAltPortEnable");
            this._checkBoxAltPortEnable.Name = "_checkBoxAltPortEnable";
            this._helpProvider.SetShowHelp(this._checkBoxAltPortEnable, ((bool)(resources.GetObject("_checkBoxAltPortEnable.ShowHelp"))));
            this._ToolTip.SetToolTip(this._checkBoxAltPortEnable, resources.GetString("_checkBoxAltPortEnable.ToolTip"));
            this._checkBoxAltPortEnable.CheckedChanged += new System.EventHandler(this._checkBoxAltPortEnable_CheckedChanged);
            // 
            // _labelAltCommString
            // 
            this._helpProvider.SetHelpKeyword(this._labelAltCommString, resources.GetString("_labelAltCommString.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAltCommString, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAltCommString.HelpNavigator"))));
            resources.ApplyResources(this._labelAltCommString, "_labelAltCommString");
            this._labelAltCommString.Name = "_labelAltCommString";
            this._helpProvider.SetShowHelp(this._labelAltCommString, ((bool)(resources.GetObject("_labelAltCommString.ShowHelp"))));
            // 
            // _labelAltRetryCount
            // 
            this._helpProvider.SetHelpKeyword(this._labelAltRetryCount, resources.GetString("_labelAltRetryCount.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAltRetryCount, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAltRetryCount.HelpNavigator"))));
            resources.ApplyResources(this._labelAltRetryCount, "_labelAltRetryCount");
            this._labelAltRetryCount.Name = "_labelAltRetryCount";
            this._helpProvider.SetShowHelp(this._labelAltRetryCount, ((bool)(resources.GetObject("_labelAltRetryCount.ShowHelp"))));
            // 
            // _labelAltCommType
            // 
            this._helpProvider.SetHelpKeyword(this._labelAltCommType, resources.GetString("_labelAltCommType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAltCommType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAltCommType.HelpNavigator"))));
            resources.ApplyResources(this._labelAltCommType, "_labelAltCommType");
            this._labelAltCommType.Name = "_labelAltCommType";
            this._helpProvider.SetShowHelp(this._labelAltCommType, ((bool)(resources.GetObject("_labelAltCommType.ShowHelp"))));
            // 
            // _labelPhysicalAddress
            // 
            this._helpProvider.SetHelpKeyword(this._labelPhysicalAddress, resources.GetString("_labelPhysicalAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelPhysicalAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelPhysicalAddress.HelpNavigator"))));
            resources.ApplyResources(this._labelPhysicalAddress, "_labelPhysicalAddress");
            this._labelPhysicalAddress.Name = "_labelPhysicalAddress";
            this._helpProvider.SetShowHelp(this._labelPhysicalAddress, ((bool)(resources.GetObject("_labelPhysicalAddress.ShowHelp"))));
            // 
            // _comboBoxScpType
            // 
            this._comboBoxScpType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxScpType, resources.GetString("_comboBoxScpType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxScpType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxScpType.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxScpType, "_comboBoxScpType");
            this._comboBoxScpType.Name = "_comboBoxScpType";
            this._helpProvider.SetShowHelp(this._comboBoxScpType, ((bool)(resources.GetObject("_comboBoxScpType.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxScpType, resources.GetString("_comboBoxScpType.ToolTip"));
            this._comboBoxScpType.SelectedIndexChanged += new System.EventHandler(this._comboBoxScpType_SelectedIndexChanged);
            // 
            // _comboBoxGmtRegion
            // 
            this._comboBoxGmtRegion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxGmtRegion, resources.GetString("_comboBoxGmtRegion.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxGmtRegion, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxGmtRegion.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxGmtRegion, "_comboBoxGmtRegion");
            this._comboBoxGmtRegion.Name = "_comboBoxGmtRegion";
            this._helpProvider.SetShowHelp(this._comboBoxGmtRegion, ((bool)(resources.GetObject("_comboBoxGmtRegion.ShowHelp"))));
            this._ToolTip.SetToolTip(this._comboBoxGmtRegion, resources.GetString("_comboBoxGmtRegion.ToolTip"));
            // 
            // _labelScpType
            // 
            this._helpProvider.SetHelpKeyword(this._labelScpType, resources.GetString("_labelScpType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelScpType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelScpType.HelpNavigator"))));
            resources.ApplyResources(this._labelScpType, "_labelScpType");
            this._labelScpType.Name = "_labelScpType";
            this._helpProvider.SetShowHelp(this._labelScpType, ((bool)(resources.GetObject("_labelScpType.ShowHelp"))));
            // 
            // _labelGmt
            // 
            this._helpProvider.SetHelpKeyword(this._labelGmt, resources.GetString("_labelGmt.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelGmt, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelGmt.HelpNavigator"))));
            resources.ApplyResources(this._labelGmt, "_labelGmt");
            this._labelGmt.Name = "_labelGmt";
            this._helpProvider.SetShowHelp(this._labelGmt, ((bool)(resources.GetObject("_labelGmt.ShowHelp"))));
            // 
            // _tabPageSummary
            // 
            this._tabPageSummary.BackColor = System.Drawing.Color.White;
            this._tabPageSummary.Controls.Add(this._scpSummary);
            resources.ApplyResources(this._tabPageSummary, "_tabPageSummary");
            this._tabPageSummary.Name = "_tabPageSummary";
            this._helpProvider.SetShowHelp(this._tabPageSummary, ((bool)(resources.GetObject("_tabPageSummary.ShowHelp"))));
            this._tabPageSummary.UseVisualStyleBackColor = true;
            // 
            // _tabPageTime
            // 
            this._tabPageTime.BackColor = System.Drawing.Color.White;
            this._tabPageTime.Controls.Add(this._groupBoxHolidayAssignment);
            this._helpProvider.SetHelpKeyword(this._tabPageTime, resources.GetString("_tabPageTime.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._tabPageTime, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageTime.HelpNavigator"))));
            resources.ApplyResources(this._tabPageTime, "_tabPageTime");
            this._tabPageTime.Name = "_tabPageTime";
            this._helpProvider.SetShowHelp(this._tabPageTime, ((bool)(resources.GetObject("_tabPageTime.ShowHelp"))));
            this._tabPageTime.UseVisualStyleBackColor = true;
            // 
            // _groupBoxHolidayAssignment
            // 
            this._groupBoxHolidayAssignment.Controls.Add(this._buttonRemoveHoliday);
            this._groupBoxHolidayAssignment.Controls.Add(this._buttonAddHoliday);
            this._groupBoxHolidayAssignment.Controls.Add(this._listBoxAssignedHoliday);
            this._groupBoxHolidayAssignment.Controls.Add(this._listBoxAvailHolidays);
            this._groupBoxHolidayAssignment.Controls.Add(this._labelAssigned);
            this._groupBoxHolidayAssignment.Controls.Add(this._labelAvailable);
            this._helpProvider.SetHelpKeyword(this._groupBoxHolidayAssignment, resources.GetString("_groupBoxHolidayAssignment.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._groupBoxHolidayAssignment, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_groupBoxHolidayAssignment.HelpNavigator"))));
            resources.ApplyResources(this._groupBoxHolidayAssignment, "_groupBoxHolidayAssignment");
            this._groupBoxHolidayAssignment.Name = "_groupBoxHolidayAssignment";
            this._helpProvider.SetShowHelp(this._groupBoxHolidayAssignment, ((bool)(resources.GetObject("_groupBoxHolidayAssignment.ShowHelp"))));
            this._groupBoxHolidayAssignment.TabStop = false;
            // 
            // _buttonRemoveHoliday
            // 
            this._helpProvider.SetHelpKeyword(this._buttonRemoveHoliday, resources.GetString("_buttonRemoveHoliday.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonRemoveHoliday, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonRemoveHoliday.HelpNavigator"))));
            resources.ApplyResources(this._buttonRemoveHoliday, "_buttonRemoveHoliday");
            this._buttonRemoveHoliday.Name = "_buttonRemoveHoliday";
            this._helpProvider.SetShowHelp(this._buttonRemoveHoliday, ((bool)(resources.GetObject("_buttonRemoveHoliday.ShowHelp"))));
            this._buttonRemoveHoliday.Click += new System.EventHandler(this._buttonRemoveHoliday_Click);
            // 
            // _buttonAddHoliday
            // 
            this._helpProvider.SetHelpKeyword(this._buttonAddHoliday, resources.GetString("_buttonAddHoliday.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonAddHoliday, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonAddHoliday.HelpNavigator"))));
            resources.ApplyResources(this._buttonAddHoliday, "_buttonAddHoliday");
            this._buttonAddHoliday.Name = "_buttonAddHoliday";
            this._helpProvider.SetShowHelp(this._buttonAddHoliday, ((bool)(resources.GetObject("_buttonAddHoliday.ShowHelp"))));
            this._buttonAddHoliday.Click += new System.EventHandler(this._buttonAddHoliday_Click);
            // 
            // _listBoxAssignedHoliday
            // 
            this._helpProvider.SetHelpKeyword(this._listBoxAssignedHoliday, resources.GetString("_listBoxAssignedHoliday.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._listBoxAssignedHoliday, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_listBoxAssignedHoliday.HelpNavigator"))));
            resources.ApplyResources(this._listBoxAssignedHoliday, "_listBoxAssignedHoliday");
            this._listBoxAssignedHoliday.Name = "_listBoxAssignedHoliday";
            this._helpProvider.SetShowHelp(this._listBoxAssignedHoliday, ((bool)(resources.GetObject("_listBoxAssignedHoliday.ShowHelp"))));
            // 
            // _listBoxAvailHolidays
            // 
            this._helpProvider.SetHelpKeyword(this._listBoxAvailHolidays, resources.GetString("_listBoxAvailHolidays.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._listBoxAvailHolidays, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_listBoxAvailHolidays.HelpNavigator"))));
            resources.ApplyResources(this._listBoxAvailHolidays, "_listBoxAvailHolidays");
            this._listBoxAvailHolidays.Name = "_listBoxAvailHolidays";
            this._helpProvider.SetShowHelp(this._listBoxAvailHolidays, ((bool)(resources.GetObject("_listBoxAvailHolidays.ShowHelp"))));
            // 
            // _labelAssigned
            // 
            this._helpProvider.SetHelpKeyword(this._labelAssigned, resources.GetString("_labelAssigned.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAssigned, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAssigned.HelpNavigator"))));
            resources.ApplyResources(this._labelAssigned, "_labelAssigned");
            this._labelAssigned.Name = "_labelAssigned";
            this._helpProvider.SetShowHelp(this._labelAssigned, ((bool)(resources.GetObject("_labelAssigned.ShowHelp"))));
            // 
            // _labelAvailable
            // 
            this._helpProvider.SetHelpKeyword(this._labelAvailable, resources.GetString("_labelAvailable.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelAvailable, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelAvailable.HelpNavigator"))));
            resources.ApplyResources(this._labelAvailable, "_labelAvailable");
            this._labelAvailable.Name = "_labelAvailable";
            this._helpProvider.SetShowHelp(this._labelAvailable, ((bool)(resources.GetObject("_labelAvailable.ShowHelp"))));
            // 
            // _tabPageMemory
            // 
            this._tabPageMemory.BackColor = System.Drawing.Color.White;
            this._tabPageMemory.Controls.Add(this._labelFreeMemoryValue);
            this._tabPageMemory.Controls.Add(this._labelCardMemoryValue);
            this._tabPageMemory.Controls.Add(this._labelTransactionMemoryValue);
            this._tabPageMemory.Controls.Add(this._labelConfigurationMemoryValue);
            this._tabPageMemory.Controls.Add(this._labelBytesFree);
            this._tabPageMemory.Controls.Add(this._labelCardBytes);
            this._tabPageMemory.Controls.Add(this._labelCardMemory);
            this._tabPageMemory.Controls.Add(this._labelTransactionBytes);
            this._tabPageMemory.Controls.Add(this._labelTransactionMemory);
            this._tabPageMemory.Controls.Add(this._comboBoxScpMemory);
            this._tabPageMemory.Controls.Add(this._labelConfigurationBytes);
            this._tabPageMemory.Controls.Add(this._labelConfigurationMemory);
            this._tabPageMemory.Controls.Add(this._labelKilobytes);
            this._tabPageMemory.Controls.Add(this._labelScpMemory);
            resources.ApplyResources(this._tabPageMemory, "_tabPageMemory");
            this._tabPageMemory.Name = "_tabPageMemory";
            this._helpProvider.SetShowHelp(this._tabPageMemory, ((bool)(resources.GetObject("_tabPageMemory.ShowHelp"))));
            this._tabPageMemory.UseVisualStyleBackColor = true;
            this._tabPageMemory.Enter += new System.EventHandler(this._tabPageMemory_Enter);
            // 
            // _labelFreeMemoryValue
            // 
            resources.ApplyResources(this._labelFreeMemoryValue, "_labelFreeMemoryValue");
            this._labelFreeMemoryValue.Name = "_labelFreeMemoryValue";
            this._helpProvider.SetShowHelp(this._labelFreeMemoryValue, ((bool)(resources.GetObject("_labelFreeMemoryValue.ShowHelp"))));
            // 
            // _labelCardMemoryValue
            // 
            resources.ApplyResources(this._labelCardMemoryValue, "_labelCardMemoryValue");
            this._labelCardMemoryValue.Name = "_labelCardMemoryValue";
            this._helpProvider.SetShowHelp(this._labelCardMemoryValue, ((bool)(resources.GetObject("_labelCardMemoryValue.ShowHelp"))));
            // 
            // _labelTransactionMemoryValue
            // 
            resources.ApplyResources(this._labelTransactionMemoryValue, "_labelTransactionMemoryValue");
            this._labelTransactionMemoryValue.Name = "_labelTransactionMemoryValue";
            this._helpProvider.SetShowHelp(this._labelTransactionMemoryValue, ((bool)(resources.GetObject("_labelTransactionMemoryValue.ShowHelp"))));
            // 
            // _labelConfigurationMemoryValue
            // 
            resources.ApplyResources(this._labelConfigurationMemoryValue, "_labelConfigurationMemoryValue");
            this._labelConfigurationMemoryValue.Name = "_labelConfigurationMemoryValue";
            this._helpProvider.SetShowHelp(this._labelConfigurationMemoryValue, ((bool)(resources.GetObject("_labelConfigurationMemoryValue.ShowHelp"))));
            // 
            // _labelBytesFree
            // 
            resources.ApplyResources(this._labelBytesFree, "_labelBytesFree");
            this._labelBytesFree.Name = "_labelBytesFree";
            this._helpProvider.SetShowHelp(this._labelBytesFree, ((bool)(resources.GetObject("_labelBytesFree.ShowHelp"))));
            // 
            // _labelCardBytes
            // 
            resources.ApplyResources(this._labelCardBytes, "_labelCardBytes");
            this._labelCardBytes.Name = "_labelCardBytes";
            this._helpProvider.SetShowHelp(this._labelCardBytes, ((bool)(resources.GetObject("_labelCardBytes.ShowHelp"))));
            // 
            // _labelCardMemory
            // 
            resources.ApplyResources(this._labelCardMemory, "_labelCardMemory");
            this._labelCardMemory.Name = "_labelCardMemory";
            this._helpProvider.SetShowHelp(this._labelCardMemory, ((bool)(resources.GetObject("_labelCardMemory.ShowHelp"))));
            // 
            // _labelTransactionBytes
            // 
            resources.ApplyResources(this._labelTransactionBytes, "_labelTransactionBytes");
            this._labelTransactionBytes.Name = "_labelTransactionBytes";
            this._helpProvider.SetShowHelp(this._labelTransactionBytes, ((bool)(resources.GetObject("_labelTransactionBytes.ShowHelp"))));
            // 
            // _labelTransactionMemory
            // 
            resources.ApplyResources(this._labelTransactionMemory, "_labelTransactionMemory");
            this._labelTransactionMemory.Name = "_labelTransactionMemory";
            this._helpProvider.SetShowHelp(this._labelTransactionMemory, ((bool)(resources.GetObject("_labelTransactionMemory.ShowHelp"))));
            // 
            // _comboBoxScpMemory
            // 
            this._comboBoxScpMemory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxScpMemory.FormattingEnabled = true;
            resources.ApplyResources(this._comboBoxScpMemory, "_comboBoxScpMemory");
            this._comboBoxScpMemory.Name = "_comboBoxScpMemory";
            this._helpProvider.SetShowHelp(this._comboBoxScpMemory, ((bool)(resources.GetObject("_comboBoxScpMemory.ShowHelp"))));
            this._comboBoxScpMemory.SelectedIndexChanged += new System.EventHandler(this._comboBoxScpMemory_SelectedIndexChanged);
            // 
            // _labelConfigurationBytes
            // 
            resources.ApplyResources(this._labelConfigurationBytes, "_labelConfigurationBytes");
            this._labelConfigurationBytes.Name = "_labelConfigurationBytes";
            this._helpProvider.SetShowHelp(this._labelConfigurationBytes, ((bool)(resources.GetObject("_labelConfigurationBytes.ShowHelp"))));
            // 
            // _labelConfigurationMemory
            // 
            resources.ApplyResources(this._labelConfigurationMemory, "_labelConfigurationMemory");
            this._labelConfigurationMemory.Name = "_labelConfigurationMemory";
            this._helpProvider.SetShowHelp(this._labelConfigurationMemory, ((bool)(resources.GetObject("_labelConfigurationMemory.ShowHelp"))));
            // 
            // _labelKilobytes
            // 
            resources.ApplyResources(this._labelKilobytes, "_labelKilobytes");
            this._labelKilobytes.Name = "_labelKilobytes";
            this._helpProvider.SetShowHelp(this._labelKilobytes, ((bool)(resources.GetObject("_labelKilobytes.ShowHelp"))));
            // 
            // _labelScpMemory
            // 
            resources.ApplyResources(this._labelScpMemory, "_labelScpMemory");
            this._labelScpMemory.Name = "_labelScpMemory";
            this._helpProvider.SetShowHelp(this._labelScpMemory, ((bool)(resources.GetObject("_labelScpMemory.ShowHelp"))));
            // 
            // _labelTransactionsToKeep
            // 
            resources.ApplyResources(this._labelTransactionsToKeep, "_labelTransactionsToKeep");
            this._labelTransactionsToKeep.ForeColor = System.Drawing.SystemColors.ControlText;
            this._helpProvider.SetHelpKeyword(this._labelTransactionsToKeep, resources.GetString("_labelTransactionsToKeep.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelTransactionsToKeep, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelTransactionsToKeep.HelpNavigator"))));
            this._labelTransactionsToKeep.Name = "_labelTransactionsToKeep";
            this._helpProvider.SetShowHelp(this._labelTransactionsToKeep, ((bool)(resources.GetObject("_labelTransactionsToKeep.ShowHelp"))));
            // 
            // _textBoxTransactionsToKeep
            // 
            this._helpProvider.SetHelpKeyword(this._textBoxTransactionsToKeep, resources.GetString("_textBoxTransactionsToKeep.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._textBoxTransactionsToKeep, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxTransactionsToKeep.HelpNavigator"))));
            resources.ApplyResources(this._textBoxTransactionsToKeep, "_textBoxTransactionsToKeep");
            this._textBoxTransactionsToKeep.Name = "_textBoxTransactionsToKeep";
            this._helpProvider.SetShowHelp(this._textBoxTransactionsToKeep, ((bool)(resources.GetObject("_textBoxTransactionsToKeep.ShowHelp"))));
            this._ToolTip.SetToolTip(this._textBoxTransactionsToKeep, resources.GetString("_textBoxTransactionsToKeep.ToolTip"));
            // 
            // _requiredFieldValidatorTransactions
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._requiredFieldValidatorTransactions)).ControlToValidate = this._textBoxTransactionsToKeep;
            resources.ApplyResources(this._requiredFieldValidatorTransactions, "_requiredFieldValidatorTransactions");
            // 
            // _rangeValidatorTransactions
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._rangeValidatorTransactions)).ControlToValidate = this._textBoxTransactionsToKeep;
            resources.ApplyResources(this._rangeValidatorTransactions, "_rangeValidatorTransactions");
            this._rangeValidatorTransactions.MaximumValue = "2147483647";
            this._rangeValidatorTransactions.MinimumValue = "0";
            ((TelmeVan.CustomValidation.BaseCompareValidator)(this._rangeValidatorTransactions)).Type = TelmeVan.CustomValidation.ValidationDataType.Integer;
            // 
            // _maskedTextBoxIpAddress
            // 
            this._helpProvider.SetHelpKeyword(this._maskedTextBoxIpAddress, resources.GetString("_maskedTextBoxIpAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._maskedTextBoxIpAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_maskedTextBoxIpAddress.HelpNavigator"))));
            resources.ApplyResources(this._maskedTextBoxIpAddress, "_maskedTextBoxIpAddress");
            this._maskedTextBoxIpAddress.Name = "_maskedTextBoxIpAddress";
            this._helpProvider.SetShowHelp(this._maskedTextBoxIpAddress, ((bool)(resources.GetObject("_maskedTextBoxIpAddress.ShowHelp"))));
            this._ToolTip.SetToolTip(this._maskedTextBoxIpAddress, resources.GetString("_maskedTextBoxIpAddress.ToolTip"));
            this._maskedTextBoxIpAddress.MouseClick += new System.Windows.Forms.MouseEventHandler(this._maskedTextBoxIpAddress_MouseClick);
            this._maskedTextBoxIpAddress.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this._maskedTextBoxIpAddress_KeyPress);
            // 
            // _customValidatorIpAddress
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorIpAddress)).ControlToValidate = this._maskedTextBoxIpAddress;
            resources.ApplyResources(this._customValidatorIpAddress, "_customValidatorIpAddress");
            this._customValidatorIpAddress.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorIpAddress_Validating);
            // 
            // _customValidatorIpAddressAlt
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorIpAddressAlt)).ControlToValidate = this._maskedTextBoxIpAddressAlt;
            resources.ApplyResources(this._customValidatorIpAddressAlt, "_customValidatorIpAddressAlt");
            this._customValidatorIpAddressAlt.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorIpAddress_Validating);
            // 
            // _customValidatorModem
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorModem)).ControlToValidate = this._textBoxModemName;
            resources.ApplyResources(this._customValidatorModem, "_customValidatorModem");
            this._customValidatorModem.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorModem_Validating);
            // 
            // _customValidatorScpReply
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorScpReply)).ControlToValidate = this._textBoxScpReplyTimeout;
            resources.ApplyResources(this._customValidatorScpReply, "_customValidatorScpReply");
            this._customValidatorScpReply.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorScpReply_Validating);
            // 
            // _customValidatorPort
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorPort)).ControlToValidate = this._textBoxRedundantChannelPort;
            resources.ApplyResources(this._customValidatorPort, "_customValidatorPort");
            this._customValidatorPort.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorPort_Validating);
            // 
            // _customValidatorTcpReply
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorTcpReply)).ControlToValidate = this._textBoxTcpIpRetryConnect;
            resources.ApplyResources(this._customValidatorTcpReply, "_customValidatorTcpReply");
            this._customValidatorTcpReply.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorTcpReply_Validating);
            // 
            // _labelEndAddress
            // 
            this._helpProvider.SetHelpKeyword(this._labelEndAddress, resources.GetString("_labelEndAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelEndAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelEndAddress.HelpNavigator"))));
            resources.ApplyResources(this._labelEndAddress, "_labelEndAddress");
            this._labelEndAddress.Name = "_labelEndAddress";
            this._helpProvider.SetShowHelp(this._labelEndAddress, ((bool)(resources.GetObject("_labelEndAddress.ShowHelp"))));
            // 
            // _maskedTextBoxStartAddress
            // 
            this._helpProvider.SetHelpKeyword(this._maskedTextBoxStartAddress, resources.GetString("_maskedTextBoxStartAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._maskedTextBoxStartAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_maskedTextBoxStartAddress.HelpNavigator"))));
            resources.ApplyResources(this._maskedTextBoxStartAddress, "_maskedTextBoxStartAddress");
            this._maskedTextBoxStartAddress.Name = "_maskedTextBoxStartAddress";
            this._helpProvider.SetShowHelp(this._maskedTextBoxStartAddress, ((bool)(resources.GetObject("_maskedTextBoxStartAddress.ShowHelp"))));
            this._ToolTip.SetToolTip(this._maskedTextBoxStartAddress, resources.GetString("_maskedTextBoxStartAddress.ToolTip"));
            this._maskedTextBoxStartAddress.MouseClick += new System.Windows.Forms.MouseEventHandler(this._maskedTextBoxIpAddress_MouseClick);
            this._maskedTextBoxStartAddress.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this._maskedTextBoxIpAddress_KeyPress);
            // 
            // _maskedTextBoxEndAddress
            // 
            this._helpProvider.SetHelpKeyword(this._maskedTextBoxEndAddress, resources.GetString("_maskedTextBoxEndAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._maskedTextBoxEndAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_maskedTextBoxEndAddress.HelpNavigator"))));
            resources.ApplyResources(this._maskedTextBoxEndAddress, "_maskedTextBoxEndAddress");
            this._maskedTextBoxEndAddress.Name = "_maskedTextBoxEndAddress";
            this._helpProvider.SetShowHelp(this._maskedTextBoxEndAddress, ((bool)(resources.GetObject("_maskedTextBoxEndAddress.ShowHelp"))));
            this._ToolTip.SetToolTip(this._maskedTextBoxEndAddress, resources.GetString("_maskedTextBoxEndAddress.ToolTip"));
            this._maskedTextBoxEndAddress.MouseClick += new System.Windows.Forms.MouseEventHandler(this._maskedTextBoxIpAddress_MouseClick);
            this._maskedTextBoxEndAddress.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this._maskedTextBoxIpAddress_KeyPress);
            // 
            // _tabPageDhcp
            // 
            this._tabPageDhcp.Controls.Add(this._comboBoxAddressingMode);
            this._tabPageDhcp.Controls.Add(this._labelAddressingMode);
            this._tabPageDhcp.Controls.Add(this._labelDhcpInstructions);
            this._tabPageDhcp.Controls.Add(this._buttonAddRange);
            this._tabPageDhcp.Controls.Add(this._maskedTextBoxEndAddress);
            this._tabPageDhcp.Controls.Add(this._maskedTextBoxStartAddress);
            this._tabPageDhcp.Controls.Add(this._labelEndAddress);
            this._tabPageDhcp.Controls.Add(this._labelStartAddress);
            this._tabPageDhcp.Controls.Add(this._dataGridViewIpRanges);
            resources.ApplyResources(this._tabPageDhcp, "_tabPageDhcp");
            this._tabPageDhcp.Name = "_tabPageDhcp";
            this._helpProvider.SetShowHelp(this._tabPageDhcp, ((bool)(resources.GetObject("_tabPageDhcp.ShowHelp"))));
            this._tabPageDhcp.UseVisualStyleBackColor = true;
            // 
            // _comboBoxAddressingMode
            // 
            this._comboBoxAddressingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxAddressingMode.FormattingEnabled = true;
            resources.ApplyResources(this._comboBoxAddressingMode, "_comboBoxAddressingMode");
            this._comboBoxAddressingMode.Name = "_comboBoxAddressingMode";
            this._helpProvider.SetShowHelp(this._comboBoxAddressingMode, ((bool)(resources.GetObject("_comboBoxAddressingMode.ShowHelp"))));
            this._comboBoxAddressingMode.SelectedIndexChanged += new System.EventHandler(this._comboBoxAddressingMode_SelectedIndexChanged);
            // 
            // _labelAddressingMode
            // 
            resources.ApplyResources(this._labelAddressingMode, "_labelAddressingMode");
            this._labelAddressingMode.Name = "_labelAddressingMode";
            this._helpProvider.SetShowHelp(this._labelAddressingMode, ((bool)(resources.GetObject("_labelAddressingMode.ShowHelp"))));
            // 
            // _labelDhcpInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._labelDhcpInstructions, resources.GetString("_labelDhcpInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelDhcpInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelDhcpInstructions.HelpNavigator"))));
            resources.ApplyResources(this._labelDhcpInstructions, "_labelDhcpInstructions");
            this._labelDhcpInstructions.Name = "_labelDhcpInstructions";
            this._helpProvider.SetShowHelp(this._labelDhcpInstructions, ((bool)(resources.GetObject("_labelDhcpInstructions.ShowHelp"))));
            // 
            // _buttonAddRange
            // 
            this._helpProvider.SetHelpKeyword(this._buttonAddRange, resources.GetString("_buttonAddRange.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonAddRange, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonAddRange.HelpNavigator"))));
            resources.ApplyResources(this._buttonAddRange, "_buttonAddRange");
            this._buttonAddRange.Name = "_buttonAddRange";
            this._helpProvider.SetShowHelp(this._buttonAddRange, ((bool)(resources.GetObject("_buttonAddRange.ShowHelp"))));
            this._buttonAddRange.UseVisualStyleBackColor = true;
            this._buttonAddRange.Click += new System.EventHandler(this._buttonAddRange_Click);
            // 
            // _labelStartAddress
            // 
            this._helpProvider.SetHelpKeyword(this._labelStartAddress, resources.GetString("_labelStartAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelStartAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelStartAddress.HelpNavigator"))));
            resources.ApplyResources(this._labelStartAddress, "_labelStartAddress");
            this._labelStartAddress.Name = "_labelStartAddress";
            this._helpProvider.SetShowHelp(this._labelStartAddress, ((bool)(resources.GetObject("_labelStartAddress.ShowHelp"))));
            // 
            // _dataGridViewIpRanges
            // 
            this._dataGridViewIpRanges.AllowUserToAddRows = false;
            this._dataGridViewIpRanges.AllowUserToDeleteRows = false;
            this._dataGridViewIpRanges.AllowUserToResizeColumns = false;
            this._dataGridViewIpRanges.AllowUserToResizeRows = false;
            this._dataGridViewIpRanges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._helpProvider.SetHelpKeyword(this._dataGridViewIpRanges, resources.GetString("_dataGridViewIpRanges.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._dataGridViewIpRanges, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_dataGridViewIpRanges.HelpNavigator"))));
            resources.ApplyResources(this._dataGridViewIpRanges, "_dataGridViewIpRanges");
            this._dataGridViewIpRanges.MultiSelect = false;
            this._dataGridViewIpRanges.Name = "_dataGridViewIpRanges";
            this._dataGridViewIpRanges.RowHeadersVisible = false;
            this._dataGridViewIpRanges.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._helpProvider.SetShowHelp(this._dataGridViewIpRanges, ((bool)(resources.GetObject("_dataGridViewIpRanges.ShowHelp"))));
            this._ToolTip.SetToolTip(this._dataGridViewIpRanges, resources.GetString("_dataGridViewIpRanges.ToolTip"));
            this._dataGridViewIpRanges.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this._dataGridViewIpRanges_CellContentClick);
            this._dataGridViewIpRanges.MouseClick += new System.Windows.Forms.MouseEventHandler(this._dataGridViewIpRanges_MouseClick);
            // 
            // chkEnablePolling
            // 
            resources.ApplyResources(this.chkEnablePolling, "chkEnablePolling");
            this.chkEnablePolling.Name = "chkEnablePolling";
            this._helpProvider.SetShowHelp(this.chkEnablePolling, ((bool)(resources.GetObject("chkEnablePolling.ShowHelp"))));
            this.chkEnablePolling.UseVisualStyleBackColor = true;
            // 
            // _comboBoxGenerateRackType
            // 
            this._comboBoxGenerateRackType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxGenerateRackType, resources.GetString("_comboBoxGenerateRackType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxGenerateRackType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxGenerateRackType.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxGenerateRackType, "_comboBoxGenerateRackType");
            this._comboBoxGenerateRackType.Items.AddRange(new object[] {
            resources.GetString("_comboBoxGenerateRackType.Items"),
            resources.GetString("_comboBoxGenerateRackType.Items1"),
            resources.GetString("_comboBoxGenerateRackType.Items2")});
            this._comboBoxGenerateRackType.Name = "_comboBoxGenerateRackType";
            this._helpProvider.SetShowHelp(this._comboBoxGenerateRackType, ((bool)(resources.GetObject("_comboBoxGenerateRackType.ShowHelp"))));
            // 
            // _labelGenerateRacks
            // 
            this._helpProvider.SetHelpKeyword(this._labelGenerateRacks, resources.GetString("_labelGenerateRacks.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelGenerateRacks, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelGenerateRacks.HelpNavigator"))));
            resources.ApplyResources(this._labelGenerateRacks, "_labelGenerateRacks");
            this._labelGenerateRacks.Name = "_labelGenerateRacks";
            this._helpProvider.SetShowHelp(this._labelGenerateRacks, ((bool)(resources.GetObject("_labelGenerateRacks.ShowHelp"))));
            // 
            // _buttonDiscover
            // 
            resources.ApplyResources(this._buttonDiscover, "_buttonDiscover");
            this._buttonDiscover.Name = "_buttonDiscover";
            this._helpProvider.SetShowHelp(this._buttonDiscover, ((bool)(resources.GetObject("_buttonDiscover.ShowHelp"))));
            this._buttonDiscover.UseVisualStyleBackColor = true;
            this._buttonDiscover.Click += new System.EventHandler(this.buttonDiscover_Click);
            // 
            // _errorProvider
            // 
            this._errorProvider.ContainerControl = this;
            // 
            // _customValidatorIpRanges
            // 
            ((TelmeVan.CustomValidation.BaseValidator)(this._customValidatorIpRanges)).ControlToValidate = this._dataGridViewIpRanges;
            resources.ApplyResources(this._customValidatorIpRanges, "_customValidatorIpRanges");
            this._customValidatorIpRanges.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorIpRanges_Validating);
            // 
            // _cardDatabaseSummary
            // 
            this._cardDatabaseSummary.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this._cardDatabaseSummary, "_cardDatabaseSummary");
            this._cardDatabaseSummary.Name = "_cardDatabaseSummary";
            this._helpProvider.SetShowHelp(this._cardDatabaseSummary, ((bool)(resources.GetObject("_cardDatabaseSummary.ShowHelp"))));
            // 
            // _scpSummary
            // 
            this._scpSummary.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this._scpSummary, "_scpSummary");
            this._scpSummary.Name = "_scpSummary";
            this._helpProvider.SetShowHelp(this._scpSummary, ((bool)(resources.GetObject("_scpSummary.ShowHelp"))));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "SCPProperties";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorCommString)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltRetryCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltPollDelay)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltCommString)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorAltPortNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPhysicalAddr)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorRetryCount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorOfflineTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPollDelay)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorMspReplyTimeOut)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorMspReplyTimeOut)).EndInit();
            this._tabPageMsp.ResumeLayout(false);
            this._tabPageMsp.PerformLayout();
            this._pnlOverwatch.ResumeLayout(false);
            this._pnlOverwatch.PerformLayout();
            this._groupBaudRateAlert.ResumeLayout(false);
            this._tabPageCardDatabase.ResumeLayout(false);
            this._groupBoxAltPort.ResumeLayout(false);
            this._groupBoxAltPort.PerformLayout();
            this._tabPageSummary.ResumeLayout(false);
            this._tabPageTime.ResumeLayout(false);
            this._groupBoxHolidayAssignment.ResumeLayout(false);
            this._tabPageMemory.ResumeLayout(false);
            this._tabPageMemory.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorTransactions)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._rangeValidatorTransactions)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorIpAddress)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorIpAddressAlt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorModem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorScpReply)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorPort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorTcpReply)).EndInit();
            this._tabPageDhcp.ResumeLayout(false);
            this._tabPageDhcp.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewIpRanges)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._errorProvider)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorIpRanges)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
