namespace TelmeVan.AccessUI
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Windows.Forms;

    using TelmeVan.Access.Common;
    using TelmeVan.AccessUI.Helpers;
    using TelmeVan.BusinessObject.Designer;
    using TelmeVan.CustomValidation;
    using TelmeVan.MultiLanguage;

    using Control = System.Windows.Forms.Control;
    using Environment = System.Environment;
    using Label = System.Windows.Forms.Label;
    using TextBox = System.Windows.Forms.TextBox;

    public partial class SCPProperties : PropertiesBase
    {
        private const short MaxIpAddressSegment = 255;
        private const int MaxIpAddressSegmentLength = 3;
        private const string DotSeparator = ".";
        private const char IpAddressPadCharacter = ' ';
        private const string IpDefault = "   .   .   .";
        private const char DotChar = '.';
        private const string DefaultPortNumber = "6005";
        private const string DefaultTransBuffer = "50000";
        private const string OverWatchPort = "1883";

        private readonly SCP _controller;
        private CommType _channelCommType;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">
        /// True if managed resources should be disposed; otherwise, false.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Designer generated

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ComboBox _comboBoxCardDatabase;
        private System.Windows.Forms.Label _labelCardDatabase;
        private System.Windows.Forms.TabPage _tabPageMsp;
        private System.Windows.Forms.TextBox _textBoxMspReplyTimeOut;
        private System.Windows.Forms.Label _labelMspReplyTimeOut;
        private System.Windows.Forms.ComboBox _comboBoxMspBaudRate;
        private System.Windows.Forms.Label _labelMspBaudRate;
        private System.Windows.Forms.TabPage _tabPageCardDatabase;
        private System.Windows.Forms.TextBox _textBoxPort;
        private System.Windows.Forms.Label _labelOfflineTime;
        private System.Windows.Forms.Label _labelPassword;
        private System.Windows.Forms.Label _labelCommString;
        private System.Windows.Forms.Label _labelRetryCount;
        private System.Windows.Forms.Label _labelPortDelay;
        private System.Windows.Forms.TextBox _textBoxRetryCount;
        private System.Windows.Forms.TextBox _textBoxOfflineTime;
        private System.Windows.Forms.TextBox _textBoxPollDelay;
        private System.Windows.Forms.TextBox _textBoxCommString;
        private System.Windows.Forms.GroupBox _groupBoxAltPort;
        private System.Windows.Forms.TextBox _textBoxPhysicalAddress;
        private System.Windows.Forms.Label _labelPhysicalAddress;
        private System.Windows.Forms.ComboBox _comboBoxScpType;
        private System.Windows.Forms.ComboBox _comboBoxGmtRegion;
        private System.Windows.Forms.Label _labelScpType;
        private System.Windows.Forms.Label _labelGmt;
        private System.Windows.Forms.TextBox _textBoxPassword;
        private System.Windows.Forms.CheckBox _checkBoxAltPortEnable;
        private System.Windows.Forms.TextBox _textBoxAltPortNumber;
        private System.Windows.Forms.Label _labelAltPortNumber;
        private System.Windows.Forms.ComboBox _comboBoxAltCommType;
        private System.Windows.Forms.Label _labelAltPollDelay;
        private System.Windows.Forms.TextBox _textBoxAltRetryCount;
        private System.Windows.Forms.TextBox _textBoxAltPollDelay;
        private System.Windows.Forms.TextBox _textBoxAltCommString;
        private System.Windows.Forms.Label _labelAltCommString;
        private System.Windows.Forms.Label _labelAltRetryCount;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorAltRetryCount;
        private TelmeVan.CustomValidation.RequiredFieldValidator _requiredFieldValidatorMspReplyTimeOut;
        private TelmeVan.CustomValidation.RangeValidator _rangeValidatorMspReplyTimeOut;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorCommString;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorAltPollDelay;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorAltCommString;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorAltPortNumber;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorPhysicalAddr;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorRetryCount;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorOfflineTime;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorPollDelay;
        private System.Windows.Forms.TabPage _tabPageSummary;
        private TelmeVan.AccessUI.Controls.SCPSummary _scpSummary;
        private TelmeVan.AccessUI.Controls.CardDBSummary _cardDatabaseSummary;
        private System.Windows.Forms.TabPage _tabPageTime;
        private System.Windows.Forms.GroupBox _groupBoxHolidayAssignment;
        private System.Windows.Forms.Button _buttonRemoveHoliday;
        private System.Windows.Forms.Button _buttonAddHoliday;
        private System.Windows.Forms.ListBox _listBoxAssignedHoliday;
        private System.Windows.Forms.ListBox _listBoxAvailHolidays;
        private System.Windows.Forms.Label _labelAssigned;
        private System.Windows.Forms.Label _labelAvailable;
        private System.Windows.Forms.TabPage _tabPageMemory;
        private System.Windows.Forms.Label _labelScpMemory;
        private System.Windows.Forms.Label _labelKilobytes;
        private System.Windows.Forms.Label _labelTransactionMemory;
        private System.Windows.Forms.ComboBox _comboBoxScpMemory;
        private System.Windows.Forms.Label _labelConfigurationBytes;
        private System.Windows.Forms.Label _labelConfigurationMemory;
        private System.Windows.Forms.Label _labelBytesFree;
        private System.Windows.Forms.Label _labelCardBytes;
        private System.Windows.Forms.Label _labelCardMemory;
        private System.Windows.Forms.Label _labelTransactionBytes;
        private System.Windows.Forms.Label _labelTransactionsToKeep;
        private System.Windows.Forms.TextBox _textBoxTransactionsToKeep;
        private System.Windows.Forms.Label _labelFreeMemoryValue;
        private System.Windows.Forms.Label _labelCardMemoryValue;
        private System.Windows.Forms.Label _labelTransactionMemoryValue;
        private System.Windows.Forms.Label _labelConfigurationMemoryValue;
        private TelmeVan.CustomValidation.RequiredFieldValidator _requiredFieldValidatorTransactions;
        private TelmeVan.CustomValidation.RangeValidator _rangeValidatorTransactions;
        private System.Windows.Forms.MaskedTextBox _maskedTextBoxIpAddress;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorIpAddress;
        private System.Windows.Forms.MaskedTextBox _maskedTextBoxIpAddressAlt;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorIpAddressAlt;
        private System.Windows.Forms.TextBox _textBoxModemName;
        private System.Windows.Forms.TextBox _textBoxTcpIpRetryConnect;
        private System.Windows.Forms.ComboBox _comboBoxRtsMode;
        private System.Windows.Forms.Label _labelModemName;
        private System.Windows.Forms.TextBox _textBoxScpReplyTimeout;
        private System.Windows.Forms.Label _labelRedundantChannelPort;
        private System.Windows.Forms.TextBox _textBoxRedundantChannelPort;
        private System.Windows.Forms.Label _labelRtsMode;
        private System.Windows.Forms.Label _labelReplyTimeout;
        private System.Windows.Forms.Label _labelTcpIpRetryConnect;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorModem;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorScpReply;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorPort;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorTcpReply;
        private System.Windows.Forms.HelpProvider _helpProvider;
        private System.Windows.Forms.TabPage _tabPageDhcp;
        private System.Windows.Forms.Label _labelAltCommType;
        private System.Windows.Forms.DataGridView _dataGridViewIpRanges;
        private System.Windows.Forms.Label _labelEndAddress;
        private System.Windows.Forms.Label _labelStartAddress;
        private System.Windows.Forms.Button _buttonAddRange;
        private System.Windows.Forms.MaskedTextBox _maskedTextBoxEndAddress;
        private System.Windows.Forms.MaskedTextBox _maskedTextBoxStartAddress;
        private System.Windows.Forms.ErrorProvider _errorProvider;
        private System.Windows.Forms.Label _labelDhcpInstructions;
        private System.Windows.Forms.CheckBox _checkBoxEnableDownstream;
        private System.Windows.Forms.Label lblBaudWarningA;
        private System.Windows.Forms.Label lblBaudWarningB;
        private System.Windows.Forms.Label lblBaudWarningC;
        private System.Windows.Forms.GroupBox _groupBaudRateAlert;
        private System.Windows.Forms.ComboBox _comboBoxAddressingMode;
        private System.Windows.Forms.Label _labelAddressingMode;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorIpRanges;
        private System.Windows.Forms.CheckBox chkEnablePolling;
        private System.Windows.Forms.ComboBox _comboBoxGenerateRackType;
        private System.Windows.Forms.Label _labelGenerateRacks;
        private System.Windows.Forms.Button _buttonDiscover;
        private System.Windows.Forms.Panel _pnlOverwatch;
        private System.Windows.Forms.Label lblOverwatchMQTT;
        private System.Windows.Forms.TextBox _txtbxOverwatchMQTT;
        private System.Windows.Forms.Label lblOverwatchPW;
        private System.Windows.Forms.TextBox _txtbxOverwatchPW;
        private System.Windows.Forms.Label lblOverwatchLogin;
        private System.Windows.Forms.TextBox _txtbxOverwatchLogin;
        private System.Windows.Forms.CheckBox _chbxOverwatch;
        private TelmeVan.BusinessObject.Designer.Label lblOverwatchWarning;
        private System.Windows.Forms.DataGridViewButtonColumn _dataGridViewButtonRemoveRange;
        private System.Windows.Forms.DataGridViewTextBoxColumn _dataGridViewTextBoxEndAddress;
        private System.Windows.Forms.DataGridViewTextBoxColumn _dataGridViewTextBoxStartAddress;

        #endregion
    }
}
