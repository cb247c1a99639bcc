/*
 * Builds a dialog for one access control reader that sends it commands and shows its latest
 * hardware status, on top of HardwareStatusBase. The constructor that takes an ACR stores the
 * reader, registers the four execute buttons with the base class and wires their clicks.
 * LoadControls then fills the lookups and the mode id-to-name maps. Status requests and replies
 * are narrowed to ACR reports for this reader's panel and index. Each report updates the mode
 * labels and eight cached status values, which HandleCheckedChanged shows in the control picked by
 * the checked radio button. Each click handler runs prepare, execute and finalize inside its own
 * error handling.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;

using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Subclasses can override the four Execute*Command methods and InitializeAcrType to change
	/// what is sent or to add setup for a particular reader type.
	/// </summary>
	public class ACRActions : HardwareStatusBase
	{
		/// <summary>
		/// Passed as the last argument of StatusRequestAcr on every status request this dialog
		/// issues.
		/// </summary>
		private const short STATUS_ACR_REQUEST_COUNT = 1;

		/// <summary>
		/// Only the constructor that takes an ACR sets this. LoadControls, the status methods and
		/// every command read it with no null check, so it must be set before any of them run.
		/// </summary>
		protected ACR _AccessControlReader;

		/// <summary>
		/// Both maps are filled in LoadControls. Add throws if a lookup table repeats an ID.
		/// HandleHardwareStatusReport indexes them with reported ids, so an id missing from a table
		/// throws KeyNotFoundException.
		/// </summary>
		protected Dictionary<short, string> _MapAcrModeIdToName;
		protected Dictionary<short, string> _MapLedModeIdToName;

		/// <summary>
		/// Copied from the most recent ACR status report so that switching radio buttons can
		/// redisplay a value without a new request; all start at zero.
		/// </summary>
		protected short _StatusReaderTamper;
		protected short _StatusStrikeRelay;
		protected short _StatusDoorStatus;
		protected short _StatusRex0;
		protected short _StatusRex1;
		protected short _StatusAlternateReaderTamper;
		protected short _StatusAccessPointStatus;
		protected short _StatusConfigFlags;


		#region Designer Controls

		private System.ComponentModel.IContainer components;


		protected TelmeVan.AccessUI.Controls.ActionLookupControl _ActionLookupLedMode;
		protected TelmeVan.AccessUI.Controls.ActionLookupControl _ActionLookupAcrMode;
		protected TelmeVan.AccessUI.Controls.ActionMomentaryUnlock _ActionMomentaryUnlock;
		protected TelmeVan.AccessUI.Controls.ActionTemporaryLed _ActionTemporaryLed;

		protected internal System.Windows.Forms.Label _LabelAcrName;

		protected TelmeVan.AccessUI.Controls.ChangeOfStateControl _ChangeOfStateControl;
		protected System.Windows.Forms.RadioButton _RadioButtonAccessPoint;
		protected System.Windows.Forms.RadioButton _RadioButtonRex0;
		protected System.Windows.Forms.RadioButton _RadioButtonDoorStatus;
		protected System.Windows.Forms.RadioButton _RadioButtonReaderTamper;
		protected System.Windows.Forms.RadioButton _RadioButtonConfigFlags;
		protected System.Windows.Forms.RadioButton _RadioButtonRex1;
		protected System.Windows.Forms.RadioButton _RadioButtonStrikeRelay;
		protected System.Windows.Forms.RadioButton _RadioButtonAlternateReaderTamper;
		protected TelmeVan.AccessUI.Controls.AccessPointStatusControl _AccessPointStatusControl;
		protected TelmeVan.AccessUI.Controls.AcrConfigFlagsControl _AcrConfigFlagsControl;

		private System.Windows.Forms.Label _LabelAcr;
		protected System.Windows.Forms.TabPage _TabPageAcr;
		private System.Windows.Forms.TabPage _TabPageDoorElevator;
		private System.Windows.Forms.TabPage _TabPageLedControl;
		private System.Windows.Forms.Label _LabelValueReaderLedMode;
		private System.Windows.Forms.Label _LabelValueAcrMode;
		private System.Windows.Forms.Label _LabelReaderLedMode;
		private System.Windows.Forms.Label _LabelAcrMode;

		#endregion

		#region Constructors/ Init/ Dispose
		/// <summary>
		/// Leaves the reader null and attaches no button handlers, so only the layout is usable.
		/// </summary>
		public ACRActions()
		{
			InitializeComponent();
		}

		public ACRActions(IMainFormAccessMethods methods) : base(methods)
		{
			InitializeComponent();
		}

		/// <summary>
		/// Dispose detaches the same four click handlers that are attached here.
		/// </summary>
		public ACRActions(ACR accessControlReader, IMainFormAccessMethods methods) : base(methods)
		{
			InitializeComponent();

			_AccessControlReader = accessControlReader;

			_ExecuteButtons.Add(_ActionLookupAcrMode.ButtonExecute);
			_ExecuteButtons.Add(_ActionMomentaryUnlock.ButtonExecute);
			_ExecuteButtons.Add(_ActionLookupLedMode.ButtonExecute);
			_ExecuteButtons.Add(_ActionTemporaryLed.ButtonExecute);

			_ActionLookupAcrMode.ButtonExecute.Click += _ButtonMode_Click;
			_ActionLookupLedMode.ButtonExecute.Click += _ButtonLedMode_Click;
			_ActionMomentaryUnlock.ButtonExecute.Click += _ButtonMomentaryUnlock_Click;
			_ActionTemporaryLed.ButtonExecute.Click += _ButtonToggleLed_Click;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Handlers are removed only on explicit disposal, matching the subscriptions made in
			// the ACR constructor.
			if (disposing)
			{
				_ActionLookupAcrMode.ButtonExecute.Click -= _ButtonMode_Click;
				_ActionLookupLedMode.ButtonExecute.Click -= _ButtonLedMode_Click;
				_ActionMomentaryUnlock.ButtonExecute.Click -= _ButtonMomentaryUnlock_Click;
				_ActionTemporaryLed.ButtonExecute.Click -= _ButtonToggleLed_Click;
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Methods with Overrides

		#region Command

		/// <summary>
		/// For a Door, forced open, held open and the reader's default mode each log their own user
		/// action transaction before the command. Any other mode, or any non-Door reader, logs
		/// nothing. The set-mode command is sent in every case and its result returned. Example:
		/// choosing the default mode on a Door logs a door-secured transaction, then sends that id.
		/// </summary>
		protected virtual bool ExecuteModeCommand()
		{
			// Convert.ToInt16 turns a null selection into 0 and throws on a value it cannot
			// convert or that overflows a short.
			var acrMode = Convert.ToInt16(_ActionLookupAcrMode.SelectedValue);

			if (_AccessControlReader is Door)
			{
				if (acrMode == (short)ACRDoorModes.FORCED_OPEN)
					AccessBO.SendUserActionTransaction(_AccessControlReader.ScpId, _AccessControlReader.MercuryIndex, (short)AccLogTransCode.ACC_TRANS_DOOR_FORCED_OPEN, MercurySCPTransSrcType.MTSRC_TYPE_USER_ACTION_ACCESS, null, "");
				else if (acrMode == (short)ACRDoorModes.HELD_OPEN)
					AccessBO.SendUserActionTransaction(_AccessControlReader.ScpId, _AccessControlReader.MercuryIndex, (short)AccLogTransCode.ACC_TRANS_DOOR_HELD_OPEN, MercurySCPTransSrcType.MTSRC_TYPE_USER_ACTION_ACCESS, null, "");
				else if (acrMode == _AccessControlReader.DefaultModeId)
					AccessBO.SendUserActionTransaction(_AccessControlReader.ScpId, _AccessControlReader.MercuryIndex, (short)AccLogTransCode.ACC_TRANS_DOOR_SECURED, MercurySCPTransSrcType.MTSRC_TYPE_USER_ACTION_ACCESS, null, "");
			}

			// ScpId and MercuryIndex must fit in a short; Convert throws OverflowException
			// otherwise, and the click handler catches it.
			return _Asi.AcrModeSetCommand(Convert.ToInt16(_AccessControlReader.ScpId), Convert.ToInt16(_AccessControlReader.MercuryIndex), acrMode, _ResultHandler);
		}

		protected virtual bool ExecuteLedModeCommand()
		{
			var ledMode = Convert.ToInt16(_ActionLookupLedMode.SelectedValue);

			return _Asi.AcrLedModeSetCommand(Convert.ToInt16(_AccessControlReader.ScpId), Convert.ToInt16(_AccessControlReader.MercuryIndex), ledMode, _ResultHandler);
		}

		protected virtual bool ExecuteMomentaryUnlockCommand()
		{

			// The transaction is logged before the command is sent, so it is recorded even if
			// sending then fails or throws.
			if (_AccessControlReader is Door)
				AccessBO.SendUserActionTransaction(_AccessControlReader.ScpId, _AccessControlReader.MercuryIndex, (short)AccLogTransCode.ACC_TRANS_MOMENTARY_UNLOCK, MercurySCPTransSrcType.MTSRC_TYPE_USER_ACTION_ACCESS, null, "");

			// Read only after ValidateValues has returned true in the click handler. The designer
			// starts them at floor -1 and zero times.
			var floorNumber = _ActionMomentaryUnlock.FloorNumber;
			var strikeTime = _ActionMomentaryUnlock.StrikeTime;
			var heldOpenTime = _ActionMomentaryUnlock.HeldOpenTime;
			var preAlarmTime = _ActionMomentaryUnlock.HeldOpenPreAlarmTime;

			return _Asi.AcrMomentaryUnlockCommand(Convert.ToInt16(_AccessControlReader.ScpId), Convert.ToInt16(_AccessControlReader.MercuryIndex), floorNumber, strikeTime, heldOpenTime, preAlarmTime, _ResultHandler);
		}

		protected virtual bool ExecuteLedToggleCommand()
		{
			// The six LED values are passed to the command exactly as the control reports them
			// after its ValidateValues check.
			var onColor = _ActionTemporaryLed.OnColor;
			var offColor = _ActionTemporaryLed.OffColor;
			var onTime = _ActionTemporaryLed.OnTime;
			var offTime = _ActionTemporaryLed.OffTime;
			var repeat = _ActionTemporaryLed.Repeat;
			var beepCount = _ActionTemporaryLed.BeepCount;

			return _Asi.AcrTemporaryLedControlCommand(Convert.ToInt16(_AccessControlReader.ScpId), Convert.ToInt16(_AccessControlReader.MercuryIndex), onColor, offColor, onTime, offTime, repeat, beepCount, _ResultHandler);
		}

		#endregion

		#endregion

		/// <summary>
		/// Shows only the status control that fits the checked radio button and loads it with the
		/// cached value. Access point status and config flags each have their own control. The
		/// other six statuses share the change-of-state control. The final else handles alternate
		/// reader tamper, and also the case where none of the other buttons is checked.
		/// </summary>
		private void HandleCheckedChanged()
		{
			if (_RadioButtonAccessPoint.Checked)
			{
				_ChangeOfStateControl.Visible = false;
				_AccessPointStatusControl.Visible = true;
				_AcrConfigFlagsControl.Visible = false;
				_AccessPointStatusControl.Status = _StatusAccessPointStatus;
			}
			else if (_RadioButtonConfigFlags.Checked)
			{
				_ChangeOfStateControl.Visible = false;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = true;
				_AcrConfigFlagsControl.Status = _StatusConfigFlags;
			}
			else if (_RadioButtonDoorStatus.Checked)
			{
				_ChangeOfStateControl.Visible = true;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = false;
				_ChangeOfStateControl.Status = _StatusDoorStatus;
			}
			else if (_RadioButtonReaderTamper.Checked)
			{
				_ChangeOfStateControl.Visible = true;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = false;
				_ChangeOfStateControl.Status = _StatusReaderTamper;
			}
			else if (_RadioButtonRex0.Checked)
			{
				_ChangeOfStateControl.Visible = true;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = false;
				_ChangeOfStateControl.Status = _StatusRex0;
			}
			else if (_RadioButtonRex1.Checked)
			{
				_ChangeOfStateControl.Visible = true;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = false;
				_ChangeOfStateControl.Status = _StatusRex1;
			}
			else if (_RadioButtonStrikeRelay.Checked)
			{
				_ChangeOfStateControl.Visible = true;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = false;
				_ChangeOfStateControl.Status = _StatusStrikeRelay;
			}
			else
			{
				_ChangeOfStateControl.Visible = true;
				_AccessPointStatusControl.Visible = false;
				_AcrConfigFlagsControl.Visible = false;
				_ChangeOfStateControl.Status = _StatusAlternateReaderTamper;
			}
		}

		/// <summary>
		/// Empty hook, called last in LoadControls after the lookups, maps and status controls are
		/// ready, so an override can rely on them.
		/// </summary>
		protected virtual void InitializeAcrType()
		{
		}

		#region HardwareStatusing.

		protected override void SetActionImageIndex()
		{
			_LabelImage.ImageIndex = _AccessControlReader.DefaultIcon;
		}

		/// <summary>
		/// Fills the lookups with the reader's default mode and LED mode preselected, then builds
		/// the two id-to-name maps. Data exceptions go to the handler unchanged. Any other
		/// exception is traced and wrapped in an AccessUIException. In both cases it is rethrown
		/// only when the handler returns true.
		/// </summary>
		protected override void LoadControls()
		{
			try
			{
				_LabelAcrName.Text = _AccessControlReader.Name;

				_ActionLookupAcrMode.InitializeControl(LookupTable.AcrModes, "Name", "ID", "Description", _AccessControlReader.DefaultModeId);
				// This lookup takes its value from the LEDMode_ID column, while the name map below
				// keys on each entry's ID.
				_ActionLookupLedMode.InitializeControl(LookupTable.LedModes, "Name", "LEDMode_ID", "Description", _AccessControlReader.LedModeId);
				_ActionTemporaryLed.InitializeControl();

				_MapAcrModeIdToName = new Dictionary<short, string>();
				foreach (IDNameDescriptionLookupTable lte in LookupTable.AcrModes)
				{
					_MapAcrModeIdToName.Add((short)lte.ID, lte.Name);
				}

				_MapLedModeIdToName = new Dictionary<short, string>();
				foreach (IDNameDescriptionLookupTable lte in LookupTable.LedModes)
				{
					_MapLedModeIdToName.Add((short)lte.ID, lte.Name);
				}

				_AcrConfigFlagsControl.InitializeControl();
				_AccessPointStatusControl.InitializeControl();

				InitializeAcrType();
			}
			catch (IDDataException exData)
			{
				if (AppContext.One.ExHandler.Handle(exData))
					throw;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();

				var exUi = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
				if (AppContext.One.ExHandler.Handle(exUi))
					throw exUi;
			}
		}

		/// <summary>
		/// Narrows status replies to the ACR reply type, this reader's panel id and its index as
		/// source.
		/// </summary>
		protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
		{
			var filter = new AccessHardwareStatusFilterSpec();

			filter.AddReplyType(MercurySCPReplyType.MTSRP_TYPE_SR_ACR);
			filter.AddPanelID((short)_AccessControlReader.ScpId);
			filter.AddSourceID((short)_AccessControlReader.MercuryIndex);

			return filter;
		}

		protected override void IssueHardwareStatusRequest()
		{
			_Asi.StatusRequestAcr(Convert.ToInt16(_AccessControlReader.ScpId), Convert.ToInt16(_AccessControlReader.MercuryIndex), STATUS_ACR_REQUEST_COUNT);
		}

		protected override bool ValidReportType(MercurySCPReplyType replyType)
		{
			return (replyType == MercurySCPReplyType.MTSRP_TYPE_SR_ACR);
		}

		protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
		{
			// The cast is checked at run time: any report that is not SCPReplySrAcr throws
			// InvalidCastException, and ValidReportType admits only the ACR reply type.
			var rprt = (SCPReplySrAcr)(object)report;

			// A mode or LED id missing from the maps throws here, before any cached status field
			// is changed.
			_LabelValueAcrMode.Text = _MapAcrModeIdToName[rprt.Mode];
			_LabelValueReaderLedMode.Text = _MapLedModeIdToName[rprt.ReaderLEDMode];

			_StatusAlternateReaderTamper = rprt.AlternateReaderTamper;
			_StatusDoorStatus = rprt.DoorStatus;
			_StatusReaderTamper = rprt.ReaderStatus;
			_StatusRex0 = rprt.Rex0Status;
			_StatusRex1 = rprt.Rex1Status;
			_StatusStrikeRelay = rprt.StrikeStatus;
			_StatusAccessPointStatus = rprt.AccessPointStatus;
			_StatusConfigFlags = rprt.AcrFlags;

			// Redisplays the new values in whichever status control the checked radio button
			// selects.
			HandleCheckedChanged();
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// Respond to Access Point Mode execution.
		/// </summary>
		protected void _ButtonMode_Click(Object sender, EventArgs e)
		{
			// Runs prepare, execute and finalize in that order. If any step throws, the exception
			// goes to the handler and then to HandleCommandExecutionError, and
			// FinalizeCommandExecution is skipped.
			try
			{
				PrepareCommandExecution();

				var success = ExecuteModeCommand();

				FinalizeCommandExecution(success);
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleCommandExecutionError();
			}
		}    //_ButtonMode_Click()

		/// <summary>
		/// Respond to LED Mode execution.
		/// </summary>
		protected void _ButtonLedMode_Click(Object sender, EventArgs e)
		{
			try
			{
				PrepareCommandExecution();

				var success = ExecuteLedModeCommand();

				FinalizeCommandExecution(success);
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleCommandExecutionError();
			}
		}    //_ButtonLedMode_Click()

		/// <summary>
		/// Validation runs before PrepareCommandExecution. If ValidateValues returns false or
		/// throws, neither prepare, execute nor finalize is called. The outer catch handles errors
		/// from the command steps only.
		/// </summary>
		protected void _ButtonMomentaryUnlock_Click(Object sender, EventArgs e)
		{
			try
			{
				// Starts as false, so if ValidateValues throws, the error is handled and the
				// command is not sent.
				bool isValid = false;
				try
				{
					isValid = _ActionMomentaryUnlock.ValidateValues();
				}
				catch (Exception dlgEx)
				{
					AppContext.One.ExHandler.Handle(dlgEx);

					HandleValidationDialogError();
				}

				if (isValid)
				{
					PrepareCommandExecution();

					var success = ExecuteMomentaryUnlockCommand();

					FinalizeCommandExecution(success);
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleCommandExecutionError();
			}
		}

		/// <summary>
		/// Follows the same validate, then prepare, execute and finalize order as the unlock
		/// handler, using the LED control's validation.
		/// </summary>
		protected void _ButtonToggleLed_Click(Object sender, EventArgs e)
		{
			try
			{
				// Same as the unlock handler: a throwing ValidateValues blocks the LED command.
				bool isValid = false;
				try
				{
					isValid = _ActionTemporaryLed.ValidateValues();
				}
				catch (Exception dlgEx)
				{
					AppContext.One.ExHandler.Handle(dlgEx);

					HandleValidationDialogError();
				}

				if (isValid)
				{
					PrepareCommandExecution();

					var success = ExecuteLedToggleCommand();

					FinalizeCommandExecution(success);
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleCommandExecutionError();
			}
		}

		/// <summary>
		/// CheckedChanged fires on the button losing its check as well as on the one gaining it.
		/// HandleCheckedChanged depends only on which button is checked, so the repeated call shows
		/// the same control.
		/// </summary>
		private void _RadioButton_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				HandleCheckedChanged();
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandleActionsDialogError();
			}
		}
		#endregion

		#region Designer

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ACRActions));
            this._TabPageAcr = new System.Windows.Forms.TabPage();
            this._ActionLookupLedMode = new TelmeVan.AccessUI.Controls.ActionLookupControl();
            this._ActionLookupAcrMode = new TelmeVan.AccessUI.Controls.ActionLookupControl();
            this._LabelAcrName = new System.Windows.Forms.Label();
            this._LabelAcr = new System.Windows.Forms.Label();
            this._TabPageDoorElevator = new System.Windows.Forms.TabPage();
            this._ActionMomentaryUnlock = new TelmeVan.AccessUI.Controls.ActionMomentaryUnlock();
            this._TabPageLedControl = new System.Windows.Forms.TabPage();
            this._ActionTemporaryLed = new TelmeVan.AccessUI.Controls.ActionTemporaryLed();
            this._LabelAcrMode = new System.Windows.Forms.Label();
            this._LabelReaderLedMode = new System.Windows.Forms.Label();
            this._LabelValueReaderLedMode = new System.Windows.Forms.Label();
            this._LabelValueAcrMode = new System.Windows.Forms.Label();
            this._ChangeOfStateControl = new TelmeVan.AccessUI.Controls.ChangeOfStateControl();
            this._RadioButtonStrikeRelay = new System.Windows.Forms.RadioButton();
            this._RadioButtonRex1 = new System.Windows.Forms.RadioButton();
            this._RadioButtonAlternateReaderTamper = new System.Windows.Forms.RadioButton();
            this._RadioButtonConfigFlags = new System.Windows.Forms.RadioButton();
            this._RadioButtonAccessPoint = new System.Windows.Forms.RadioButton();
            this._RadioButtonRex0 = new System.Windows.Forms.RadioButton();
            this._RadioButtonDoorStatus = new System.Windows.Forms.RadioButton();
            this._RadioButtonReaderTamper = new System.Windows.Forms.RadioButton();
            this._AccessPointStatusControl = new TelmeVan.AccessUI.Controls.AccessPointStatusControl();
            this._AcrConfigFlagsControl = new TelmeVan.AccessUI.Controls.AcrConfigFlagsControl();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this._TabPageAcr.SuspendLayout();
            this._TabPageDoorElevator.SuspendLayout();
            this._TabPageLedControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            // 
            // _TabControlActions
            // 
            this._TabControlActions.Controls.Add(this._TabPageAcr);
            this._TabControlActions.Controls.Add(this._TabPageLedControl);
            this._TabControlActions.Controls.Add(this._TabPageDoorElevator);
            resources.ApplyResources(this._TabControlActions, "_TabControlActions");
            this._TabControlActions.Controls.SetChildIndex(this._TabPageDoorElevator, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageLedControl, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageAcr, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
            // 
            // _TabPageStatus
            // 
            this._TabPageStatus.Controls.Add(this._AcrConfigFlagsControl);
            this._TabPageStatus.Controls.Add(this._AccessPointStatusControl);
            this._TabPageStatus.Controls.Add(this._RadioButtonAccessPoint);
            this._TabPageStatus.Controls.Add(this._RadioButtonRex0);
            this._TabPageStatus.Controls.Add(this._RadioButtonDoorStatus);
            this._TabPageStatus.Controls.Add(this._RadioButtonReaderTamper);
            this._TabPageStatus.Controls.Add(this._RadioButtonConfigFlags);
            this._TabPageStatus.Controls.Add(this._RadioButtonRex1);
            this._TabPageStatus.Controls.Add(this._RadioButtonStrikeRelay);
            this._TabPageStatus.Controls.Add(this._ChangeOfStateControl);
            this._TabPageStatus.Controls.Add(this._LabelValueReaderLedMode);
            this._TabPageStatus.Controls.Add(this._LabelValueAcrMode);
            this._TabPageStatus.Controls.Add(this._LabelReaderLedMode);
            this._TabPageStatus.Controls.Add(this._LabelAcrMode);
            this._TabPageStatus.Controls.Add(this._RadioButtonAlternateReaderTamper);
            this._TabPageStatus.UseVisualStyleBackColor = true;
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonAlternateReaderTamper, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelAcrMode, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._ButtonUpdateStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelReaderLedMode, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueAcrMode, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelValueReaderLedMode, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._ChangeOfStateControl, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonStrikeRelay, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonRex1, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonConfigFlags, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonReaderTamper, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonDoorStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonRex0, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._RadioButtonAccessPoint, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._AccessPointStatusControl, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._AcrConfigFlagsControl, 0);
            // 
            // _ButtonUpdateStatus
            // 
            resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            // 
            // _TabPageAcr
            // 
            this._TabPageAcr.BackColor = System.Drawing.Color.White;
            this._TabPageAcr.Controls.Add(this._ActionLookupLedMode);
            this._TabPageAcr.Controls.Add(this._ActionLookupAcrMode);
            this._TabPageAcr.Controls.Add(this._LabelAcrName);
            this._TabPageAcr.Controls.Add(this._LabelAcr);
            resources.ApplyResources(this._TabPageAcr, "_TabPageAcr");
            this._TabPageAcr.Name = "_TabPageAcr";
            this._TabPageAcr.UseVisualStyleBackColor = true;
            // 
            // _ActionLookupLedMode
            // 
            this._ActionLookupLedMode.EnableAutoResize = false;
            resources.ApplyResources(this._ActionLookupLedMode, "_ActionLookupLedMode");
            this._ActionLookupLedMode.Name = "_ActionLookupLedMode";
            this._ActionLookupLedMode.SelectedValue = null;
            this._ActionLookupLedMode.ShowExecuteButton = true;
            // 
            // _ActionLookupAcrMode
            // 
            this._ActionLookupAcrMode.EnableAutoResize = false;
            resources.ApplyResources(this._ActionLookupAcrMode, "_ActionLookupAcrMode");
            this._ActionLookupAcrMode.Name = "_ActionLookupAcrMode";
            this._ActionLookupAcrMode.SelectedValue = null;
            this._ActionLookupAcrMode.ShowExecuteButton = true;
            // 
            // _LabelAcrName
            // 
            resources.ApplyResources(this._LabelAcrName, "_LabelAcrName");
            this._LabelAcrName.Name = "_LabelAcrName";
            this._LabelAcrName.UseMnemonic = false;
            // 
            // _LabelAcr
            // 
            resources.ApplyResources(this._LabelAcr, "_LabelAcr");
            this._LabelAcr.Name = "_LabelAcr";
            // 
            // _TabPageDoorElevator
            // 
            this._TabPageDoorElevator.BackColor = System.Drawing.Color.White;
            this._TabPageDoorElevator.Controls.Add(this._ActionMomentaryUnlock);
            resources.ApplyResources(this._TabPageDoorElevator, "_TabPageDoorElevator");
            this._TabPageDoorElevator.Name = "_TabPageDoorElevator";
            this._TabPageDoorElevator.UseVisualStyleBackColor = true;
            // 
            // _ActionMomentaryUnlock
            // 
            this._ActionMomentaryUnlock.EnableAutoResize = false;
            this._ActionMomentaryUnlock.FloorNumber = -1;
            this._ActionMomentaryUnlock.HeldOpenPreAlarmTime = 0;
            this._ActionMomentaryUnlock.HeldOpenTime = 0;
            resources.ApplyResources(this._ActionMomentaryUnlock, "_ActionMomentaryUnlock");
            this._ActionMomentaryUnlock.Name = "_ActionMomentaryUnlock";
            this._ActionMomentaryUnlock.ShowExecuteButton = true;
            this._ActionMomentaryUnlock.StrikeTime = 0;
            this._ActionMomentaryUnlock.UseDefaults = false;
            // 
            // _TabPageLedControl
            // 
            this._TabPageLedControl.BackColor = System.Drawing.Color.White;
            this._TabPageLedControl.Controls.Add(this._ActionTemporaryLed);
            resources.ApplyResources(this._TabPageLedControl, "_TabPageLedControl");
            this._TabPageLedControl.Name = "_TabPageLedControl";
            this._TabPageLedControl.UseVisualStyleBackColor = true;
            // 
            // _ActionTemporaryLed
            // 
            this._ActionTemporaryLed.EnableAutoResize = false;
            resources.ApplyResources(this._ActionTemporaryLed, "_ActionTemporaryLed");
            this._ActionTemporaryLed.Name = "_ActionTemporaryLed";
            this._ActionTemporaryLed.ShowExecuteButton = true;
            // 
            // _LabelAcrMode
            // 
            resources.ApplyResources(this._LabelAcrMode, "_LabelAcrMode");
            this._LabelAcrMode.Name = "_LabelAcrMode";
            // 
            // _LabelReaderLedMode
            // 
            resources.ApplyResources(this._LabelReaderLedMode, "_LabelReaderLedMode");
            this._LabelReaderLedMode.Name = "_LabelReaderLedMode";
            // 
            // _LabelValueReaderLedMode
            // 
            resources.ApplyResources(this._LabelValueReaderLedMode, "_LabelValueReaderLedMode");
            this._LabelValueReaderLedMode.Name = "_LabelValueReaderLedMode";
            // 
            // _LabelValueAcrMode
            // 
            resources.ApplyResources(this._LabelValueAcrMode, "_LabelValueAcrMode");
            this._LabelValueAcrMode.Name = "_LabelValueAcrMode";
            // 
            // _ChangeOfStateControl
            // 
            resources.ApplyResources(this._ChangeOfStateControl, "_ChangeOfStateControl");
            this._ChangeOfStateControl.Name = "_ChangeOfStateControl";
            this._ChangeOfStateControl.Status = ((short)(0));
            // 
            // _RadioButtonStrikeRelay
            // 
            resources.ApplyResources(this._RadioButtonStrikeRelay, "_RadioButtonStrikeRelay");
            this._RadioButtonStrikeRelay.Name = "_RadioButtonStrikeRelay";
            this._RadioButtonStrikeRelay.UseVisualStyleBackColor = true;
            this._RadioButtonStrikeRelay.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonRex1
            // 
            resources.ApplyResources(this._RadioButtonRex1, "_RadioButtonRex1");
            this._RadioButtonRex1.Name = "_RadioButtonRex1";
            this._RadioButtonRex1.UseVisualStyleBackColor = true;
            this._RadioButtonRex1.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonAlternateReaderTamper
            // 
            resources.ApplyResources(this._RadioButtonAlternateReaderTamper, "_RadioButtonAlternateReaderTamper");
            this._RadioButtonAlternateReaderTamper.Name = "_RadioButtonAlternateReaderTamper";
            this._RadioButtonAlternateReaderTamper.UseVisualStyleBackColor = true;
            this._RadioButtonAlternateReaderTamper.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonConfigFlags
            // 
            resources.ApplyResources(this._RadioButtonConfigFlags, "_RadioButtonConfigFlags");
            this._RadioButtonConfigFlags.Name = "_RadioButtonConfigFlags";
            this._RadioButtonConfigFlags.UseVisualStyleBackColor = true;
            this._RadioButtonConfigFlags.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonAccessPoint
            // 
            resources.ApplyResources(this._RadioButtonAccessPoint, "_RadioButtonAccessPoint");
            this._RadioButtonAccessPoint.Name = "_RadioButtonAccessPoint";
            this._RadioButtonAccessPoint.UseVisualStyleBackColor = true;
            this._RadioButtonAccessPoint.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonRex0
            // 
            resources.ApplyResources(this._RadioButtonRex0, "_RadioButtonRex0");
            this._RadioButtonRex0.Name = "_RadioButtonRex0";
            this._RadioButtonRex0.UseVisualStyleBackColor = true;
            this._RadioButtonRex0.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonDoorStatus
            // 
            resources.ApplyResources(this._RadioButtonDoorStatus, "_RadioButtonDoorStatus");
            this._RadioButtonDoorStatus.Name = "_RadioButtonDoorStatus";
            this._RadioButtonDoorStatus.UseVisualStyleBackColor = true;
            this._RadioButtonDoorStatus.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _RadioButtonReaderTamper
            // 
            resources.ApplyResources(this._RadioButtonReaderTamper, "_RadioButtonReaderTamper");
            this._RadioButtonReaderTamper.Checked = true;
            this._RadioButtonReaderTamper.Name = "_RadioButtonReaderTamper";
            this._RadioButtonReaderTamper.TabStop = true;
            this._RadioButtonReaderTamper.UseVisualStyleBackColor = true;
            this._RadioButtonReaderTamper.CheckedChanged += new System.EventHandler(this._RadioButton_CheckedChanged);
            // 
            // _AccessPointStatusControl
            // 
            resources.ApplyResources(this._AccessPointStatusControl, "_AccessPointStatusControl");
            this._AccessPointStatusControl.Name = "_AccessPointStatusControl";
            this._AccessPointStatusControl.Status = ((short)(0));
            // 
            // _AcrConfigFlagsControl
            // 
            resources.ApplyResources(this._AcrConfigFlagsControl, "_AcrConfigFlagsControl");
            this._AcrConfigFlagsControl.Name = "_AcrConfigFlagsControl";
            this._AcrConfigFlagsControl.Status = ((short)(0));
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.CancelButton = this._ButtonClose;
            this.Name = "ACRActions";
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            this._TabPageStatus.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this._TabPageAcr.ResumeLayout(false);
            this._TabPageDoorElevator.ResumeLayout(false);
            this._TabPageLedControl.ResumeLayout(false);
            this.ResumeLayout(false);

		}	//InitializeComponent()

        #endregion
    }	//class ACRActions
}	//namespace TelmeVan.AccessUI
