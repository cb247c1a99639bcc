namespace TelmeVan.AccessUI.PropertiesDialogs
{
    /// <summary>
    /// The controls of the card dialog, laid out top to bottom on its tabs (card options, access
    /// groups, user levels, badge design fields, resident access), with its validators and handlers.
    /// </summary>
    public partial class CardProperties
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this._groupBoxFlags = new System.Windows.Forms.GroupBox();
            this._checkBoxActive = new System.Windows.Forms.CheckBox();
            this._checkBoxOneFreePass = new System.Windows.Forms.CheckBox();
            this._checkBoxAntipassbackExempt = new System.Windows.Forms.CheckBox();
            this._checkBoxAdaTiming = new System.Windows.Forms.CheckBox();
            this._checkBoxPinNumber = new System.Windows.Forms.CheckBox();
            this._checkBoxUseLimit = new System.Windows.Forms.CheckBox();
            this._checkBoxNoUpdateUseCount = new System.Windows.Forms.CheckBox();
            this._textBoxCardNumber = new System.Windows.Forms.TextBox();
            this._labelCardNumber = new System.Windows.Forms.Label();
            this._labelIssueCode = new System.Windows.Forms.Label();
            this._textBoxIssueCode = new System.Windows.Forms.TextBox();
            this._textBoxPinNumber = new System.Windows.Forms.TextBox();
            this._labelUseCount = new System.Windows.Forms.Label();
            this._textBoxUseLimit = new System.Windows.Forms.TextBox();
            this._tabControlCardInformation = new System.Windows.Forms.TabControl();
            this._tabPageAccessGroups = new System.Windows.Forms.TabPage();
            this._tabPageCardOptions = new System.Windows.Forms.TabPage();
            this._buttonOk = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._labelAvailable = new System.Windows.Forms.Label();
            this._tabPageUserLevels = new System.Windows.Forms.TabPage();
            this._dateTimePickerTemporaryUpgradeDays = new System.Windows.Forms.DateTimePicker();
            this._dateTimePickerTemporaryUpgradeDate = new System.Windows.Forms.DateTimePicker();
            this._dateTimePickerVacationEndDate = new System.Windows.Forms.DateTimePicker();
            this._dateTimePickerVacationStartDate = new System.Windows.Forms.DateTimePicker();
            this._labelVacationEndDate = new System.Windows.Forms.Label();
            this._labelVacationStartDate = new System.Windows.Forms.Label();
            this._labelDeactivationDate = new System.Windows.Forms.Label();
            this._labelActivationDate = new System.Windows.Forms.Label();
            this._dateTimePickerDeactivationDate = new System.Windows.Forms.DateTimePicker();
            this._dateTimePickerActivationDate = new System.Windows.Forms.DateTimePicker();
            this._labelPinNumber = new System.Windows.Forms.Label();
            this._groupBoxUserLevels = new System.Windows.Forms.GroupBox();
            this._groupBoxUserLevelInstructions = new System.Windows.Forms.GroupBox();
            this._labelUserLevelInstructions = new System.Windows.Forms.Label();
            this._checkBoxVacationEndDate = new System.Windows.Forms.CheckBox();
            this._checkBoxVacationStartDate = new System.Windows.Forms.CheckBox();
            this._checkBoxDeactivationDate = new System.Windows.Forms.CheckBox();
            this._checkBoxActivationDate = new System.Windows.Forms.CheckBox();
            this._labelAccessGroupInstructions = new System.Windows.Forms.Label();
            this._validatorCardNumber = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._listValidationSummary = new TelmeVan.CustomValidation.ListValidationSummary();
            this._formValidator = new TelmeVan.CustomValidation.FormValidator();
            this._labelImage = new System.Windows.Forms.Label();
            this._labelInstructions = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._customValidatorVacationEndDate = new TelmeVan.CustomValidation.CustomValidator();
            this._tabPageDesignFields = new System.Windows.Forms.TabPage();
            this._labelExtraField3 = new System.Windows.Forms.Label();
            this._textBoxExtraField3 = new System.Windows.Forms.TextBox();
            this._labelExtraField2 = new System.Windows.Forms.Label();
            this._textBoxExtraField2 = new System.Windows.Forms.TextBox();
            this._checkBoxIssueDate = new System.Windows.Forms.CheckBox();
            this._labelIssueDate = new System.Windows.Forms.Label();
            this._dateTimePickerIssueDate = new System.Windows.Forms.DateTimePicker();
            this._labelExtraField1 = new System.Windows.Forms.Label();
            this._textBoxExtraField1 = new System.Windows.Forms.TextBox();
            this._labelBadgeType = new System.Windows.Forms.Label();
            this._comboBoxBadgeType = new System.Windows.Forms.ComboBox();
            this._labelDesignCardNumber = new System.Windows.Forms.Label();
            this._textBoxDesignCardNumber = new System.Windows.Forms.TextBox();
            this._checkBoxAnitpassbackLocation = new System.Windows.Forms.CheckBox();
            this._labelAntipassbackLocation = new System.Windows.Forms.Label();
            this._comboBoxAntipassbackLocation = new System.Windows.Forms.ComboBox();
            this._checkBoxDesignDeactivationDate = new System.Windows.Forms.CheckBox();
            this._labelDesignDeactivationDate = new System.Windows.Forms.Label();
            this._dateTimePickerDesignDeactivationDate = new System.Windows.Forms.DateTimePicker();
            this._customValidatorCardNumber = new TelmeVan.CustomValidation.CustomValidator();
            this._dataGridUserLevels = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSlotNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colUserLevelName = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.datagridAccessGroups = new System.Windows.Forms.DataGridView();
            this.colIsAssigned = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colAccessGroupName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colAccessGroupId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._ucFilterSearch = new TelmeVan.Common.ucFilterSearch();
            this._tabControlHardwareType = new System.Windows.Forms.TabControl();
            this._tabPagePremisys = new System.Windows.Forms.TabPage();
            this._tabPageNde = new System.Windows.Forms.TabPage();
            this._comboBoxNdeCardFunction = new System.Windows.Forms.ComboBox();
            this._labelNdeCardFunction = new System.Windows.Forms.Label();
            this._labelCardFunctionDescription = new System.Windows.Forms.Label();
            this._labelSiteCode = new System.Windows.Forms.Label();
            this._tabControlAccessGroupType = new System.Windows.Forms.TabControl();
            this._tabPageAccessGroupAssignments = new System.Windows.Forms.TabPage();
            this._tabPageLockAccessGroupAssignments = new System.Windows.Forms.TabPage();
            this._labelLockAccessGroupInstructions = new System.Windows.Forms.Label();
            this._ucFilterSearchLockAccessGroups = new TelmeVan.Common.ucFilterSearch();
            this._dataGridViewLockAccessGroups = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewComboBoxColumn1 = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this._comboBoxNdeSiteCode = new System.Windows.Forms.ComboBox();
            this.dataGridViewCheckBoxColumn1 = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.dataGridViewCheckBoxColumn2 = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this._customValidatorNdeSiteCode = new TelmeVan.CustomValidation.CustomValidator();
            this._lSelectLocks = new System.Windows.Forms.Label();
            this._comboBoxNdeCardFormat = new System.Windows.Forms.ComboBox();
            this._labelNdeCardFormat = new System.Windows.Forms.Label();
            this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._labelFunctionWarning = new System.Windows.Forms.Label();
            this._dataGridViewCheckBoxColumnLockAssignAccessGroup = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this._dataGridViewTextBoxColumnLockSiteName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._dataGridViewTextBoxColumnLockName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._dataGridViewTextBoxColumnLockId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._dataGridViewTextBoxColumnNamespaceId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._dataGridViewTextBoxColumnType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._dataGridViewCredentialCommands = new System.Windows.Forms.DataGridView();
            this._tabPageResidentAccess = new System.Windows.Forms.TabPage();
            this._buttonCredentialBlock = new System.Windows.Forms.Button();
            this._buttonResidentDoorAdd = new System.Windows.Forms.Button();
            this._buttonCredentialReplace = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this._labelSpaceRemaining = new TelmeVan.BusinessObject.Designer.Label();
            this._toolTip = new System.Windows.Forms.ToolTip(this.components);
            this._buttonDeleteCommand = new System.Windows.Forms.Button();
            this._labelResidentAccessInstructions = new System.Windows.Forms.Label();
            this._columnCommand = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnCredentialData = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._labelCardData = new System.Windows.Forms.Label();
            this._textBoxCardData = new System.Windows.Forms.TextBox();
            this._customValidatorCardData = new TelmeVan.CustomValidation.CustomValidator();
            this._labelEngageIssueCode = new System.Windows.Forms.Label();
            this._comboBoxEngageIssueCode = new System.Windows.Forms.ComboBox();
            this._customValidatorEngageIssueCode = new TelmeVan.CustomValidation.CustomValidator();
            this.SuspendLayout();

            // Names and texts
            this.Name = "CardProperties";
            this.Text = "Card Properties";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ClientSize = new System.Drawing.Size(640, 600);
            this.AcceptButton = this._buttonOk;
            this.CancelButton = this._buttonCancel;
            this._groupBoxFlags.Name = "_groupBoxFlags";
            this._checkBoxActive.Name = "_checkBoxActive";
            this._checkBoxOneFreePass.Name = "_checkBoxOneFreePass";
            this._checkBoxAntipassbackExempt.Name = "_checkBoxAntipassbackExempt";
            this._checkBoxAdaTiming.Name = "_checkBoxAdaTiming";
            this._checkBoxPinNumber.Name = "_checkBoxPinNumber";
            this._checkBoxUseLimit.Name = "_checkBoxUseLimit";
            this._checkBoxNoUpdateUseCount.Name = "_checkBoxNoUpdateUseCount";
            this._textBoxCardNumber.Name = "_textBoxCardNumber";
            this._labelCardNumber.Name = "_labelCardNumber";
            this._labelIssueCode.Name = "_labelIssueCode";
            this._textBoxIssueCode.Name = "_textBoxIssueCode";
            this._textBoxPinNumber.Name = "_textBoxPinNumber";
            this._labelUseCount.Name = "_labelUseCount";
            this._textBoxUseLimit.Name = "_textBoxUseLimit";
            this._tabControlCardInformation.Name = "_tabControlCardInformation";
            this._tabPageAccessGroups.Name = "_tabPageAccessGroups";
            this._tabPageCardOptions.Name = "_tabPageCardOptions";
            this._buttonOk.Name = "_buttonOk";
            this._buttonCancel.Name = "_buttonCancel";
            this._labelAvailable.Name = "_labelAvailable";
            this._tabPageUserLevels.Name = "_tabPageUserLevels";
            this._dateTimePickerTemporaryUpgradeDays.Name = "_dateTimePickerTemporaryUpgradeDays";
            this._dateTimePickerTemporaryUpgradeDate.Name = "_dateTimePickerTemporaryUpgradeDate";
            this._dateTimePickerVacationEndDate.Name = "_dateTimePickerVacationEndDate";
            this._dateTimePickerVacationStartDate.Name = "_dateTimePickerVacationStartDate";
            this._labelVacationEndDate.Name = "_labelVacationEndDate";
            this._labelVacationStartDate.Name = "_labelVacationStartDate";
            this._labelDeactivationDate.Name = "_labelDeactivationDate";
            this._labelActivationDate.Name = "_labelActivationDate";
            this._dateTimePickerDeactivationDate.Name = "_dateTimePickerDeactivationDate";
            this._dateTimePickerActivationDate.Name = "_dateTimePickerActivationDate";
            this._labelPinNumber.Name = "_labelPinNumber";
            this._groupBoxUserLevels.Name = "_groupBoxUserLevels";
            this._groupBoxUserLevelInstructions.Name = "_groupBoxUserLevelInstructions";
            this._labelUserLevelInstructions.Name = "_labelUserLevelInstructions";
            this._checkBoxVacationEndDate.Name = "_checkBoxVacationEndDate";
            this._checkBoxVacationStartDate.Name = "_checkBoxVacationStartDate";
            this._checkBoxDeactivationDate.Name = "_checkBoxDeactivationDate";
            this._checkBoxActivationDate.Name = "_checkBoxActivationDate";
            this._labelAccessGroupInstructions.Name = "_labelAccessGroupInstructions";
            this._labelImage.Name = "_labelImage";
            this._labelInstructions.Name = "_labelInstructions";
            this._tabPageDesignFields.Name = "_tabPageDesignFields";
            this._labelExtraField3.Name = "_labelExtraField3";
            this._textBoxExtraField3.Name = "_textBoxExtraField3";
            this._labelExtraField2.Name = "_labelExtraField2";
            this._textBoxExtraField2.Name = "_textBoxExtraField2";
            this._checkBoxIssueDate.Name = "_checkBoxIssueDate";
            this._labelIssueDate.Name = "_labelIssueDate";
            this._dateTimePickerIssueDate.Name = "_dateTimePickerIssueDate";
            this._labelExtraField1.Name = "_labelExtraField1";
            this._textBoxExtraField1.Name = "_textBoxExtraField1";
            this._labelBadgeType.Name = "_labelBadgeType";
            this._comboBoxBadgeType.Name = "_comboBoxBadgeType";
            this._labelDesignCardNumber.Name = "_labelDesignCardNumber";
            this._textBoxDesignCardNumber.Name = "_textBoxDesignCardNumber";
            this._checkBoxAnitpassbackLocation.Name = "_checkBoxAnitpassbackLocation";
            this._labelAntipassbackLocation.Name = "_labelAntipassbackLocation";
            this._comboBoxAntipassbackLocation.Name = "_comboBoxAntipassbackLocation";
            this._checkBoxDesignDeactivationDate.Name = "_checkBoxDesignDeactivationDate";
            this._labelDesignDeactivationDate.Name = "_labelDesignDeactivationDate";
            this._dateTimePickerDesignDeactivationDate.Name = "_dateTimePickerDesignDeactivationDate";
            this._dataGridUserLevels.Name = "_dataGridUserLevels";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.colSlotNumber.Name = "colSlotNumber";
            this.colUserLevelName.Name = "colUserLevelName";
            this.datagridAccessGroups.Name = "datagridAccessGroups";
            this.colIsAssigned.Name = "colIsAssigned";
            this.colAccessGroupName.Name = "colAccessGroupName";
            this.colAccessGroupId.Name = "colAccessGroupId";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this._ucFilterSearch.Name = "_ucFilterSearch";
            this._tabControlHardwareType.Name = "_tabControlHardwareType";
            this._tabPagePremisys.Name = "_tabPagePremisys";
            this._tabPageNde.Name = "_tabPageNde";
            this._comboBoxNdeCardFunction.Name = "_comboBoxNdeCardFunction";
            this._labelNdeCardFunction.Name = "_labelNdeCardFunction";
            this._labelCardFunctionDescription.Name = "_labelCardFunctionDescription";
            this._labelSiteCode.Name = "_labelSiteCode";
            this._tabControlAccessGroupType.Name = "_tabControlAccessGroupType";
            this._tabPageAccessGroupAssignments.Name = "_tabPageAccessGroupAssignments";
            this._tabPageLockAccessGroupAssignments.Name = "_tabPageLockAccessGroupAssignments";
            this._labelLockAccessGroupInstructions.Name = "_labelLockAccessGroupInstructions";
            this._ucFilterSearchLockAccessGroups.Name = "_ucFilterSearchLockAccessGroups";
            this._dataGridViewLockAccessGroups.Name = "_dataGridViewLockAccessGroups";
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            this.dataGridViewComboBoxColumn1.Name = "dataGridViewComboBoxColumn1";
            this._comboBoxNdeSiteCode.Name = "_comboBoxNdeSiteCode";
            this.dataGridViewCheckBoxColumn1.Name = "dataGridViewCheckBoxColumn1";
            this.dataGridViewCheckBoxColumn2.Name = "dataGridViewCheckBoxColumn2";
            this._lSelectLocks.Name = "_lSelectLocks";
            this._comboBoxNdeCardFormat.Name = "_comboBoxNdeCardFormat";
            this._labelNdeCardFormat.Name = "_labelNdeCardFormat";
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            this._labelFunctionWarning.Name = "_labelFunctionWarning";
            this._dataGridViewCheckBoxColumnLockAssignAccessGroup.Name = "_dataGridViewCheckBoxColumnLockAssignAccessGroup";
            this._dataGridViewTextBoxColumnLockSiteName.Name = "_dataGridViewTextBoxColumnLockSiteName";
            this._dataGridViewTextBoxColumnLockName.Name = "_dataGridViewTextBoxColumnLockName";
            this._dataGridViewTextBoxColumnLockId.Name = "_dataGridViewTextBoxColumnLockId";
            this._dataGridViewTextBoxColumnNamespaceId.Name = "_dataGridViewTextBoxColumnNamespaceId";
            this._dataGridViewTextBoxColumnType.Name = "_dataGridViewTextBoxColumnType";
            this._dataGridViewCredentialCommands.Name = "_dataGridViewCredentialCommands";
            this._tabPageResidentAccess.Name = "_tabPageResidentAccess";
            this._buttonCredentialBlock.Name = "_buttonCredentialBlock";
            this._buttonResidentDoorAdd.Name = "_buttonResidentDoorAdd";
            this._buttonCredentialReplace.Name = "_buttonCredentialReplace";
            this.panel1.Name = "panel1";
            this._labelSpaceRemaining.Name = "_labelSpaceRemaining";
            this._buttonDeleteCommand.Name = "_buttonDeleteCommand";
            this._labelResidentAccessInstructions.Name = "_labelResidentAccessInstructions";
            this._columnCommand.Name = "_columnCommand";
            this._columnCredentialData.Name = "_columnCredentialData";
            this._labelCardData.Name = "_labelCardData";
            this._textBoxCardData.Name = "_textBoxCardData";
            this._labelEngageIssueCode.Name = "_labelEngageIssueCode";
            this._comboBoxEngageIssueCode.Name = "_comboBoxEngageIssueCode";
            this._checkBoxActive.Text = "Active";
            this._checkBoxOneFreePass.Text = "One free pass";
            this._checkBoxAntipassbackExempt.Text = "Anti-passback exempt";
            this._checkBoxAdaTiming.Text = "ADA timing";
            this._checkBoxPinNumber.Text = "PIN";
            this._checkBoxUseLimit.Text = "Use limit";
            this._checkBoxNoUpdateUseCount.Text = "Do not update use count";
            this._checkBoxActivationDate.Text = "Activation date";
            this._checkBoxDeactivationDate.Text = "Deactivation date";
            this._checkBoxVacationStartDate.Text = "Vacation start";
            this._checkBoxVacationEndDate.Text = "Vacation end";
            this._checkBoxIssueDate.Text = "Issue date";
            this._checkBoxAnitpassbackLocation.Text = "Anti-passback location";
            this._checkBoxDesignDeactivationDate.Text = "Deactivation date";
            this._groupBoxFlags.Text = "Flags";
            this._groupBoxUserLevels.Text = "User levels";
            this._groupBoxUserLevelInstructions.Text = "Instructions";
            this._labelCardNumber.Text = "Card number";
            this._labelIssueCode.Text = "Issue code";
            this._labelPinNumber.Text = "PIN";
            this._labelUseCount.Text = "Use count";
            this._labelActivationDate.Text = "Activation";
            this._labelDeactivationDate.Text = "Deactivation";
            this._labelVacationStartDate.Text = "Vacation start";
            this._labelVacationEndDate.Text = "Vacation end";
            this._labelCardData.Text = "Card data";
            this._labelEngageIssueCode.Text = "ENGAGE issue code";
            this._labelSiteCode.Text = "Site code";
            this._labelNdeCardFunction.Text = "Card function";
            this._labelNdeCardFormat.Text = "Card format";
            this._labelExtraField1.Text = "Extra field 1";
            this._labelExtraField2.Text = "Extra field 2";
            this._labelExtraField3.Text = "Extra field 3";
            this._labelIssueDate.Text = "Issue date";
            this._labelBadgeType.Text = "Badge type";
            this._labelDesignCardNumber.Text = "Card number";
            this._labelAntipassbackLocation.Text = "Anti-passback location";
            this._labelDesignDeactivationDate.Text = "Deactivation date";
            this._lSelectLocks.Text = "Select the locks this card opens";
            this._labelAccessGroupInstructions.Text = "Select the access groups of this card";
            this._labelLockAccessGroupInstructions.Text = "Select the access groups of this card on each lock";
            this._labelResidentAccessInstructions.Text = "Credential commands of this card";
            this._buttonOk.Text = "OK";
            this._buttonCancel.Text = "Cancel";
            this._buttonCredentialBlock.Text = "Block";
            this._buttonCredentialReplace.Text = "Replace";
            this._buttonResidentDoorAdd.Text = "Add door";
            this._buttonDeleteCommand.Text = "Delete";
            this._tabPageCardOptions.Text = "Card";
            this._tabPageAccessGroups.Text = "Access Groups";
            this._tabPageUserLevels.Text = "User Levels";
            this._tabPageDesignFields.Text = "Badge";
            this._tabPageResidentAccess.Text = "Resident Access";
            this._tabPagePremisys.Text = "PremiSys";
            this._tabPageNde.Text = "ENGAGE";
            this._tabPageAccessGroupAssignments.Text = "Access Groups";
            this._tabPageLockAccessGroupAssignments.Text = "Lock Access Groups";
            this._textBoxPinNumber.PasswordChar = '*';
            this._comboBoxBadgeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxAntipassbackLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxNdeCardFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxNdeCardFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxNdeSiteCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxEngageIssueCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;

            // Grid columns, in the order the code reads their cells
            this.colIsAssigned.HeaderText = "Assigned";
            this.colAccessGroupName.HeaderText = "Access group";
            this.colAccessGroupName.ReadOnly = true;
            this.colAccessGroupId.HeaderText = "Id";
            this.colAccessGroupId.Visible = false;
            this.datagridAccessGroups.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.colIsAssigned, this.colAccessGroupName, this.colAccessGroupId });
            this.colSlotNumber.HeaderText = "Slot";
            this.colSlotNumber.ReadOnly = true;
            this.colUserLevelName.HeaderText = "User level";
            this._dataGridUserLevels.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.colSlotNumber, this.colUserLevelName });
            this._dataGridViewCheckBoxColumnLockAssignAccessGroup.HeaderText = "Selected";
            this._dataGridViewTextBoxColumnLockSiteName.HeaderText = "Site";
            this._dataGridViewTextBoxColumnLockName.HeaderText = "Lock";
            this._dataGridViewTextBoxColumnLockId.HeaderText = "Id";
            this._dataGridViewTextBoxColumnLockId.Visible = false;
            this._dataGridViewTextBoxColumnNamespaceId.HeaderText = "Namespace";
            this._dataGridViewTextBoxColumnNamespaceId.Visible = false;
            this._dataGridViewTextBoxColumnType.HeaderText = "Type";
            this._dataGridViewLockAccessGroups.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
                this._dataGridViewCheckBoxColumnLockAssignAccessGroup, this._dataGridViewTextBoxColumnLockSiteName, this._dataGridViewTextBoxColumnLockName,
                this._dataGridViewTextBoxColumnLockId, this._dataGridViewTextBoxColumnNamespaceId, this._dataGridViewTextBoxColumnType });
            this._columnCommand.HeaderText = "Command";
            this._columnCredentialData.HeaderText = "Credential data";
            this._dataGridViewCredentialCommands.AutoGenerateColumns = false;
            this._dataGridViewCredentialCommands.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this._columnCommand, this._columnCredentialData });
            foreach (System.Windows.Forms.DataGridView grid in new[] { this.datagridAccessGroups, this._dataGridUserLevels, this._dataGridViewLockAccessGroups, this._dataGridViewCredentialCommands })
            {
                grid.AllowUserToAddRows = false;
                grid.AllowUserToDeleteRows = false;
                grid.RowHeadersVisible = false;
                grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
                grid.Dock = System.Windows.Forms.DockStyle.Fill;
            }

            // Card tab: the flags, the card and its dates, then the PremiSys / ENGAGE settings
            this._groupBoxFlags.Size = new System.Drawing.Size(240, 150);
            this._groupBoxFlags.Controls.Add(StackPanelOf(this._checkBoxActive, this._checkBoxOneFreePass, this._checkBoxAntipassbackExempt,
                this._checkBoxAdaTiming, this._checkBoxNoUpdateUseCount));
            this._tabPagePremisys.Controls.Add(StackPanelOf(this._labelCardData, this._textBoxCardData));
            this._tabPageNde.Controls.Add(StackPanelOf(this._labelSiteCode, this._comboBoxNdeSiteCode, this._labelEngageIssueCode, this._comboBoxEngageIssueCode,
                this._labelNdeCardFunction, this._comboBoxNdeCardFunction, this._labelCardFunctionDescription, this._labelFunctionWarning,
                this._labelNdeCardFormat, this._comboBoxNdeCardFormat, this._lSelectLocks));
            this._tabControlHardwareType.TabPages.AddRange(new System.Windows.Forms.TabPage[] { this._tabPagePremisys, this._tabPageNde });
            this._tabControlHardwareType.Size = new System.Drawing.Size(560, 260);
            this._tabPageCardOptions.Controls.Add(StackPanelOf(this._labelCardNumber, this._textBoxCardNumber, this._labelIssueCode, this._textBoxIssueCode,
                this._checkBoxPinNumber, this._labelPinNumber, this._textBoxPinNumber, this._checkBoxUseLimit, this._textBoxUseLimit, this._labelUseCount,
                this._groupBoxFlags, this._checkBoxActivationDate, this._labelActivationDate, this._dateTimePickerActivationDate,
                this._checkBoxDeactivationDate, this._labelDeactivationDate, this._dateTimePickerDeactivationDate,
                this._checkBoxVacationStartDate, this._labelVacationStartDate, this._dateTimePickerVacationStartDate,
                this._checkBoxVacationEndDate, this._labelVacationEndDate, this._dateTimePickerVacationEndDate,
                this._dateTimePickerTemporaryUpgradeDate, this._dateTimePickerTemporaryUpgradeDays, this._tabControlHardwareType));

            // Access groups tab: PremiSys access groups and lock access groups
            this._tabPageAccessGroupAssignments.Controls.Add(this.datagridAccessGroups);
            this._tabPageAccessGroupAssignments.Controls.Add(TopPanelOf(this._labelAccessGroupInstructions, this._ucFilterSearch, this._labelAvailable));
            this._tabPageLockAccessGroupAssignments.Controls.Add(this._dataGridViewLockAccessGroups);
            this._tabPageLockAccessGroupAssignments.Controls.Add(TopPanelOf(this._labelLockAccessGroupInstructions, this._ucFilterSearchLockAccessGroups));
            this._tabControlAccessGroupType.TabPages.AddRange(new System.Windows.Forms.TabPage[] { this._tabPageAccessGroupAssignments, this._tabPageLockAccessGroupAssignments });
            this._tabControlAccessGroupType.Dock = System.Windows.Forms.DockStyle.Fill;
            this._tabPageAccessGroups.Controls.Add(this._tabControlAccessGroupType);

            // User levels tab
            this._groupBoxUserLevels.Dock = System.Windows.Forms.DockStyle.Fill;
            this._groupBoxUserLevels.Controls.Add(this._dataGridUserLevels);
            this._groupBoxUserLevelInstructions.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._groupBoxUserLevelInstructions.Height = 80;
            this._labelUserLevelInstructions.Dock = System.Windows.Forms.DockStyle.Fill;
            this._groupBoxUserLevelInstructions.Controls.Add(this._labelUserLevelInstructions);
            this._tabPageUserLevels.Controls.Add(this._groupBoxUserLevels);
            this._tabPageUserLevels.Controls.Add(this._groupBoxUserLevelInstructions);

            // Badge design fields tab
            this._tabPageDesignFields.Controls.Add(StackPanelOf(this._labelDesignCardNumber, this._textBoxDesignCardNumber, this._labelBadgeType, this._comboBoxBadgeType,
                this._checkBoxIssueDate, this._labelIssueDate, this._dateTimePickerIssueDate,
                this._checkBoxDesignDeactivationDate, this._labelDesignDeactivationDate, this._dateTimePickerDesignDeactivationDate,
                this._checkBoxAnitpassbackLocation, this._labelAntipassbackLocation, this._comboBoxAntipassbackLocation,
                this._labelExtraField1, this._textBoxExtraField1, this._labelExtraField2, this._textBoxExtraField2, this._labelExtraField3, this._textBoxExtraField3));

            // Resident access tab: the credential commands and their buttons
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Height = 36;
            this.panel1.Controls.Add(RowPanelOf(this._buttonCredentialBlock, this._buttonCredentialReplace, this._buttonResidentDoorAdd, this._buttonDeleteCommand, this._labelSpaceRemaining));
            this._tabPageResidentAccess.Controls.Add(this._dataGridViewCredentialCommands);
            this._tabPageResidentAccess.Controls.Add(this.panel1);
            this._tabPageResidentAccess.Controls.Add(TopPanelOf(this._labelResidentAccessInstructions));

            this._tabControlCardInformation.TabPages.AddRange(new System.Windows.Forms.TabPage[] {
                this._tabPageCardOptions, this._tabPageAccessGroups, this._tabPageUserLevels, this._tabPageDesignFields, this._tabPageResidentAccess });
            this._tabControlCardInformation.Dock = System.Windows.Forms.DockStyle.Fill;

            var buttons = RowPanelOf(this._buttonOk, this._buttonCancel);
            buttons.Dock = System.Windows.Forms.DockStyle.Bottom;
            buttons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.Controls.Add(this._tabControlCardInformation);
            this.Controls.Add(TopPanelOf(this._labelImage, this._labelInstructions));
            this.Controls.Add(buttons);

            // Validators
            this._validatorCardNumber.ControlToValidate = this._textBoxCardNumber;
            this._validatorCardNumber.ErrorMessage = "A card number is required.";
            this._customValidatorCardNumber.ControlToValidate = this._textBoxCardNumber;
            this._customValidatorCardNumber.ErrorMessage = "The card number is not valid.";
            this._customValidatorVacationEndDate.ControlToValidate = this._dateTimePickerVacationEndDate;
            this._customValidatorVacationEndDate.ErrorMessage = "The vacation end date must follow its start date.";
            this._customValidatorNdeSiteCode.ControlToValidate = this._comboBoxNdeSiteCode;
            this._customValidatorNdeSiteCode.ErrorMessage = "The site code is not valid.";
            this._customValidatorCardData.ControlToValidate = this._textBoxCardData;
            this._customValidatorCardData.ErrorMessage = "The card data is not valid.";
            this._customValidatorEngageIssueCode.ControlToValidate = this._comboBoxEngageIssueCode;
            this._customValidatorEngageIssueCode.ErrorMessage = "The issue code is not valid.";
            this._formValidator.HostingForm = this;

            // Handlers
            this.Load += new System.EventHandler(this.CardProperties_Load);
            this.Shown += new System.EventHandler(this.CardProperties_Shown);
            this._buttonOk.Click += new System.EventHandler(this._buttonOk_Click);
            this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
            this._buttonCredentialBlock.Click += new System.EventHandler(this._buttonCredentialBlock_Click);
            this._buttonCredentialReplace.Click += new System.EventHandler(this._buttonCredentialReplace_Click);
            this._buttonResidentDoorAdd.Click += new System.EventHandler(this._buttonResidentDoorAdd_Click);
            this._buttonDeleteCommand.Click += new System.EventHandler(this._buttonDeleteCommand_Click);
            this._checkBoxActivationDate.CheckedChanged += new System.EventHandler(this._checkBoxActivationDate_CheckedChanged);
            this._checkBoxAnitpassbackLocation.CheckedChanged += new System.EventHandler(this._checkBoxAnitpassbackLocation_CheckedChanged);
            this._checkBoxDeactivationDate.CheckedChanged += new System.EventHandler(this._checkBoxDeactivationDate_CheckedChanged);
            this._checkBoxDesignDeactivationDate.CheckedChanged += new System.EventHandler(this._checkBoxDesignDeactivationDate_CheckedChanged);
            this._checkBoxIssueDate.CheckedChanged += new System.EventHandler(this._checkBoxIssueDate_CheckedChanged);
            this._checkBoxPinNumber.CheckedChanged += new System.EventHandler(this._checkBoxPinNumber_CheckedChanged);
            this._checkBoxUseLimit.CheckedChanged += new System.EventHandler(this._checkBoxUseLimit_CheckedChanged);
            this._checkBoxVacationEndDate.CheckedChanged += new System.EventHandler(this._checkBoxVacationEndDate_CheckedChanged);
            this._checkBoxVacationStartDate.CheckedChanged += new System.EventHandler(this._checkBoxVacationStartDate_CheckedChanged);
            this._comboBoxNdeCardFormat.SelectedIndexChanged += new System.EventHandler(this._comboBoxNdeCardFormat_SelectedIndexChanged);
            this._comboBoxNdeCardFunction.SelectedIndexChanged += new System.EventHandler(this._comboBoxNdeCardFunction_SelectedIndexChanged);
            this._customValidatorCardData.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorCardData_Validating);
            this._customValidatorCardNumber.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorCardNumber_Validating);
            this._customValidatorEngageIssueCode.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorEngageIssueCode_Validating);
            this._customValidatorNdeSiteCode.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorNdeSiteCode_Validating);
            this._customValidatorVacationEndDate.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorVacationEndDate_Validating);
            this._dataGridUserLevels.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this._dataGridUserLevels_DataError);
            this._dateTimePickerActivationDate.ValueChanged += new System.EventHandler(this._dateTimePickerActivationDate_ValueChanged);
            this._dateTimePickerTemporaryUpgradeDate.ValueChanged += new System.EventHandler(this._dateTimePickerTemporaryUpgradeDate_ValueChanged);
            this._dateTimePickerVacationStartDate.ValueChanged += new System.EventHandler(this._dateTimePickerVacationStartDate_ValueChanged);
            this._ucFilterSearchLockAccessGroups.CtrlTextChanged += new System.EventHandler(this._ucFilterSearchLockAccessGroups_CtrlEvents);
            this._ucFilterSearchLockAccessGroups.CtrlLeave += new System.EventHandler(this._ucFilterSearchLockAccessGroups_CtrlEvents);

            this.ResumeLayout(false);
        }

        /// <summary>The controls one under the other, each at its own size.</summary>
        private static System.Windows.Forms.FlowLayoutPanel StackPanelOf(params System.Windows.Forms.Control[] controls)
        {
            var panel = new System.Windows.Forms.FlowLayoutPanel
            {
                Dock = System.Windows.Forms.DockStyle.Fill,
                FlowDirection = System.Windows.Forms.FlowDirection.TopDown,
                WrapContents = false,
                AutoScroll = true
            };
            foreach (System.Windows.Forms.Control control in controls)
            {
                if (control is System.Windows.Forms.Label || control is System.Windows.Forms.CheckBox)
                {
                    control.AutoSize = true;
                }
                panel.Controls.Add(control);
            }
            return panel;
        }

        /// <summary>The controls side by side.</summary>
        private static System.Windows.Forms.FlowLayoutPanel RowPanelOf(params System.Windows.Forms.Control[] controls)
        {
            var panel = StackPanelOf(controls);
            panel.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight;
            panel.Dock = System.Windows.Forms.DockStyle.Fill;
            return panel;
        }

        /// <summary>The controls one under the other at the top of their container.</summary>
        private static System.Windows.Forms.FlowLayoutPanel TopPanelOf(params System.Windows.Forms.Control[] controls)
        {
            var panel = StackPanelOf(controls);
            panel.Dock = System.Windows.Forms.DockStyle.Top;
            panel.AutoSize = true;
            return panel;
        }
    }
}
