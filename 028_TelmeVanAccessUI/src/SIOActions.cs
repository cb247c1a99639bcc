/*
 * Shows the live status of one SIO device in a WinForms dialog built on HardwareStatusBase.
 * LoadControls fills two lookup tables from the database: SIO type id to name, and communication
 * status code to description. The request, filter and report overrides tie the dialog to this
 * SIO's panel and index. HandleHardwareStatusReport needs both tables to be filled first, because
 * it calls ContainsKey on them. Each report fills the labels, caches the cabinet and power monitor
 * statuses and refills the input, output and reader lists. It then calls HandleCheckedChanged,
 * which, like the radio and combo handlers, pushes the selected status into the single
 * ChangeOfStateControl.
 */
using System.Windows.Forms;
using System.Data;
using System.Collections.Generic;
using System.Globalization;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Data;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Extensions;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.AccessUI
{
    public class SIOActions : HardwareStatusBase
    {
        /// <summary>
        /// Passed as the last argument of StatusRequestSio in IssueHardwareStatusRequest.
        /// </summary>
        const short STATUS_SIO_REQUEST_COUNT = 1;
        private const short PIM_LOW_BATTERY = 2;
        /// <summary>
        /// The device shown here. Its SCP_ID and MercuryIndex address the status request and the
        /// reply filter, and its SIOType_ID decides which firmware and IP rows are visible.
        /// </summary>
        private SIO _Sio;
        private Label _LabelSioName;
        private Label _LabelMsp1DriverNumber;
        private Label _LabelCommStatus;
        private Label _LabelHardwareRevision;
        private Label _LabelHardwareId;
        private Label _LabelSerialNumber;
        private Label _LabelFirmwareRevision;
        private Label _LabelRetriesSincePowerup;
        private Label _LabelModel;
        /// <summary>
        /// Cached from the latest report so that checking the cabinet or power monitor radio can
        /// show a status without a new request. Both stay 0 until the first report arrives.
        /// </summary>
        private short _StatusCabinetTamper;
        private short _StatusPowerMonitor;
        /// <summary>
        /// Keyed by SIOType_ID and filled in LoadControls. Dictionary.Add throws on a duplicate id,
        /// and that exception lands in the general catch there.
        /// </summary>
        private Dictionary<short, string>  _MapSioTypeIdToName;
        /// <summary>
        /// Keyed by transaction code and filled in LoadControls. Reports whose CommStatus has no
        /// entry show an empty string.
        /// </summary>
        private Dictionary<short, string> _MapCommStatusIdToDescription;
        /// <summary>
        /// A single indicator shared by the cabinet, power monitor, input, output and reader views.
        /// Its Status is overwritten whenever the radio selection, the combo selection or the
        /// report changes.
        /// </summary>
        private TelmeVan.AccessUI.Controls.ChangeOfStateControl _ChangeOfStateControl;
        private Label _LabelProductId;
        private Label _LabelFirmwareApplication;
        private Label _LabelFirmwareLoader;
        private Label _LabelFirmwareBoot;
        private Label _LabelProductVersion;
        private Label _LabelValueHardwareId;
        private Label _LabelValueFirmwareApplication;
        private Label _LabelValueFirmwareLoader;
        private Label _LabelValueFirmwareBoot;
        private Label _LabelValueProductVersion;
        private Label _LabelValueProductId;
        private Label _LabelValueHardwareRevision;
        private Label _LabelValueCommunicationStatus;
        private Label _LabelValueSerialNumber;
        private Label _LabelValueFirmwareRevision;
        private Label _LabelValueModel;
        private Label _LabelValueRetriesSincePowerup;
        private Label _LabelValueMsp1DriverNumber;
        private System.Windows.Forms.HelpProvider _helpProvider;
        private Panel panel1;
        private RadioButton _RadioButtonCabinet;
        private RadioButton _RadioButtonPowerMonitor;
        private RadioButton _RadioButtonOutputs;
        private ComboBox _ComboBoxOutputs;
        private RadioButton _RadioButtonReaders;
        private ComboBox _ComboBoxReaders;
        private RadioButton _RadioButtonInputs;
        private ComboBox _ComboBoxInputs;
        private Label _labelIpAddress;
        private Label _labelValueIpAddress;
        private Label _labelEncConfig;
        private Label _labelValueEncKeyStatus;
        private Label _labelEncKeyStatus;
        private Label _labelValueEncConfig;
        private Label _LabelName;
        private Label _LabelOEMCode;
        private Label _LabelValueOEMCode;
        private Label _LabelMercuryFirmware;
        private Label _LabelAperioFirmware;
        private Label _LabelValueMercuryFirmware;
        private Label _LabelValueAperioFirmware;
        private System.Windows.Forms.TabPage _TabPageSio;
        private System.ComponentModel.IContainer components;
 
        /// <summary>
        /// Disposes the designer container only on an explicit dispose, then lets the base class
        /// release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout from the localized resource file, including help keywords and
        /// navigators per control. All five radios share one CheckedChanged handler, while each
        /// combo has its own SelectedIndexChanged handler. Layout stays suspended until every
        /// control is configured.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SIOActions));
            this._TabPageSio = new System.Windows.Forms.TabPage();
            this._LabelName = new System.Windows.Forms.Label();
            this._LabelSioName = new System.Windows.Forms.Label();
            this._LabelCommStatus = new System.Windows.Forms.Label();
            this._LabelMsp1DriverNumber = new System.Windows.Forms.Label();
            this._ChangeOfStateControl = new TelmeVan.AccessUI.Controls.ChangeOfStateControl();
            this._LabelRetriesSincePowerup = new System.Windows.Forms.Label();
            this._LabelModel = new System.Windows.Forms.Label();
            this._LabelSerialNumber = new System.Windows.Forms.Label();
            this._LabelFirmwareRevision = new System.Windows.Forms.Label();
            this._LabelHardwareRevision = new System.Windows.Forms.Label();
            this._LabelHardwareId = new System.Windows.Forms.Label();
            this._LabelProductId = new System.Windows.Forms.Label();
            this._LabelProductVersion = new System.Windows.Forms.Label();
            this._LabelFirmwareBoot = new System.Windows.Forms.Label();
            this._LabelFirmwareLoader = new System.Windows.Forms.Label();
            this._LabelFirmwareApplication = new System.Windows.Forms.Label();
            this._LabelValueHardwareId = new System.Windows.Forms.Label();
            this._LabelValueFirmwareApplication = new System.Windows.Forms.Label();
            this._LabelValueFirmwareLoader = new System.Windows.Forms.Label();
            this._LabelValueFirmwareBoot = new System.Windows.Forms.Label();
            this._LabelValueProductVersion = new System.Windows.Forms.Label();
            this._LabelValueProductId = new System.Windows.Forms.Label();
            this._LabelValueHardwareRevision = new System.Windows.Forms.Label();
            this._LabelValueCommunicationStatus = new System.Windows.Forms.Label();
            this._LabelValueSerialNumber = new System.Windows.Forms.Label();
            this._LabelValueFirmwareRevision = new System.Windows.Forms.Label();
            this._LabelValueModel = new System.Windows.Forms.Label();
            this._LabelValueRetriesSincePowerup = new System.Windows.Forms.Label();
            this._LabelValueMsp1DriverNumber = new System.Windows.Forms.Label();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this.panel1 = new System.Windows.Forms.Panel();
            this._RadioButtonCabinet = new System.Windows.Forms.RadioButton();
            this._RadioButtonPowerMonitor = new System.Windows.Forms.RadioButton();
            this._RadioButtonOutputs = new System.Windows.Forms.RadioButton();
            this._ComboBoxOutputs = new System.Windows.Forms.ComboBox();
            this._RadioButtonReaders = new System.Windows.Forms.RadioButton();
            this._ComboBoxReaders = new System.Windows.Forms.ComboBox();
            this._RadioButtonInputs = new System.Windows.Forms.RadioButton();
            this._ComboBoxInputs = new System.Windows.Forms.ComboBox();
            this._labelIpAddress = new System.Windows.Forms.Label();
            this._labelValueIpAddress = new System.Windows.Forms.Label();
            this._labelEncConfig = new System.Windows.Forms.Label();
            this._labelValueEncConfig = new System.Windows.Forms.Label();
            this._LabelOEMCode = new System.Windows.Forms.Label();
            this._LabelValueOEMCode = new System.Windows.Forms.Label();
            this._labelEncKeyStatus = new System.Windows.Forms.Label();
            this._labelValueEncKeyStatus = new System.Windows.Forms.Label();
            this._LabelMercuryFirmware = new System.Windows.Forms.Label();
            this._LabelAperioFirmware = new System.Windows.Forms.Label();
            this._LabelValueMercuryFirmware = new System.Windows.Forms.Label();
            this._LabelValueAperioFirmware = new System.Windows.Forms.Label();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this._TabPageSio.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // _ButtonUpdateStatus
            // 
            resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
            this._helpProvider.SetHelpKeyword(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonUpdateStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonUpdateStatus.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonUpdateStatus, ((bool)(resources.GetObject("_ButtonUpdateStatus.ShowHelp"))));
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this._helpProvider.SetHelpKeyword(this._ButtonClose, resources.GetString("_ButtonClose.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonClose, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonClose.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._ButtonClose, ((bool)(resources.GetObject("_ButtonClose.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _TabControlActions
            // 
            resources.ApplyResources(this._TabControlActions, "_TabControlActions");
            this._TabControlActions.Controls.Add(this._TabPageSio);
            this._helpProvider.SetHelpKeyword(this._TabControlActions, resources.GetString("_TabControlActions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabControlActions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlActions.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabControlActions, ((bool)(resources.GetObject("_TabControlActions.ShowHelp"))));
            this._TabControlActions.Controls.SetChildIndex(this._TabPageSio, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
            // 
            // _TabPageStatus
            // 
            this._TabPageStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this._TabPageStatus.Controls.Add(this._LabelValueAperioFirmware);
            this._TabPageStatus.Controls.Add(this._LabelValueMercuryFirmware);
            this._TabPageStatus.Controls.Add(this._LabelAperioFirmware);
            this._TabPageStatus.Controls.Add(this._LabelMercuryFirmware);
            this._TabPageStatus.Controls.Add(this._LabelOEMCode);
            this._TabPageStatus.Controls.Add(this._LabelValueOEMCode);
            this._TabPageStatus.Controls.Add(this._labelValueEncKeyStatus);
            this._TabPageStatus.Controls.Add(this._labelValueEncConfig);
            this._TabPageStatus.Controls.Add(this._labelEncConfig);
            this._TabPageStatus.Controls.Add(this._labelIpAddress);
            this._TabPageStatus.Controls.Add(this._labelValueIpAddress);
            this._TabPageStatus.Controls.Add(this.panel1);
            this._TabPageStatus.Controls.Add(this._LabelValueCommunicationStatus);
            this._TabPageStatus.Controls.Add(this._LabelValueSerialNumber);
            this._TabPageStatus.Controls.Add(this._LabelValueFirmwareRevision);
            this._TabPageStatus.Controls.Add(this._LabelHardwareId);
            this._TabPageStatus.Controls.Add(this._LabelValueModel);
            this._TabPageStatus.Controls.Add(this._LabelHardwareRevision);
            this._TabPageStatus.Controls.Add(this._LabelValueRetriesSincePowerup);
            this._TabPageStatus.Controls.Add(this._LabelProductId);
            this._TabPageStatus.Controls.Add(this._LabelProductVersion);
            this._TabPageStatus.Controls.Add(this._LabelValueMsp1DriverNumber);
            this._TabPageStatus.Controls.Add(this._LabelValueFirmwareApplication);
            this._TabPageStatus.Controls.Add(this._LabelValueHardwareRevision);
            this._TabPageStatus.Controls.Add(this._LabelValueFirmwareLoader);
            this._TabPageStatus.Controls.Add(this._LabelValueHardwareId);
            this._TabPageStatus.Controls.Add(this._LabelValueFirmwareBoot);
            this._TabPageStatus.Controls.Add(this._LabelFirmwareLoader);
            this._TabPageStatus.Controls.Add(this._LabelValueProductVersion);
            this._TabPageStatus.Controls.Add(this._LabelFirmwareBoot);
            this._TabPageStatus.Controls.Add(this._LabelValueProductId);
            this._TabPageStatus.Controls.Add(this._LabelRetriesSincePowerup);
            this._TabPageStatus.Controls.Add(this._LabelMsp1DriverNumber);
            this._TabPageStatus.Controls.Add(this._LabelFirmwareRevision);
            this._TabPageStatus.Controls.Add(this._LabelCommStatus);
            this._TabPageStatus.Controls.Add(this._ChangeOfStateControl);
            this._TabPageStatus.Controls.Add(this._LabelModel);
            this._TabPageStatus.Controls.Add(this._LabelSerialNumber);
            this._TabPageStatus.Controls.Add(this._LabelFirmwareApplication);
            this._TabPageStatus.Controls.Add(this._labelEncKeyStatus);
            this._helpProvider.SetHelpKeyword(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageStatus.HelpNavigator"))));
            this._helpProvider.SetShowHelp(this._TabPageStatus, ((bool)(resources.GetObject("_TabPageStatus.ShowHelp"))));
            resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
            this._TabPageStatus.Controls.SetChildIndex(this._labelEncKeyStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelFirmwareApplication, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelSerialNumber, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelModel, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._ChangeOfStateControl, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelCommStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelFirmwareRevision, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelMsp1DriverNumber, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelRetriesSincePowerup, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueProductId, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelFirmwareBoot, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueProductVersion, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelFirmwareLoader, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueFirmwareBoot, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueHardwareId, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueFirmwareLoader, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueHardwareRevision, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueFirmwareApplication, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueMsp1DriverNumber, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelProductVersion, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelProductId, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueRetriesSincePowerup, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelHardwareRevision, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueModel, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelHardwareId, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueFirmwareRevision, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueSerialNumber, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueCommunicationStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this.panel1, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._labelValueIpAddress, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._labelIpAddress, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._labelEncConfig, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._labelValueEncConfig, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._labelValueEncKeyStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._ButtonUpdateStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueOEMCode, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelOEMCode, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelMercuryFirmware, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelAperioFirmware, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueMercuryFirmware, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueAperioFirmware, 0);
            // 
            // _TabPageSio
            // 
            resources.ApplyResources(this._TabPageSio, "_TabPageSio");
            this._TabPageSio.BackColor = System.Drawing.Color.White;
            this._TabPageSio.Controls.Add(this._LabelName);
            this._TabPageSio.Controls.Add(this._LabelSioName);
            this._helpProvider.SetHelpKeyword(this._TabPageSio, resources.GetString("_TabPageSio.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageSio, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageSio.HelpNavigator"))));
            this._TabPageSio.Name = "_TabPageSio";
            this._helpProvider.SetShowHelp(this._TabPageSio, ((bool)(resources.GetObject("_TabPageSio.ShowHelp"))));
            // 
            // _LabelName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            resources.ApplyResources(this._LabelName, "_LabelName");
            this._LabelName.Name = "_LabelName";
            this._helpProvider.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _LabelSioName
            // 
            this._helpProvider.SetHelpKeyword(this._LabelSioName, resources.GetString("_LabelSioName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelSioName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelSioName.HelpNavigator"))));
            resources.ApplyResources(this._LabelSioName, "_LabelSioName");
            this._LabelSioName.Name = "_LabelSioName";
            this._helpProvider.SetShowHelp(this._LabelSioName, ((bool)(resources.GetObject("_LabelSioName.ShowHelp"))));
            this._LabelSioName.UseMnemonic = false;
            // 
            // _LabelCommStatus
            // 
            this._helpProvider.SetHelpKeyword(this._LabelCommStatus, resources.GetString("_LabelCommStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelCommStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelCommStatus.HelpNavigator"))));
            resources.ApplyResources(this._LabelCommStatus, "_LabelCommStatus");
            this._LabelCommStatus.Name = "_LabelCommStatus";
            this._helpProvider.SetShowHelp(this._LabelCommStatus, ((bool)(resources.GetObject("_LabelCommStatus.ShowHelp"))));
            // 
            // _LabelMsp1DriverNumber
            // 
            this._helpProvider.SetHelpKeyword(this._LabelMsp1DriverNumber, resources.GetString("_LabelMsp1DriverNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelMsp1DriverNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelMsp1DriverNumber.HelpNavigator"))));
            resources.ApplyResources(this._LabelMsp1DriverNumber, "_LabelMsp1DriverNumber");
            this._LabelMsp1DriverNumber.Name = "_LabelMsp1DriverNumber";
            this._helpProvider.SetShowHelp(this._LabelMsp1DriverNumber, ((bool)(resources.GetObject("_LabelMsp1DriverNumber.ShowHelp"))));
            // 
            // _ChangeOfStateControl
            // 
            resources.ApplyResources(this._ChangeOfStateControl, "_ChangeOfStateControl");
            this._helpProvider.SetHelpKeyword(this._ChangeOfStateControl, resources.GetString("_ChangeOfStateControl.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ChangeOfStateControl, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ChangeOfStateControl.HelpNavigator"))));
            this._ChangeOfStateControl.Name = "_ChangeOfStateControl";
            this._helpProvider.SetShowHelp(this._ChangeOfStateControl, ((bool)(resources.GetObject("_ChangeOfStateControl.ShowHelp"))));
            this._ChangeOfStateControl.Status = ((short)(0));
            this._ChangeOfStateControl.TabStop = false;
            // 
            // _LabelRetriesSincePowerup
            // 
            this._helpProvider.SetHelpKeyword(this._LabelRetriesSincePowerup, resources.GetString("_LabelRetriesSincePowerup.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelRetriesSincePowerup, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelRetriesSincePowerup.HelpNavigator"))));
            resources.ApplyResources(this._LabelRetriesSincePowerup, "_LabelRetriesSincePowerup");
            this._LabelRetriesSincePowerup.Name = "_LabelRetriesSincePowerup";
            this._helpProvider.SetShowHelp(this._LabelRetriesSincePowerup, ((bool)(resources.GetObject("_LabelRetriesSincePowerup.ShowHelp"))));
            // 
            // _LabelModel
            // 
            this._helpProvider.SetHelpKeyword(this._LabelModel, resources.GetString("_LabelModel.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelModel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelModel.HelpNavigator"))));
            resources.ApplyResources(this._LabelModel, "_LabelModel");
            this._LabelModel.Name = "_LabelModel";
            this._helpProvider.SetShowHelp(this._LabelModel, ((bool)(resources.GetObject("_LabelModel.ShowHelp"))));
            // 
            // _LabelSerialNumber
            // 
            this._helpProvider.SetHelpKeyword(this._LabelSerialNumber, resources.GetString("_LabelSerialNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelSerialNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelSerialNumber.HelpNavigator"))));
            resources.ApplyResources(this._LabelSerialNumber, "_LabelSerialNumber");
            this._LabelSerialNumber.Name = "_LabelSerialNumber";
            this._helpProvider.SetShowHelp(this._LabelSerialNumber, ((bool)(resources.GetObject("_LabelSerialNumber.ShowHelp"))));
            // 
            // _LabelFirmwareRevision
            // 
            this._helpProvider.SetHelpKeyword(this._LabelFirmwareRevision, resources.GetString("_LabelFirmwareRevision.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelFirmwareRevision, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFirmwareRevision.HelpNavigator"))));
            resources.ApplyResources(this._LabelFirmwareRevision, "_LabelFirmwareRevision");
            this._LabelFirmwareRevision.Name = "_LabelFirmwareRevision";
            this._helpProvider.SetShowHelp(this._LabelFirmwareRevision, ((bool)(resources.GetObject("_LabelFirmwareRevision.ShowHelp"))));
            // 
            // _LabelHardwareRevision
            // 
            this._helpProvider.SetHelpKeyword(this._LabelHardwareRevision, resources.GetString("_LabelHardwareRevision.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelHardwareRevision, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelHardwareRevision.HelpNavigator"))));
            resources.ApplyResources(this._LabelHardwareRevision, "_LabelHardwareRevision");
            this._LabelHardwareRevision.Name = "_LabelHardwareRevision";
            this._helpProvider.SetShowHelp(this._LabelHardwareRevision, ((bool)(resources.GetObject("_LabelHardwareRevision.ShowHelp"))));
            // 
            // _LabelHardwareId
            // 
            this._helpProvider.SetHelpKeyword(this._LabelHardwareId, resources.GetString("_LabelHardwareId.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelHardwareId, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelHardwareId.HelpNavigator"))));
            resources.ApplyResources(this._LabelHardwareId, "_LabelHardwareId");
            this._LabelHardwareId.Name = "_LabelHardwareId";
            this._helpProvider.SetShowHelp(this._LabelHardwareId, ((bool)(resources.GetObject("_LabelHardwareId.ShowHelp"))));
            // 
            // _LabelProductId
            // 
            this._helpProvider.SetHelpKeyword(this._LabelProductId, resources.GetString("_LabelProductId.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelProductId, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelProductId.HelpNavigator"))));
            resources.ApplyResources(this._LabelProductId, "_LabelProductId");
            this._LabelProductId.Name = "_LabelProductId";
            this._helpProvider.SetShowHelp(this._LabelProductId, ((bool)(resources.GetObject("_LabelProductId.ShowHelp"))));
            // 
            // _LabelProductVersion
            // 
            this._helpProvider.SetHelpKeyword(this._LabelProductVersion, resources.GetString("_LabelProductVersion.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelProductVersion, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelProductVersion.HelpNavigator"))));
            resources.ApplyResources(this._LabelProductVersion, "_LabelProductVersion");
            this._LabelProductVersion.Name = "_LabelProductVersion";
            this._helpProvider.SetShowHelp(this._LabelProductVersion, ((bool)(resources.GetObject("_LabelProductVersion.ShowHelp"))));
            // 
            // _LabelFirmwareBoot
            // 
            this._helpProvider.SetHelpKeyword(this._LabelFirmwareBoot, resources.GetString("_LabelFirmwareBoot.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelFirmwareBoot, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFirmwareBoot.HelpNavigator"))));
            resources.ApplyResources(this._LabelFirmwareBoot, "_LabelFirmwareBoot");
            this._LabelFirmwareBoot.Name = "_LabelFirmwareBoot";
            this._helpProvider.SetShowHelp(this._LabelFirmwareBoot, ((bool)(resources.GetObject("_LabelFirmwareBoot.ShowHelp"))));
            // 
            // _LabelFirmwareLoader
            // 
            this._helpProvider.SetHelpKeyword(this._LabelFirmwareLoader, resources.GetString("_LabelFirmwareLoader.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelFirmwareLoader, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFirmwareLoader.HelpNavigator"))));
            resources.ApplyResources(this._LabelFirmwareLoader, "_LabelFirmwareLoader");
            this._LabelFirmwareLoader.Name = "_LabelFirmwareLoader";
            this._helpProvider.SetShowHelp(this._LabelFirmwareLoader, ((bool)(resources.GetObject("_LabelFirmwareLoader.ShowHelp"))));
            // 
            // _LabelFirmwareApplication
            // 
            this._helpProvider.SetHelpKeyword(this._LabelFirmwareApplication, resources.GetString("_LabelFirmwareApplication.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelFirmwareApplication, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelFirmwareApplication.HelpNavigator"))));
            resources.ApplyResources(this._LabelFirmwareApplication, "_LabelFirmwareApplication");
            this._LabelFirmwareApplication.Name = "_LabelFirmwareApplication";
            this._helpProvider.SetShowHelp(this._LabelFirmwareApplication, ((bool)(resources.GetObject("_LabelFirmwareApplication.ShowHelp"))));
            // 
            // _LabelValueHardwareId
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueHardwareId, resources.GetString("_LabelValueHardwareId.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueHardwareId, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueHardwareId.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueHardwareId, "_LabelValueHardwareId");
            this._LabelValueHardwareId.Name = "_LabelValueHardwareId";
            this._helpProvider.SetShowHelp(this._LabelValueHardwareId, ((bool)(resources.GetObject("_LabelValueHardwareId.ShowHelp"))));
            // 
            // _LabelValueFirmwareApplication
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueFirmwareApplication, resources.GetString("_LabelValueFirmwareApplication.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueFirmwareApplication, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueFirmwareApplication.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueFirmwareApplication, "_LabelValueFirmwareApplication");
            this._LabelValueFirmwareApplication.Name = "_LabelValueFirmwareApplication";
            this._helpProvider.SetShowHelp(this._LabelValueFirmwareApplication, ((bool)(resources.GetObject("_LabelValueFirmwareApplication.ShowHelp"))));
            // 
            // _LabelValueFirmwareLoader
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueFirmwareLoader, resources.GetString("_LabelValueFirmwareLoader.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueFirmwareLoader, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueFirmwareLoader.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueFirmwareLoader, "_LabelValueFirmwareLoader");
            this._LabelValueFirmwareLoader.Name = "_LabelValueFirmwareLoader";
            this._helpProvider.SetShowHelp(this._LabelValueFirmwareLoader, ((bool)(resources.GetObject("_LabelValueFirmwareLoader.ShowHelp"))));
            // 
            // _LabelValueFirmwareBoot
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueFirmwareBoot, resources.GetString("_LabelValueFirmwareBoot.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueFirmwareBoot, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueFirmwareBoot.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueFirmwareBoot, "_LabelValueFirmwareBoot");
            this._LabelValueFirmwareBoot.Name = "_LabelValueFirmwareBoot";
            this._helpProvider.SetShowHelp(this._LabelValueFirmwareBoot, ((bool)(resources.GetObject("_LabelValueFirmwareBoot.ShowHelp"))));
            // 
            // _LabelValueProductVersion
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueProductVersion, resources.GetString("_LabelValueProductVersion.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueProductVersion, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueProductVersion.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueProductVersion, "_LabelValueProductVersion");
            this._LabelValueProductVersion.Name = "_LabelValueProductVersion";
            this._helpProvider.SetShowHelp(this._LabelValueProductVersion, ((bool)(resources.GetObject("_LabelValueProductVersion.ShowHelp"))));
            // 
            // _LabelValueProductId
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueProductId, resources.GetString("_LabelValueProductId.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueProductId, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueProductId.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueProductId, "_LabelValueProductId");
            this._LabelValueProductId.Name = "_LabelValueProductId";
            this._helpProvider.SetShowHelp(this._LabelValueProductId, ((bool)(resources.GetObject("_LabelValueProductId.ShowHelp"))));
            // 
            // _LabelValueHardwareRevision
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueHardwareRevision, resources.GetString("_LabelValueHardwareRevision.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueHardwareRevision, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueHardwareRevision.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueHardwareRevision, "_LabelValueHardwareRevision");
            this._LabelValueHardwareRevision.Name = "_LabelValueHardwareRevision";
            this._helpProvider.SetShowHelp(this._LabelValueHardwareRevision, ((bool)(resources.GetObject("_LabelValueHardwareRevision.ShowHelp"))));
            // 
            // _LabelValueCommunicationStatus
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueCommunicationStatus, resources.GetString("_LabelValueCommunicationStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueCommunicationStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueCommunicationStatus.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueCommunicationStatus, "_LabelValueCommunicationStatus");
            this._LabelValueCommunicationStatus.Name = "_LabelValueCommunicationStatus";
            this._helpProvider.SetShowHelp(this._LabelValueCommunicationStatus, ((bool)(resources.GetObject("_LabelValueCommunicationStatus.ShowHelp"))));
            // 
            // _LabelValueSerialNumber
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueSerialNumber, resources.GetString("_LabelValueSerialNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueSerialNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueSerialNumber.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueSerialNumber, "_LabelValueSerialNumber");
            this._LabelValueSerialNumber.Name = "_LabelValueSerialNumber";
            this._helpProvider.SetShowHelp(this._LabelValueSerialNumber, ((bool)(resources.GetObject("_LabelValueSerialNumber.ShowHelp"))));
            // 
            // _LabelValueFirmwareRevision
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueFirmwareRevision, resources.GetString("_LabelValueFirmwareRevision.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueFirmwareRevision, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueFirmwareRevision.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueFirmwareRevision, "_LabelValueFirmwareRevision");
            this._LabelValueFirmwareRevision.Name = "_LabelValueFirmwareRevision";
            this._helpProvider.SetShowHelp(this._LabelValueFirmwareRevision, ((bool)(resources.GetObject("_LabelValueFirmwareRevision.ShowHelp"))));
            // 
            // _LabelValueModel
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueModel, resources.GetString("_LabelValueModel.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueModel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueModel.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueModel, "_LabelValueModel");
            this._LabelValueModel.Name = "_LabelValueModel";
            this._helpProvider.SetShowHelp(this._LabelValueModel, ((bool)(resources.GetObject("_LabelValueModel.ShowHelp"))));
            // 
            // _LabelValueRetriesSincePowerup
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueRetriesSincePowerup, resources.GetString("_LabelValueRetriesSincePowerup.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueRetriesSincePowerup, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueRetriesSincePowerup.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueRetriesSincePowerup, "_LabelValueRetriesSincePowerup");
            this._LabelValueRetriesSincePowerup.Name = "_LabelValueRetriesSincePowerup";
            this._helpProvider.SetShowHelp(this._LabelValueRetriesSincePowerup, ((bool)(resources.GetObject("_LabelValueRetriesSincePowerup.ShowHelp"))));
            // 
            // _LabelValueMsp1DriverNumber
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueMsp1DriverNumber, resources.GetString("_LabelValueMsp1DriverNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueMsp1DriverNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueMsp1DriverNumber.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueMsp1DriverNumber, "_LabelValueMsp1DriverNumber");
            this._LabelValueMsp1DriverNumber.Name = "_LabelValueMsp1DriverNumber";
            this._helpProvider.SetShowHelp(this._LabelValueMsp1DriverNumber, ((bool)(resources.GetObject("_LabelValueMsp1DriverNumber.ShowHelp"))));
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this._RadioButtonCabinet);
            this.panel1.Controls.Add(this._RadioButtonPowerMonitor);
            this.panel1.Controls.Add(this._RadioButtonOutputs);
            this.panel1.Controls.Add(this._ComboBoxOutputs);
            this.panel1.Controls.Add(this._RadioButtonReaders);
            this.panel1.Controls.Add(this._ComboBoxReaders);
            this.panel1.Controls.Add(this._RadioButtonInputs);
            this.panel1.Controls.Add(this._ComboBoxInputs);
            this._helpProvider.SetHelpKeyword(this.panel1, resources.GetString("panel1.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this.panel1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("panel1.HelpNavigator"))));
            this.panel1.Name = "panel1";
            this._helpProvider.SetShowHelp(this.panel1, ((bool)(resources.GetObject("panel1.ShowHelp"))));
            // 
            // _RadioButtonCabinet
            // 
            resources.ApplyResources(this._RadioButtonCabinet, "_RadioButtonCabinet");
            this._RadioButtonCabinet.Checked = true;
            this._helpProvider.SetHelpKeyword(this._RadioButtonCabinet, resources.GetString("_RadioButtonCabinet.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonCabinet, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonCabinet.HelpNavigator"))));
            this._RadioButtonCabinet.Name = "_RadioButtonCabinet";
            this._helpProvider.SetShowHelp(this._RadioButtonCabinet, ((bool)(resources.GetObject("_RadioButtonCabinet.ShowHelp"))));
            this._RadioButtonCabinet.TabStop = true;
            this._RadioButtonCabinet.UseVisualStyleBackColor = true;
            this._RadioButtonCabinet.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonPowerMonitor
            // 
            resources.ApplyResources(this._RadioButtonPowerMonitor, "_RadioButtonPowerMonitor");
            this._helpProvider.SetHelpKeyword(this._RadioButtonPowerMonitor, resources.GetString("_RadioButtonPowerMonitor.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonPowerMonitor, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonPowerMonitor.HelpNavigator"))));
            this._RadioButtonPowerMonitor.Name = "_RadioButtonPowerMonitor";
            this._helpProvider.SetShowHelp(this._RadioButtonPowerMonitor, ((bool)(resources.GetObject("_RadioButtonPowerMonitor.ShowHelp"))));
            this._RadioButtonPowerMonitor.UseVisualStyleBackColor = true;
            this._RadioButtonPowerMonitor.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonOutputs
            // 
            resources.ApplyResources(this._RadioButtonOutputs, "_RadioButtonOutputs");
            this._helpProvider.SetHelpKeyword(this._RadioButtonOutputs, resources.GetString("_RadioButtonOutputs.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonOutputs, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonOutputs.HelpNavigator"))));
            this._RadioButtonOutputs.Name = "_RadioButtonOutputs";
            this._helpProvider.SetShowHelp(this._RadioButtonOutputs, ((bool)(resources.GetObject("_RadioButtonOutputs.ShowHelp"))));
            this._RadioButtonOutputs.UseVisualStyleBackColor = true;
            this._RadioButtonOutputs.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _ComboBoxOutputs
            // 
            resources.ApplyResources(this._ComboBoxOutputs, "_ComboBoxOutputs");
            this._ComboBoxOutputs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxOutputs.FormattingEnabled = true;
            this._ComboBoxOutputs.Name = "_ComboBoxOutputs";
            this._helpProvider.SetShowHelp(this._ComboBoxOutputs, ((bool)(resources.GetObject("_ComboBoxOutputs.ShowHelp"))));
            this._ComboBoxOutputs.SelectedIndexChanged += new System.EventHandler(this._ComboBoxOutputs_SelectedIndexChanged);
            // 
            // _RadioButtonReaders
            // 
            resources.ApplyResources(this._RadioButtonReaders, "_RadioButtonReaders");
            this._helpProvider.SetHelpKeyword(this._RadioButtonReaders, resources.GetString("_RadioButtonReaders.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonReaders, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonReaders.HelpNavigator"))));
            this._RadioButtonReaders.Name = "_RadioButtonReaders";
            this._helpProvider.SetShowHelp(this._RadioButtonReaders, ((bool)(resources.GetObject("_RadioButtonReaders.ShowHelp"))));
            this._RadioButtonReaders.UseVisualStyleBackColor = true;
            this._RadioButtonReaders.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _ComboBoxReaders
            // 
            resources.ApplyResources(this._ComboBoxReaders, "_ComboBoxReaders");
            this._ComboBoxReaders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxReaders.FormattingEnabled = true;
            this._helpProvider.SetHelpKeyword(this._ComboBoxReaders, resources.GetString("_ComboBoxReaders.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ComboBoxReaders, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxReaders.HelpNavigator"))));
            this._ComboBoxReaders.Name = "_ComboBoxReaders";
            this._helpProvider.SetShowHelp(this._ComboBoxReaders, ((bool)(resources.GetObject("_ComboBoxReaders.ShowHelp"))));
            this._ComboBoxReaders.SelectedIndexChanged += new System.EventHandler(this._ComboBoxReaders_SelectedIndexChanged);
            // 
            // _RadioButtonInputs
            // 
            resources.ApplyResources(this._RadioButtonInputs, "_RadioButtonInputs");
            this._helpProvider.SetHelpKeyword(this._RadioButtonInputs, resources.GetString("_RadioButtonInputs.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonInputs, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonInputs.HelpNavigator"))));
            this._RadioButtonInputs.Name = "_RadioButtonInputs";
            this._helpProvider.SetShowHelp(this._RadioButtonInputs, ((bool)(resources.GetObject("_RadioButtonInputs.ShowHelp"))));
            this._RadioButtonInputs.UseVisualStyleBackColor = true;
            this._RadioButtonInputs.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _ComboBoxInputs
            // 
            resources.ApplyResources(this._ComboBoxInputs, "_ComboBoxInputs");
            this._ComboBoxInputs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxInputs.FormattingEnabled = true;
            this._ComboBoxInputs.Name = "_ComboBoxInputs";
            this._helpProvider.SetShowHelp(this._ComboBoxInputs, ((bool)(resources.GetObject("_ComboBoxInputs.ShowHelp"))));
            this._ComboBoxInputs.SelectedIndexChanged += new System.EventHandler(this._ComboBoxInputs_SelectedIndexChanged);
            // 
            // _labelIpAddress
            // 
            this._helpProvider.SetHelpKeyword(this._labelIpAddress, resources.GetString("_labelIpAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelIpAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelIpAddress.HelpNavigator"))));
            resources.ApplyResources(this._labelIpAddress, "_labelIpAddress");
            this._labelIpAddress.Name = "_labelIpAddress";
            this._helpProvider.SetShowHelp(this._labelIpAddress, ((bool)(resources.GetObject("_labelIpAddress.ShowHelp"))));
            // 
            // _labelValueIpAddress
            // 
            this._helpProvider.SetHelpKeyword(this._labelValueIpAddress, resources.GetString("_labelValueIpAddress.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelValueIpAddress, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelValueIpAddress.HelpNavigator"))));
            resources.ApplyResources(this._labelValueIpAddress, "_labelValueIpAddress");
            this._labelValueIpAddress.Name = "_labelValueIpAddress";
            this._helpProvider.SetShowHelp(this._labelValueIpAddress, ((bool)(resources.GetObject("_labelValueIpAddress.ShowHelp"))));
            // 
            // _labelEncConfig
            // 
            this._helpProvider.SetHelpKeyword(this._labelEncConfig, resources.GetString("_labelEncConfig.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelEncConfig, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelEncConfig.HelpNavigator"))));
            resources.ApplyResources(this._labelEncConfig, "_labelEncConfig");
            this._labelEncConfig.Name = "_labelEncConfig";
            this._helpProvider.SetShowHelp(this._labelEncConfig, ((bool)(resources.GetObject("_labelEncConfig.ShowHelp"))));
            // 
            // _labelValueEncConfig
            // 
            this._helpProvider.SetHelpKeyword(this._labelValueEncConfig, resources.GetString("_labelValueEncConfig.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelValueEncConfig, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelValueEncConfig.HelpNavigator"))));
            resources.ApplyResources(this._labelValueEncConfig, "_labelValueEncConfig");
            this._labelValueEncConfig.Name = "_labelValueEncConfig";
            this._helpProvider.SetShowHelp(this._labelValueEncConfig, ((bool)(resources.GetObject("_labelValueEncConfig.ShowHelp"))));
            // 
            // _LabelOEMCode
            // 
            this._helpProvider.SetHelpKeyword(this._LabelOEMCode, resources.GetString("_LabelOEMCode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelOEMCode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOEMCode.HelpNavigator"))));
            resources.ApplyResources(this._LabelOEMCode, "_LabelOEMCode");
            this._LabelOEMCode.Name = "_LabelOEMCode";
            this._helpProvider.SetShowHelp(this._LabelOEMCode, ((bool)(resources.GetObject("_LabelOEMCode.ShowHelp"))));
            // 
            // _LabelValueOEMCode
            // 
            resources.ApplyResources(this._LabelValueOEMCode, "_LabelValueOEMCode");
            this._LabelValueOEMCode.Name = "_LabelValueOEMCode";
            this._helpProvider.SetShowHelp(this._LabelValueOEMCode, ((bool)(resources.GetObject("_LabelValueOEMCode.ShowHelp"))));
            // 
            // _labelEncKeyStatus
            // 
            resources.ApplyResources(this._labelEncKeyStatus, "_labelEncKeyStatus");
            this._labelEncKeyStatus.Name = "_labelEncKeyStatus";
            this._helpProvider.SetShowHelp(this._labelEncKeyStatus, ((bool)(resources.GetObject("_labelEncKeyStatus.ShowHelp"))));
            // 
            // _labelValueEncKeyStatus
            // 
            resources.ApplyResources(this._labelValueEncKeyStatus, "_labelValueEncKeyStatus");
            this._labelValueEncKeyStatus.Name = "_labelValueEncKeyStatus";
            this._helpProvider.SetShowHelp(this._labelValueEncKeyStatus, ((bool)(resources.GetObject("_labelValueEncKeyStatus.ShowHelp"))));
            // 
            // _LabelMercuryFirmware
            // 
            this._helpProvider.SetHelpKeyword(this._LabelMercuryFirmware, resources.GetString("_LabelMercuryFirmware.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelMercuryFirmware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelMercuryFirmware.HelpNavigator"))));
            resources.ApplyResources(this._LabelMercuryFirmware, "_LabelMercuryFirmware");
            this._LabelMercuryFirmware.Name = "_LabelMercuryFirmware";
            this._helpProvider.SetShowHelp(this._LabelMercuryFirmware, ((bool)(resources.GetObject("_LabelMercuryFirmware.ShowHelp"))));
            // 
            // _LabelAperioFirmware
            // 
            this._helpProvider.SetHelpKeyword(this._LabelAperioFirmware, resources.GetString("_LabelAperioFirmware.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelAperioFirmware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAperioFirmware.HelpNavigator"))));
            resources.ApplyResources(this._LabelAperioFirmware, "_LabelAperioFirmware");
            this._LabelAperioFirmware.Name = "_LabelAperioFirmware";
            this._helpProvider.SetShowHelp(this._LabelAperioFirmware, ((bool)(resources.GetObject("_LabelAperioFirmware.ShowHelp"))));
            // 
            // _LabelValueMercuryFirmware
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueMercuryFirmware, resources.GetString("_LabelValueMercuryFirmware.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueMercuryFirmware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueMercuryFirmware.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueMercuryFirmware, "_LabelValueMercuryFirmware");
            this._LabelValueMercuryFirmware.Name = "_LabelValueMercuryFirmware";
            this._helpProvider.SetShowHelp(this._LabelValueMercuryFirmware, ((bool)(resources.GetObject("_LabelValueMercuryFirmware.ShowHelp"))));
            // 
            // _LabelValueAperioFirmware
            // 
            this._helpProvider.SetHelpKeyword(this._LabelValueAperioFirmware, resources.GetString("_LabelValueAperioFirmware.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelValueAperioFirmware, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelValueAperioFirmware.HelpNavigator"))));
            resources.ApplyResources(this._LabelValueAperioFirmware, "_LabelValueAperioFirmware");
            this._LabelValueAperioFirmware.Name = "_LabelValueAperioFirmware";
            this._helpProvider.SetShowHelp(this._LabelValueAperioFirmware, ((bool)(resources.GetObject("_LabelValueAperioFirmware.ShowHelp"))));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "SIOActions";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this._TabPageSio.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }



        /// <summary>
        /// Must receive a non-null sio, because every later override dereferences _Sio.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public SIOActions(SIO sio, IMainFormAccessMethods methods) : base(methods)
        {
            // Creates the controls before anything below touches _TabControlActions or
            // _helpProvider.
            InitializeComponent();

            _Sio = sio;
            // Removing and re-adding the status page moves it behind the SIO page that
            // InitializeComponent added.
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            _TabControlActions.TabPages.Add(_TabPageStatus);
            
            // The help file is chosen by UI culture, so for culture "en-US" the path becomes
            // StartupPath\en-US\IDentiHelp.chm.
            _helpProvider.HelpNamespace = System.Windows.Forms.Application.StartupPath + @"\" + Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
          
        }


        /// <summary>
        /// Syncs combo enabling and the indicator with whichever radio is checked, testing them in
        /// a fixed order so the first checked one wins. For list views with no selection, it picks
        /// item 0 if the list has any. An empty list leaves the indicator at its previous status.
        /// </summary>
        private void HandleCheckedChanged()
        {
            if (_RadioButtonCabinet.Checked)
            {
                _ComboBoxInputs.Enabled = false;
                _ComboBoxOutputs.Enabled = false;
                _ComboBoxReaders.Enabled = false;
                _ChangeOfStateControl.Status = _StatusCabinetTamper;
            }
            else if (_RadioButtonPowerMonitor.Checked)
            {
                _ComboBoxInputs.Enabled = false;
                _ComboBoxOutputs.Enabled = false;
                _ComboBoxReaders.Enabled = false;
                _ChangeOfStateControl.Status = _StatusPowerMonitor;
            }
            else if (_RadioButtonInputs.Checked)
            {
                _ComboBoxInputs.Enabled = true;
                _ComboBoxOutputs.Enabled = false;
                _ComboBoxReaders.Enabled = false;
                // SelectedItem is null after the report handler clears Items, so each new report
                // falls back to the first entry here.
                if (_ComboBoxInputs.SelectedItem == null)
                {
                    if (_ComboBoxInputs.Items.Count > 0)
                    {
                        // Setting SelectedIndex also raises _ComboBoxInputs_SelectedIndexChanged,
                        // which sets the same status. The explicit assignment below keeps the
                        // result independent of that event.
                        _ComboBoxInputs.SelectedIndex = 0;
                        _ChangeOfStateControl.Status = ((DatabaseIdStatus)_ComboBoxInputs.SelectedItem).Status;
                    }
                }	
                else
                {
                    _ChangeOfStateControl.Status = ((DatabaseIdStatus)_ComboBoxInputs.SelectedItem).Status;
                }
            }
            else if (_RadioButtonOutputs.Checked)
            {
                _ComboBoxInputs.Enabled = false;
                _ComboBoxOutputs.Enabled = true;
                _ComboBoxReaders.Enabled = false;
                if (_ComboBoxOutputs.SelectedItem == null)
                {
                    if (_ComboBoxOutputs.Items.Count > 0)
                    {
                        _ComboBoxOutputs.SelectedIndex = 0;
                        _ChangeOfStateControl.Status = ((DatabaseIdStatus)_ComboBoxOutputs.SelectedItem).Status;
                    }
                }	
                else
                {
                    _ChangeOfStateControl.Status = ((DatabaseIdStatus)_ComboBoxOutputs.SelectedItem).Status;
                }
            }
            else if (_RadioButtonReaders.Checked)
            {
                _ComboBoxInputs.Enabled = false;
                _ComboBoxOutputs.Enabled = false;
                _ComboBoxReaders.Enabled = true;
                if (_ComboBoxReaders.SelectedItem == null)
                {
                    if (_ComboBoxReaders.Items.Count > 0)
                    {
                        _ComboBoxReaders.SelectedIndex = 0;
                        _ChangeOfStateControl.Status = ((DatabaseIdStatus)_ComboBoxReaders.SelectedItem).Status;
                    }
                }	
                else
                {
                    _ChangeOfStateControl.Status = ((DatabaseIdStatus)_ComboBoxReaders.SelectedItem).Status;
                }
            }
        }

        /// <summary>
        /// The base class shows this icon index on _LabelImage.
        /// </summary>
        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _Sio.DefaultIcon;
        }

        /// <summary>
        /// Loads the lookup tables that HandleHardwareStatusReport needs. A handled failure can
        /// leave a table partly filled, or null if its first lookup failed.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                // Set the Sio name.
                _LabelSioName.Text = _Sio.Name;

                // SIO type name control lookup
                _MapSioTypeIdToName = new Dictionary<short, string>();
                // Convert.ToInt16 throws OverflowException if SIO_ID exceeds the short range, and
                // the general catch below wraps it.
                DataTable dt = Lookup.GetDataTableLookup("ID_SIOTypeRead", "@SIO_ID", System.Convert.ToInt16(_Sio.SIO_ID));
                short id;
                string name;
                foreach (DataRow dr in dt.Rows)
                {
                    id = SqlParamHelper.GetShort(dr["SIOType_ID"]);
                    name = System.Convert.ToString(dr["Name"]);
                    // Rows map by SIOType_ID, so the model shown later is resolved through this
                    // table rather than through _Sio.SIOType_ID.
                    _MapSioTypeIdToName.Add(id, name);
                }

                // Communication status control lookup.
                _MapCommStatusIdToDescription = new Dictionary<short, string>();
                // This lookup takes no parameter, so the same code-to-description table serves any
                // SIO.
                DataTable dtCommStatus = Lookup.GetDataTableLookup("ID_TransactionCodeReadSioCommStatus");
                short commStatusTranCode;
                string commStatusDescripton;
                foreach (DataRow drCommStatus in dtCommStatus.Rows)
                {
                    commStatusTranCode = SqlParamHelper.GetShort(drCommStatus["Tran_Code"]);
                    commStatusDescripton = System.Convert.ToString(drCommStatus["Description"]);
                    _MapCommStatusIdToDescription.Add(commStatusTranCode, commStatusDescripton);
                }
            }
            catch (IDDataException DX)
            {
                // The exception is rethrown only when the handler asks for it; otherwise loading
                // continues with whatever the tables hold.
                if (AppContext.One.ExHandler.Handle(DX))
                {
                    throw;
                }
            }
            catch (System.Exception X)
            {
                // Other exceptions are traced, then wrapped in AccessUIException with the
                // load-failure constant before being offered to the handler.
                X.WriteToTrace();
                AccessUIException DX = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, X);
                if (AppContext.One.ExHandler.Handle(DX))
                {
                    throw DX;
                }
            }
        }

        /// <summary>
        /// Narrows incoming replies to SIO status reports from this SIO's panel (SCP_ID) and source
        /// index (MercuryIndex). The casts to short truncate values outside the short range.
        /// </summary>
        protected override AccessHardwareStatusFilterSpec  BuildHardwareStatusRequestFilter()
        {
            AccessHardwareStatusFilterSpec filtSpec = new AccessHardwareStatusFilterSpec();
            filtSpec.AddReplyType(MercurySCPReplyType.SIO_STATUS_REPORT);
            filtSpec.AddPanelID((short)_Sio.SCP_ID);
            filtSpec.AddSourceID((short)_Sio.MercuryIndex);

            return filtSpec;
        }

        protected override void IssueHardwareStatusRequest()
        {
            // Asks for one status report for this SIO, using the same panel and index the filter
            // matches on.
            _Asi.StatusRequestSio(System.Convert.ToInt16(_Sio.SCP_ID), System.Convert.ToInt16(_Sio.MercuryIndex), STATUS_SIO_REQUEST_COUNT);
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // Only SIO status reports are accepted; every other reply type returns false.
            return (replyType == MercurySCPReplyType.SIO_STATUS_REPORT);
        }

        /// <summary>
        /// Fills the status page from one report. Fields available only in extended info are shown
        /// or hidden as a group, and the point lists are rebuilt.
        /// </summary>
        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
            // The cast throws InvalidCastException if a report of another type reaches this
            // method.
            SCPReplySIOStatusReport sioStatus = (SCPReplySIOStatusReport)report;

            
            string strCommunicationStatus = string.Empty;
            // Looking the code up before indexing avoids KeyNotFoundException for codes missing
            // from the lookup.
            if (_MapCommStatusIdToDescription.ContainsKey(sioStatus.CommStatus))
            {
                strCommunicationStatus = _MapCommStatusIdToDescription[sioStatus.CommStatus];
            }
            _LabelValueCommunicationStatus.Text = strCommunicationStatus;

            _LabelValueMsp1DriverNumber.Text = sioStatus.MSP1Driver.ToString(CultureInfo.InvariantCulture);
            // These rows are present in every report, so they are made visible regardless of
            // extended info.
            _LabelRetriesSincePowerup.Visible = true;
            _LabelModel.Visible = true;
            _LabelFirmwareRevision.Visible = true;
            _LabelSerialNumber.Visible = true;
            _LabelValueRetriesSincePowerup.Visible = true;
            _LabelValueModel.Visible = true;
            _LabelValueFirmwareRevision.Visible = true;
            _LabelValueSerialNumber.Visible = true;
            _LabelValueRetriesSincePowerup.Text = sioStatus.ComRetrys.ToString(CultureInfo.InvariantCulture);
            string strSioTypeName = string.Empty;
            // An unknown model id shows an empty model name.
            if (_MapSioTypeIdToName.ContainsKey(sioStatus.SIOModel))
            {
                strSioTypeName = _MapSioTypeIdToName[sioStatus.SIOModel];
            }
            _LabelValueModel.Text = strSioTypeName;
            _LabelValueFirmwareRevision.Text = sioStatus.Revision.ToString(CultureInfo.InvariantCulture);
            _LabelValueSerialNumber.Text = sioStatus.SerialNumber.ToString(CultureInfo.InvariantCulture);

            // SIOType_ID 55 (isAperio) swaps the boot, loader and application rows for the two
            // combined firmware rows.
            bool isAperio = _Sio.SIOType_ID == 55;
            // Any positive ExtendedInfoValid counts as valid, and zero or a negative value hides
            // the extended group.
            bool isExtendedInfoValid = sioStatus.ExtendedInfoValid > 0;
            
            if (isExtendedInfoValid)
            {
                _LabelHardwareId.Visible = true;
                _LabelHardwareRevision.Visible = true;
                _LabelProductId.Visible = true;
                _LabelProductVersion.Visible = true;
                _LabelFirmwareBoot.Visible = !isAperio;
                _LabelFirmwareLoader.Visible = !isAperio;
                _LabelFirmwareApplication.Visible = !isAperio;
                _LabelMercuryFirmware.Visible = isAperio;
                _LabelAperioFirmware.Visible = isAperio;
                _LabelValueHardwareId.Visible = true;
                _LabelValueHardwareRevision.Visible = true;
                _LabelValueProductId.Visible = true;
                _LabelValueProductVersion.Visible = true;
                _LabelValueFirmwareBoot.Visible = !isAperio;
                _LabelValueFirmwareLoader.Visible = !isAperio;
                _LabelValueFirmwareApplication.Visible = !isAperio;
                _LabelValueMercuryFirmware.Visible = isAperio;
                _LabelValueAperioFirmware.Visible = isAperio;

                _labelEncConfig.Visible = true;
                _labelValueEncConfig.Visible = true;
                _labelEncKeyStatus.Visible = true;
                _labelValueEncKeyStatus.Visible = true;

                _LabelValueHardwareId.Text = sioStatus.HardwareId.ToString(CultureInfo.InvariantCulture);
                _LabelValueHardwareRevision.Text = sioStatus.HardwareRevision.ToString(CultureInfo.InvariantCulture);
                _LabelValueProductId.Text = sioStatus.ProductId.ToString(CultureInfo.InvariantCulture);
                _LabelValueProductVersion.Text = sioStatus.ProductVersion.ToString(CultureInfo.InvariantCulture);
                _LabelValueFirmwareBoot.Text = sioStatus.FirmwareBoot.ToString(CultureInfo.InvariantCulture);
                _LabelValueFirmwareLoader.Text = sioStatus.FirmwareLoader.ToString(CultureInfo.InvariantCulture);
                _LabelValueFirmwareApplication.Text = sioStatus.FirmwareApplication.ToString(CultureInfo.InvariantCulture);
            
                // Both combined strings are always computed. Visibility alone decides which set of
                // rows the user sees.
                _LabelValueMercuryFirmware.Text = ParseFirmwareVersion(sioStatus.FirmwareApplication);
                _LabelValueAperioFirmware.Text = ParseFirmwareVersionAperio(sioStatus.FirmwareBoot, sioStatus.FirmwareLoader);

                _LabelValueOEMCode.Text = sioStatus.OemCode.ToString(CultureInfo.InvariantCulture);

                // A value outside 0 to 3 leaves the label with the text from an earlier report or
                // from the resource file.
                switch (sioStatus.EncConfig)
                {
                    case 0:
                        _labelValueEncConfig.Text = "None";
                        break;
                    case 1:
                        _labelValueEncConfig.Text = "AES Default Key";
                        break;
                    case 2:
                        _labelValueEncConfig.Text = "AES Master/Secret Key";
                        break;
                    case 3:
                        _labelValueEncConfig.Text = "PKI";
                        break;
                }

                // Same as the encryption switch: only codes 0 to 3 change the text.
                switch (sioStatus.EncKeyStatus)
                {
                    case 0:
                        _labelValueEncKeyStatus.Text = "Not Loaded to EP";
                        break;
                    case 1:
                        _labelValueEncKeyStatus.Text = "Loaded, unverified";
                        break;
                    case 2:
                        _labelValueEncKeyStatus.Text = "Loaded, conflicts w/SIO";
                        break;
                    case 3:
                        _labelValueEncKeyStatus.Text = "Loaded, Verified";
                        break;
                }
            }
            else
            {
                _LabelHardwareId.Visible = false;
                _LabelHardwareRevision.Visible = false;
                _LabelProductId.Visible = false;
                _LabelProductVersion.Visible = false;
                _LabelFirmwareBoot.Visible = false;
                _LabelFirmwareLoader.Visible = false;
                _LabelFirmwareApplication.Visible = false;
                _LabelMercuryFirmware.Visible = false;
                _LabelAperioFirmware.Visible = false;
                _LabelValueHardwareId.Visible = false;
                _LabelValueHardwareRevision.Visible = false;
                _LabelValueProductId.Visible = false;
                _LabelValueProductVersion.Visible = false;
                _LabelValueFirmwareBoot.Visible = false;
                _LabelValueFirmwareLoader.Visible = false;
                _LabelValueFirmwareApplication.Visible = false;
                _LabelValueMercuryFirmware.Visible = false;
                _LabelValueAperioFirmware.Visible = false;
                _labelEncConfig.Visible = false;
                _labelValueEncConfig.Visible = false;
                _labelEncKeyStatus.Visible = false;
                _labelValueEncKeyStatus.Visible = false;
                _LabelOEMCode.Visible = false;
          
            }
            // Cached after the labels are filled so that HandleCheckedChanged at the end of this
            // method uses the new values.
            _StatusCabinetTamper = sioStatus.CabinetTamperStatus;
            _StatusPowerMonitor = sioStatus.PowerMonitorStatus;

            // Only SIO types 87 and 143 show the IP row. A null IpAddress keeps the previous text
            // while still showing the row.
            if ((_Sio.SIOType_ID == 87) || (_Sio.SIOType_ID == 143))
            {
                _labelIpAddress.Visible = true;
                _labelValueIpAddress.Visible = true;
                if (_Sio.IpAddress != null)
                {
                    _labelValueIpAddress.Text = _Sio.IpAddress.ToString();
                }
            }
            else
            {
                _labelIpAddress.Visible = false;
                _labelValueIpAddress.Visible = false;
            }

            // An empty list hides its radio and combo, and the same test is repeated below for
            // outputs and readers.
            if (sioStatus.StatusReturnInputList.Count == 0)
            {
                _RadioButtonInputs.Visible = false;
                _ComboBoxInputs.Visible = false;
            }
            else
            {
                _RadioButtonInputs.Visible = true;
                _ComboBoxInputs.Visible = true;
            }

            if (sioStatus.StatusReturnOutputList.Count == 0)
            {
                _RadioButtonOutputs.Visible = false;
                _ComboBoxOutputs.Visible = false;
            }
            else
            {
                _RadioButtonOutputs.Visible = true;
                _ComboBoxOutputs.Visible = true;
            }

            if (sioStatus.StatusReturnReaderList.Count == 0)
            {
                _RadioButtonReaders.Visible = false;
                _ComboBoxReaders.Visible = false;
            }
            else
            {
                _RadioButtonReaders.Visible = true;
                _ComboBoxReaders.Visible = true;
            }

            // BeginUpdate stops redrawing while all three lists are rebuilt, and each EndUpdate
            // below must pair with it.
            _ComboBoxInputs.BeginUpdate();
            _ComboBoxOutputs.BeginUpdate();
            _ComboBoxReaders.BeginUpdate();

            // Clearing resets each selection to none. Any SelectedIndexChanged that fires finds
            // SelectedItem null, so the handlers leave the indicator alone.
            _ComboBoxInputs.Items.Clear();
            _ComboBoxOutputs.Items.Clear();
            _ComboBoxReaders.Items.Clear();
            
            // Items are the DatabaseIdStatus objects themselves, so the handlers can read Status
            // straight from SelectedItem.
            foreach (DatabaseIdStatus dbId in sioStatus.StatusReturnInputList)
            {
                _ComboBoxInputs.Items.Add(dbId);
            }

            foreach (DatabaseIdStatus dbId in sioStatus.StatusReturnOutputList)
            {
                _ComboBoxOutputs.Items.Add(dbId);
            }

            foreach (DatabaseIdStatus dbId in sioStatus.StatusReturnReaderList)
            {
                _ComboBoxReaders.Items.Add(dbId);
            }
            
            _ComboBoxInputs.EndUpdate();
            _ComboBoxOutputs.EndUpdate();
            _ComboBoxReaders.EndUpdate();

            // Reapplies the current radio choice to the new data, selecting item 0 of a rebuilt
            // list if needed.
            HandleCheckedChanged();
        }

        /// <summary>
        /// Splits a packed version: bits 12 to 15 give major, bits 4 to 11 give mid, bits 0 to 3
        /// give minor. For example, 0x1234 gives "1.35.4". The masks also cancel sign extension, so
        /// -1 gives "15.255.15".
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private static string ParseFirmwareVersion(short version)
        {
            // The short promotes to int and shifts arithmetically, so the 0x0F mask is what keeps
            // only four bits for a negative input.
            int major = (version >> 12) & 0x0F;
            int mid = (version >> 4) & 0xFF;
            int minor = version & 0x0F;

            return string.Format("{0}.{1}.{2}", major, mid, minor);
        }

        /// <summary>
        /// Takes major and mid from bootVersion the same way as ParseFirmwareVersion, and takes the
        /// third part as loaderVersion read unsigned. For example, boot 0x2105 with loader 300
        /// gives "2.16.300", and a loader of -1 gives 65535.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        private static string ParseFirmwareVersionAperio(short bootVersion, short loaderVersion)
        {
            int bootMajor = (bootVersion >> 12) & 0x0F;
            int bootMid = (bootVersion >> 4) & 0xFF;
            // Masking with 0xFFFF after promotion to int turns negative shorts into 32768 to
            // 65535.
            int loaderMinor = loaderVersion & 0xFFFF;

            return string.Format("{0}.{1}.{2}", bootMajor, bootMid, loaderMinor);
        }

        /// <summary>
        /// Fires for the radio being unchecked as well as the one being checked, so a switch runs
        /// HandleCheckedChanged twice. That is harmless, because the method reads only the current
        /// state.
        /// </summary>
        private void _RadioButton_CheckedChanged(object sender, System.EventArgs e)
        {
            try
            {
                HandleCheckedChanged();
            }
            catch (System.Exception X)
            {
                // Errors go to the shared handler, and HandleActionsDialogError then lets the base
                // dialog react.
                AppContext.One.ExHandler.Handle(X);
                HandleActionsDialogError();
            }
        }

        private void _ComboBoxInputs_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // The null check skips the cleared state after the lists are rebuilt, when no item
                // is selected.
                if (_ComboBoxInputs.SelectedItem != null)
                {
                    short status = ((DatabaseIdStatus)_ComboBoxInputs.SelectedItem).Status;
                    _ChangeOfStateControl.Status = status;
                }
            }
            catch (System.Exception X)
            {
                AppContext.One.ExHandler.Handle(X);
                HandleActionsDialogError();
            }
        }

        private void _ComboBoxOutputs_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Same rule as the inputs handler: with no selection, the indicator keeps its
                // previous status.
                if (_ComboBoxOutputs.SelectedItem != null)
                {
                    short status = ((DatabaseIdStatus)_ComboBoxOutputs.SelectedItem).Status;
                    _ChangeOfStateControl.Status = status;
                }
            }
            catch (System.Exception X)
            {
                AppContext.One.ExHandler.Handle(X);
                HandleActionsDialogError();
            }
        }

        private void _ComboBoxReaders_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Same rule as the inputs handler: with no selection, the indicator keeps its
                // previous status.
                if (_ComboBoxReaders.SelectedItem != null)
                {
                    short status = ((DatabaseIdStatus)_ComboBoxReaders.SelectedItem).Status;
                    _ChangeOfStateControl.Status = status;
                }
            }
            catch (System.Exception X)
            {
                AppContext.One.ExHandler.Handle(X);
                HandleActionsDialogError();
            }
        }
    }
}
